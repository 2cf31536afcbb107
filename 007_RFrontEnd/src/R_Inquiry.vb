' Opens another form as an inquiry document inside the dock that hosts the clicked button's form,
' and opens any predefined docks that form declares. On click, the R_Before_Open_Form handler
' supplies the target class name and a parameter. The form is loaded dynamically and wrapped in a
' hidden-on-close document window, or an existing window of the same name is reused. Each
' predefined dock component found on the new form gets its own window, added in R_DockIndex order.
' The calling form is then disabled, and any failure is collected and shown by that form.
Imports R_Common
Imports Telerik.WinControls.UI.Docking

<System.Drawing.ToolboxBitmap(GetType(Telerik.WinControls.UI.RadButton))> _
<System.ComponentModel.LicenseProvider(GetType(R_LicenseProvider))> _
Public Class R_Inquiry
    Inherits R_RadButton

    ''' <summary>
    ''' Handlers fill both ByRef arguments: the class name must be two dot-separated parts, and the
    ''' parameter is handed to the new form's _InitFromMaster.
    ''' </summary>
    Public Event R_Before_Open_Form(ByRef pcClassTargetForm As String, ByRef poParameter As Object)

    ''' <summary>
    ''' When not empty, replaces the loaded form's Text as the caption of the inquiry window.
    ''' </summary>
    Private _cTitle As String
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Sollania FrontEnd Library")> _
    <System.ComponentModel.Description("Set title form")> _
    Public Property R_Title As String
        Get
            Return _cTitle
        End Get
        Set(ByVal value As String)
            _cTitle = value
        End Set
    End Property

    Private Sub R_Inquiry_Click(sender As Object, e As EventArgs) Handles Me.Click

        Dim loForm As R_FormBase = Nothing
        Dim loParameter As Object = Nothing
        Dim lcAccess As String = "V"
        Dim lcClassTargetFrom As String = ""
        Dim loEx As New R_Exception

        Try

            ' If no handler sets a class name, the blank check below ends the click quietly, with
            ' no window and no error.
            RaiseEvent R_Before_Open_Form(lcClassTargetFrom, loParameter)

            If Not String.IsNullOrWhiteSpace(lcClassTargetFrom) Then
                ' For example "Module.ListForm" splits into "Module" and "ListForm"; "A.B.C" gives
                ' three parts and raises the EFC041 error instead.
                Dim lcArr As String() = lcClassTargetFrom.Split(".")
                If lcArr.Length = 2 Then

                    loForm = R_DeployUtility.R_DynamicLoadObject(lcArr(0), lcArr(0), lcArr(1), Nothing)
                Else
                    ' Thrown inside the outer Try, so it is caught below and shown by the calling
                    ' form rather than escaping the click.
                    Throw New Exception(R_ExternalException.R_GetClassError("EFC041", "", "", "").ErrDescp)
                End If
            Else
                Exit Try
            End If


            If loForm IsNot Nothing Then
                Dim lcForm As String

                Dim loDocumentWindow As R_DocumentWindow
                With CType(loForm, R_IFormAccess)
                    ._SetAccess(lcAccess)
                End With
                lcForm = loForm.Text.ToString().Trim()
                Dim lcName As String = loForm.Name.ToString().Trim()

                loDocumentWindow = Nothing
                ' Four Parent levels up from the calling form must be the dock; if it is not, the
                ' cast fails and the error is displayed like any other.
                Dim loACTDocument As RadDock = Me.FindForm().Parent.Parent.Parent.Parent


                Try
                    ' The name is built from the form's Name, e.g. "ListForm" gives
                    ' "DockWindowListFormInquiry", so one inquiry window exists per form type.
                    ' When it already exists, the freshly loaded form is disposed and the old
                    ' window is only activated.
                    loDocumentWindow = loACTDocument.DockWindows("DockWindow" & lcName.Trim & "Inquiry")
                    loForm.Dispose()
                Catch ex As System.Collections.Generic.KeyNotFoundException
                    loDocumentWindow = New R_DocumentWindow
                    loDocumentWindow.Name = "DockWindow" & lcName.Trim & "Inquiry"
                    loDocumentWindow.Text = lcForm
                    loDocumentWindow.R_Form = loForm
                    loDocumentWindow.CloseAction = DockWindowCloseAction.Hide
                    ' Count is read before AddDocument, so the index equals the window's position
                    ' once it is added.
                    loDocumentWindow.R_DocumentIndex = loACTDocument.DockWindows.Count

                    loForm.Owner = Me.FindForm
                    loForm.FormBorderStyle = Windows.Forms.FormBorderStyle.None
                    ' A form must stop being top-level before it can be placed inside the window's
                    ' Controls.
                    loForm.TopLevel = False
                    loForm.Dock = DockStyle.Fill
                    loForm._OwnerFormName = Me.FindForm.Name
                    loForm._IsInquiryForm = True
                    loForm.R_InquiryOwner = Me.FindForm
                    loDocumentWindow.Controls.Add(loForm)
                    If Not String.IsNullOrEmpty(_cTitle) Then
                        loDocumentWindow.Text = _cTitle
                    End If

                    ' The form is initialised with the caller's parameter before it is added to
                    ' the dock and shown.
                    CType(loForm, R_IFormBase)._InitFromMaster(loParameter, R_eFormModel.Inquiry, Me, Nothing)

                    loACTDocument.AddDocument(loDocumentWindow)
                    loDocumentWindow.TabStrip.TabIndex = 0

                    'Call method after add form to document
                    loForm._EnableControlInquiry()

                    loForm.Show()

                    If loForm.R_Components IsNot Nothing Then
                        'holds DTO for each predefined dock
                        Dim loPredefinedInquiry As New List(Of R_InquiryPredefinedDTO)

                        ' R_Components is walked either through a Container's Components or
                        ' directly as a sequence; both loops collect the same dock and index
                        ' pairs.
                        If TypeOf (loForm.R_Components) Is System.ComponentModel.Container Then
                            For Each loComponents In DirectCast(loForm.R_Components, System.ComponentModel.Container).Components
                                If TypeOf (loComponents) Is R_PredefinedDock Then
                                    'to give form info for predefine
                                    'used on event predefine to get parent ._Form
                                    DirectCast(loComponents, R_PredefinedDock).R_SetFormParent(loForm)

                                    'getting DTO for setup index for every dock
                                    Dim loEnumeratorDock As New R_InquiryPredefinedDTO
                                    loEnumeratorDock.loPredefineDock = DirectCast(loComponents, R_PredefinedDock)
                                    loEnumeratorDock.lnIndex = DirectCast(loComponents, R_PredefinedDock).R_DockIndex

                                    'Add DTO 
                                    loPredefinedInquiry.Add(loEnumeratorDock)
                                End If

                            Next
                        Else
                            For Each loComponents In loForm.R_Components
                                If TypeOf (loComponents) Is R_PredefinedDock Then
                                    'to give form info for predefine
                                    'used on event predefine to get parent ._Form
                                    DirectCast(loComponents, R_PredefinedDock).R_SetFormParent(loForm)

                                    'getting DTO for setup index for every dock
                                    Dim loEnumeratorDock As New R_InquiryPredefinedDTO
                                    loEnumeratorDock.loPredefineDock = DirectCast(loComponents, R_PredefinedDock)
                                    loEnumeratorDock.lnIndex = DirectCast(loComponents, R_PredefinedDock).R_DockIndex

                                    'Add DTO 
                                    loPredefinedInquiry.Add(loEnumeratorDock)
                                End If

                            Next
                        End If

                        'for loop all predefined dock created by developer
                        If loPredefinedInquiry.Count > 0 Then

                            ' Set only when at least one predefined dock was found.
                            loDocumentWindow.R_IsPredefined = True

                            'methode to loop predefined dock by order by index created
                            For Each loPredefeinedDock In From db In loPredefinedInquiry Order By db.lnIndex Select db.loPredefineDock
                                'Get instanse of predefine dock created by developer
                                Dim loInitComponentForm As R_FormBase = Nothing
                                ' The dock returns its form through the ByRef argument; when it
                                ' stays Nothing, no window is made for that dock.
                                loPredefeinedDock.R_GetInstance(loInitComponentForm)

                                If loInitComponentForm IsNot Nothing Then

                                    'Create ne window for current predefined dock
                                    Dim loPredefinedWindow = New R_DocumentWindow
                                    With loPredefinedWindow
                                        ' Named from the header title, not from the form, so two
                                        ' docks with the same title yield the same window name.
                                        .Name = "DockWindow" & loPredefeinedDock.R_HeaderTitle.ToString().Trim
                                        .Text = loPredefeinedDock.R_HeaderTitle.ToString().Trim

                                        .R_IsPredefined = True
                                        .R_Form = loInitComponentForm
                                        .R_PredefinedDockComponent = loPredefeinedDock

                                        .CloseAction = DockWindowCloseAction.Hide
                                    End With

                                    With loInitComponentForm
                                        .FormBorderStyle = Windows.Forms.FormBorderStyle.None
                                        .TopLevel = False
                                        .Dock = DockStyle.Fill
                                        .ThemeName = "ControlDefaultEDIT"
                                        ' The owner is the inquiry form, not the button's form, so
                                        ' predefined windows refer back to the form that declared
                                        ' them.
                                        .R_InquiryOwner = loForm
                                        ._IsInquiryForm = True

                                        loPredefinedWindow.Controls.Add(loInitComponentForm)
                                        'Call method after add form to document
                                        ._EnableControlInquiry()
                                        .Show()

                                    End With

                                    'add predefined dock created by developer to main doment
                                    loACTDocument.AddDocument(loPredefinedWindow)

                                End If

                            Next

                        End If

                    End If

                Finally
                    ' Runs for both the reused and the new window, so whichever one was found or
                    ' built ends up active.
                    If loDocumentWindow IsNot Nothing Then
                        loACTDocument.ActiveWindow = loDocumentWindow

                    End If
                End Try

                loACTDocument = Nothing

                ' Reached in both branches, so the calling form is disabled even when an existing
                ' inquiry window was only reactivated.
                Me.FindForm.Enabled = False

            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            ' The calling form must be an R_FormBase for the collected errors to be displayed.
            CType(Me.FindForm(), R_FormBase).R_DisplayException(loEx)
        End If

    End Sub

End Class

''' <summary>
''' Pairs each predefined dock with its R_DockIndex so the docks can be sorted before their windows
''' are created.
''' </summary>
Class R_InquiryPredefinedDTO
    Public Property lnIndex As Integer
    Public Property loPredefineDock As R_PredefinedDock
End Class
