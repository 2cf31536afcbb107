' Hosts an HTML editor in a popup for viewing or editing an email template and hands the edited
' template back to the caller. When the master initializes the form, it adds an Editor to
' pnlEditor and loads the template ID and description from the parameter. It then converts the
' body and its image list through DTOHtml into editor HTML and hooks key presses in the browser
' body. When the popup returns, the editor content goes back through DTOHtml into a new parameter
' object, and on OK both text fields must be non-blank. The parameter stored during initialization
' is read by the key handler and both return handlers.
Imports LiveSwitch.TextControl
Imports R_Common
Imports R_FrontEndResources.ResourcesTemplateForm
Imports R_FrontEnd.Template

Public Class R_EmailTemplateForm
    Private _Editor As Editor
    ''' <summary>
    ''' Parameter received at initialization; the key handler and both popup handlers read its
    ''' TemplateAction, so they depend on initialization having run.
    ''' </summary>
    Private _oParameter As R_EmailTemplateFormPar
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Private Sub R_EmailTemplateForm_R_Init_From_Master(poParameter As Object) Handles Me.R_Init_From_Master

        Dim loEx As New R_Exception
        Dim loDTOHtml As DTOHtml
        Dim lcNewHtml As String
        Dim loWebBrowser As WebBrowser
        Dim loParam As R_EmailTemplateFormPar
        Dim loToolStrip As ToolStrip

        Try
            ' The editor is created and docked before the action is checked, so it exists even
            ' when the action is neither View nor Edit.
            _Editor = New Editor
            _Editor.TabIndex = 5
            _Editor.Dock = DockStyle.Fill
            Me.pnlEditor.Controls.Add(_Editor)

            _oParameter = poParameter
            loParam = _oParameter
            ' View mode shows ID and description read-only and disables the editor toolbar, taken
            ' from the editor's Controls at index 1.
            If loParam.TemplateAction = R_eEmailTemplateAction.View Then
                Me.txtTemplateID.Text = loParam.TemplateID
                Me.txtDesc.Text = loParam.TemplateDescription
                txtTemplateID.Enabled = False
                txtDesc.Enabled = False
                loToolStrip = CType(_Editor.Controls(1), ToolStrip)
                loToolStrip.Enabled = False
            ElseIf loParam.TemplateAction = R_eEmailTemplateAction.Edit Then
                Me.txtTemplateID.Text = loParam.TemplateID
                Me.txtDesc.Text = loParam.TemplateDescription
                txtTemplateID.Enabled = True
                txtDesc.Enabled = True
            Else
                Exit Sub
            End If

            loParam = Nothing

            'DTOHtml to convert with image
            loDTOHtml = New DTOHtml
            loDTOHtml.HtmlText = _oParameter.TemplateBody
            ' With no image list, only the HTML text is converted.
            If _oParameter.TemplateImageList IsNot Nothing Then
                For Each item In _oParameter.TemplateImageList
                    loDTOHtml.Images.Add(New DTOImage With {.FileId = item.FileID, .FileSrc = item.FilePath})
                Next
            End If

            ' Pumps the message loop until the editor's document has a body; FromDTOHtml and the
            ' KeyDown hookup below need a loaded document.
            While (_Editor.Document.Body Is Nothing)
                Application.DoEvents()
            End While

            lcNewHtml = _Editor.FromDTOHtml(loDTOHtml)

            _Editor.Html = lcNewHtml

            ' The editor's WebBrowser is taken from its Controls at index 0.
            loWebBrowser = _Editor.Controls(0)
            AddHandler loWebBrowser.Document.Body.KeyDown, AddressOf WebBrowser_KeyDown

        Catch ex As Exception
            ' Errors are collected and rethrown after the Try block, so the caller gets them as
            ' one R_Exception.
            loEx.Add(ex)
        End Try
        loEx.ThrowExceptionIfErrors()
    End Sub

    Private Sub WebBrowser_KeyDown(sender As Object, e As HtmlElementEventArgs)
        ' Cancels every key press in View mode, so the body cannot be typed into even though the
        ' browser stays enabled.
        If _oParameter.TemplateAction = R_eEmailTemplateAction.View Then
            e.ReturnValue = False
        End If
    End Sub

    Private Sub btnRtnPopup_R_SetPopUpResult(ByRef poEntityResult As Object) Handles btnRtnPopup.R_SetPopUpResult
        Dim loParam As R_EmailTemplateFormPar
        Dim loDTOHtml As DTOHtml

        ' Only Edit and New produce a result; in View mode poEntityResult is left as it was.
        If _oParameter.TemplateAction = R_eEmailTemplateAction.Edit Or
            _oParameter.TemplateAction = R_eEmailTemplateAction.[New] Then

            loDTOHtml = _Editor.toDTOHtml()

            loParam = New R_EmailTemplateFormPar
            loParam.TemplateAction = _oParameter.TemplateAction
            loParam.TemplateBody = loDTOHtml.HtmlText
            ' ID and description are trimmed, so surrounding spaces never reach the caller.
            loParam.TemplateID = txtTemplateID.Text.Trim
            loParam.TemplateDescription = txtDesc.Text.Trim

            If loDTOHtml.Images IsNot Nothing Then
                loParam.TemplateImageList = New List(Of R_EmailTemplateFormImage)
                For Each loImage In loDTOHtml.Images
                    loParam.TemplateImageList.Add(New R_EmailTemplateFormImage With {
                                                  .FileID = loImage.FileId,
                                                  .FilePath = loImage.FileSrc})
                Next
            End If

            poEntityResult = loParam

        End If
    End Sub

    Private Sub btnRtnPopup_R_ValidationPopUpResult(ByRef plCancel As Boolean, poButton As DialogResult) Handles btnRtnPopup.R_ValidationPopUpResult
        ' Checks run only when OK is pressed in Edit or New mode; other buttons and View mode pass
        ' through unchecked.
        If poButton = DialogResult.OK And (_oParameter.TemplateAction = R_eEmailTemplateAction.Edit Or
            _oParameter.TemplateAction = R_eEmailTemplateAction.[New]) Then
            plCancel = Not _Validate()
        End If
    End Sub

    ''' <summary>
    ''' Both fields are checked before any message is shown, so the user sees every missing value at
    ''' once; text that is only whitespace counts as empty.
    ''' </summary>
    Private Function _Validate() As Boolean
        Dim loEx As New R_Exception
        If String.IsNullOrWhiteSpace(txtTemplateID.Text) Then
            loEx.Add("", "Please fill Template ID")
        End If
        If String.IsNullOrWhiteSpace(txtDesc.Text) Then
            loEx.Add("", "Please fill Template Description")
        End If

        If loEx.Haserror Then
            Me.R_DisplayException(loEx)
            Return False
        End If
        Return True
    End Function

End Class
''' <summary>
''' Carries the template into the form and, from Edit or New, back out as the popup result.
''' </summary>
Public Class R_EmailTemplateFormPar
    Property TemplateID As String
    Property TemplateDescription As String
    Property TemplateBody As String
    Property TemplateAction As R_eEmailTemplateAction
    Property TemplateImageList As List(Of R_EmailTemplateFormImage)
End Class
Public Class R_EmailTemplateFormImage
    Property FileID As String
    Property FilePath As String
End Class
