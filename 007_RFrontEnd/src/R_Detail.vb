' Opens a detail form from a button as a tabbed document in the surrounding RadDock, and locks the
' host form while the detail form is open. A click, or a call to R_PerformClick, runs
' _OnPerformClick. That method raises R_Before_Open_Form so handlers can supply the form and its
' parameter, and raises R_Access_Detail_Form so handlers can adjust the access code. It then
' reuses or creates the document window and disables the other document forms and the host form.
' Any error is gathered in an R_Exception and shown through the host form only after its layout
' has resumed.
Option Compare Text
Imports System.ComponentModel
Imports System.Windows.Forms
<LicenseProvider(GetType(R_LicenseProvider))> _
<ToolboxBitmap(GetType(Telerik.WinControls.UI.RadButton))> _
Public Class R_Detail
    Inherits R_RadButton

#Region "Member Properties"

    Private _RunAsModal As Boolean = True
    ''' <summary>
    ''' Optional caption for the new document tab; when empty, the detail form's own Text is used.
    ''' </summary>
    Private _cTitle As String
    Private _EnableOnInquiry As Boolean = True
#End Region

#Region "Component Properties"

    <Browsable(False)> <Obsolete("Not used again!"), DefaultValue(True), Category("Sollania FrontEnd Library")>
    Public Property R_Run_As_Modal() As Boolean
        Get
            Return Me._RunAsModal
        End Get
        Set(ByVal value As Boolean)
            Me._RunAsModal = value
        End Set
    End Property
    <Browsable(True)> _
    <Category("Sollania FrontEnd Library"), Description("Set title form")>
    Public Property R_Title As String
        Get
            Return _cTitle
        End Get
        Set(ByVal value As String)
            _cTitle = value
        End Set
    End Property

    <Browsable(True), DefaultValue(True), Category("Sollania FrontEnd Library")> _
    Public Overrides Property R_EnableOnInquiry() As Boolean
        Get
            Return _EnableOnInquiry
        End Get
        Set(value As Boolean)
            ' The value is stored here and also passed to the base button, so both keep the same
            ' setting.
            _EnableOnInquiry = value
            MyBase.R_EnableOnInquiry = value
        End Set
    End Property

#End Region

#Region "Event"
    ''' <summary>
    ''' Handlers fill both arguments by reference; if none sets poTargetForm, the click opens
    ''' nothing and the host stays enabled.
    ''' </summary>
    Public Event R_Before_Open_Form(ByRef poTargetForm As R_FormBase, ByRef poParameter As Object)
    ''' <summary>
    ''' The handler receives the host form's access code by reference and may replace it before it
    ''' is used for locking and for the detail form.
    ''' </summary>
    Public Event R_Access_Detail_Form(ByRef pcAccessDetail As String)
#End Region

#Region "Component Event"

    ''' <summary>
    ''' The user click and R_PerformClick share one path, so code can open the detail exactly as a
    ''' click would.
    ''' </summary>
    Private Sub R_Detail_Click(sender As Object, e As EventArgs) Handles Me.Click
        _OnPerformClick()
    End Sub

#End Region

#Region "Public Function"

    Public Sub R_PerformClick()
        _OnPerformClick()
    End Sub

    Private Sub _OnPerformClick()
        Dim loForm As R_FormBase = Nothing
        Dim loParameter As Object = Nothing

        '#1 define variable
        Dim loEx As New R_Common.R_Exception
        Dim lcTitle As String
        Dim lcTabName As String
        Dim loDoc As R_DocumentWindow
        Dim lcAccessDetail As String

        Try
            ' Layout is suspended for the whole operation and resumed in the outer Finally, even
            ' when a step throws.
            Me.FindForm.SuspendLayout()
            ' Precondition: the host form implements R_IFormAccess, otherwise the cast throws and
            ' the error is shown instead of opening anything.
            lcAccessDetail = DirectCast(Me.FindForm, R_IFormAccess).R_AccessDetail

            '#3 Event before open
            RaiseEvent R_Before_Open_Form(loForm, loParameter)

            '#4 event after open form
            RaiseEvent R_Access_Detail_Form(lcAccessDetail)

            '#5 Need to lock after open form, 
            'because conductor of child form can be block when the field was fill in conductor of child form.
            If lcAccessDetail <> "V" AndAlso loForm IsNot Nothing Then
                ' The host is locked only when a form was supplied and the access code is not "V",
                ' so a view-only open leaves it unlocked.
                CType(Me.FindForm, R_FormBase).R_LockUnlockSubDetail(R_eLockUnlock.Lock)
            End If

            If loForm IsNot Nothing Then
                With CType(loForm, R_IFormAccess)
                    ' An inquiry host always forces view access "V" on the detail, whatever the
                    ' handler returned.
                    If CType(Me.FindForm, R_FormBase).R_IsInquiryForm Then
                        lcAccessDetail = "V"
                    End If
                    If CType(Me.FindForm, R_FormBase).R_AlreadyLocked Then
                        ' The access code reaches the detail form only when the host reports it is
                        ' already locked.
                        ._SetAccess(lcAccessDetail)
                    End If
                End With


                'mendapatkan nama form tabpage
                lcTitle = loForm.Text.ToString().Trim()
                lcTabName = loForm.Name.ToString().Trim()
                loDoc = Nothing
                ' Precondition: the host form sits exactly four parent levels below a RadDock;
                ' otherwise the cast fails and the error is displayed.
                With DirectCast(Me.FindForm.Parent.Parent.Parent.Parent, Telerik.WinControls.UI.Docking.RadDock)
                    Try
                        ' The window key is "DockWindow" + form name + "Detail", so a second click
                        ' for the same form finds the existing window and just reactivates it.
                        loDoc = DirectCast(.DockWindows("DockWindow" & lcTabName & "Detail"), R_DocumentWindow)
                    Catch ex As KeyNotFoundException
                        loDoc = New R_DocumentWindow
                        loDoc.Name = "DockWindow" & lcTabName & "Detail"
                        loDoc.Text = lcTitle
                        loDoc.R_Form = loForm
                        ' The count is read before AddDocument, so the new window gets the next
                        ' index, for example 3 when three windows already exist.
                        loDoc.R_DocumentIndex = .DockWindows.Count

                        'tambahan
                        loForm.Owner = Me.FindForm
                        loForm.FormBorderStyle = FormBorderStyle.None
                        loForm.TopLevel = False
                        loForm.Dock = DockStyle.None
                        loForm._FormParameter = loParameter

                        ' Inquiry mode spreads from host to detail, and controls on the detail are
                        ' enabled as inquiry controls.
                        If CType(Me.FindForm, R_FormBase).R_IsInquiryForm Then
                            loForm.R_InquiryOwner = CType(Me.FindForm, R_FormBase)
                            loForm._IsInquiryForm = True
                            loForm._EnableControlInquiry()
                        End If

                        loDoc.Controls.Add(DirectCast(loForm, Control))
                        If Not String.IsNullOrEmpty(_cTitle) Then
                            loDoc.Text = _cTitle
                        End If
                        loDoc.AutoScroll = True
                        loForm.Show()
                        ' The detail's header conductor, if it is an R_Conductor, starts in mode
                        ' None.
                        If loForm.R_ConductorHeader IsNot Nothing Then
                            If TypeOf loForm.R_ConductorHeader Is R_Conductor Then
                                DirectCast(loForm.R_ConductorHeader, R_Conductor).R_SetMode(R_Conductor.e_Mode.None)
                            End If
                        End If
                        .AddDocument(loDoc)

                        ' Initialization runs only after the window is docked, passing the
                        ' parameter, the Detail model and this button as the source.
                        CType(loForm, R_IFormBase)._InitFromMaster(loParameter, R_eFormModel.Detail, Me, Nothing)

                        loDoc.TabStrip.TabIndex = 0
                    Finally
                        ' This runs whether the window was found or created, so the target window
                        ' is always brought to the front.
                        If loDoc IsNot Nothing Then
                            .ActiveWindow = loDoc
                        End If

                        ' Every other document's form is disabled, except the host and windows
                        ' whose predefined component allows copy access or that are predefined
                        ' without such a component.
                        For Each lodoc_tmp As R_DocumentWindow In .DockWindows
                            If lodoc_tmp Is loDoc Then Continue For
                            If lodoc_tmp.R_PredefinedDockComponent IsNot Nothing Then
                                If Not lodoc_tmp.R_PredefinedDockComponent.R_CopyAccess Then
                                    If lodoc_tmp.R_Form IsNot Me.FindForm Then
                                        lodoc_tmp.R_Form.Enabled = False
                                    End If
                                End If
                            Else
                                If Not lodoc_tmp.R_IsPredefined And lodoc_tmp.R_Form IsNot Me.FindForm Then
                                    lodoc_tmp.R_Form.Enabled = False
                                End If
                            End If
                        Next
                    End Try
                End With
                ' The host stays disabled until something else re-enables it, so the user works
                ' only in the detail.
                Me.FindForm.Enabled = False
            End If
        Catch ex As Exception
            ' Errors are collected rather than rethrown, so the Finally can resume layout before
            ' they are displayed.
            loEx.Add(ex)
        Finally
            If Me.FindForm IsNot Nothing Then
                Me.FindForm.ResumeLayout(True)
            End If
        End Try

        If loEx.Haserror Then
            CType(Me.FindForm, R_FormBase).R_DisplayException(loEx)
        End If
    End Sub

#End Region

End Class
