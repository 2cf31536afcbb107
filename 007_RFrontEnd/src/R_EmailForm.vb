Option Explicit On
Imports Telerik.WinControls
Imports Telerik.WinControls.UI
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports LiveSwitch.TextControl
Imports System.IO
Imports R_Common
Imports R_FrontEnd.Resources

''' <summary>
''' Dialog that gathers reply-to, To, CC, BCC, subject, an HTML body with embedded images and file
''' attachments into R_EmailEngineResult. The caller reads R_DialogResult afterwards, and the result
''' is OK only after validation passes.
''' </summary>
Public Class R_EmailForm
    Implements R_IEmailForm

#Region "Object"
    Private _DialogResult As DialogResult
    Private _EmailEngineResult As R_EmailEngineFrontPar
    Private _Editor As Editor
    Private _AttachmentCount As Integer = 0
#End Region

#Region "Property"
    ''' <summary>
    ''' The R_IEmailForm members are implemented privately, so callers reach them through this
    ''' interface view of the form.
    ''' </summary>
    Public ReadOnly Property Email As R_IEmailForm
        Get
            Return Me
        End Get
    End Property

#Region "InterFaceImplement"
    Private _Enable_ReplyTo As Boolean
    Private _Enable_To As Boolean
    Private _Additional_To As Boolean
    Private _Enable_Subject As Boolean
    Private _Reply_To As String
    Private _To As String
    Private _Subject As String

    Private Property R_DialogResult As DialogResult Implements R_IEmailForm.R_DialogResult
        Set(value As DialogResult)
            _DialogResult = value
        End Set
        Get
            Return _DialogResult
        End Get
    End Property

    Private Property R_EmailEngineResult As R_Common.R_EmailEngineFrontPar Implements R_IEmailForm.R_EmailEngineResult
        Set(value As R_Common.R_EmailEngineFrontPar)
            _EmailEngineResult = value
        End Set
        Get
            Return _EmailEngineResult
        End Get
    End Property

    ''' <summary>
    ''' Enable Reply to Text Boc
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Property R_Enable_ReplyTo As Boolean Implements R_IEmailForm.R_Enable_ReplyTo
        Set(value As Boolean)
            _Enable_ReplyTo = value
        End Set
        Get
            Return _Enable_ReplyTo
        End Get
    End Property

    ''' <summary>
    ''' Enable Subject Text Box
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Property R_Enable_Subject As Boolean Implements R_IEmailForm.R_Enable_Subject
        Set(value As Boolean)
            _Enable_Subject = value
        End Set
        Get
            Return _Enable_Subject
        End Get
    End Property

    ''' <summary>
    ''' Enable To Combo box
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Property R_Enable_To As Boolean Implements R_IEmailForm.R_Enable_To
        Set(value As Boolean)
            _Enable_To = value
        End Set
        Get
            Return _Enable_To
        End Get
    End Property

    ''' <summary>
    ''' Allow additional To mail address typed in To Combo box
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Property R_Additional_To As Boolean Implements R_IEmailForm.R_Additional_To
        Set(value As Boolean)
            _Additional_To = value
        End Set
        Get
            Return _Additional_To
        End Get
    End Property

    ''' <summary>
    ''' Text contain single replyto mail address
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Property R_Reply_To As String Implements R_IEmailForm.R_Reply_To
        Set(value As String)
            _Reply_To = value
        End Set
        Get
            Return _Reply_To
        End Get
    End Property

    ''' <summary>
    ''' Text contain email subject
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Property R_Subject As String Implements R_IEmailForm.R_Subject
        Set(value As String)
            _Subject = value
        End Set
        Get
            Return _Subject
        End Get
    End Property

    ''' <summary>
    ''' Text contain To mail addresses separate by ";"
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Property R_To As String Implements R_IEmailForm.R_To
        Set(value As String)
            _To = value
        End Set
        Get
            Return _To
        End Get
    End Property

#End Region
#End Region

#Region "Constructor"
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _DialogResult = DialogResult.Cancel
        ' The result stays Cancel unless btnOk_Click completes, so closing the form any other way
        ' reports Cancel.
        _EmailEngineResult = New R_EmailEngineFrontPar

        _Enable_ReplyTo = True
        _Enable_To = True
        ' By default the To box only allows choosing among the preset addresses, and free typing
        ' is off.
        _Additional_To = False
        _Enable_Subject = True
        _Reply_To = ""
        _To = ""
        _Subject = ""
    End Sub
#End Region

#Region "Form Handle"
    ''' <summary>
    ''' The interface properties are read only here, so they must be set before the form is shown.
    ''' Later changes do not reach the controls.
    ''' </summary>
    Private Sub R_EmailForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        pnlAttachment.IsExpanded = False
        _Editor = New Editor

        'Placement Editor
        _Editor.Dock = DockStyle.Fill
        pnlBody.Controls.Add(_Editor)


        'From Textbox
        txtFrom.Text = _Reply_To.Trim
        txtFrom.Enabled = _Enable_ReplyTo

        ''To DropDownList
        txtTo.Items.Clear()
        If Not String.IsNullOrWhiteSpace(_To) Then
            _To = _To.Replace(",", ";")
            For Each _item As String In _To.Split(";"c)
                With txtTo
                    If Not String.IsNullOrWhiteSpace(_item) Then .Items.Add(_item.Trim(), True)
                End With
            Next
        End If
        txtTo.Enabled = _Enable_To
        If _Enable_To Then
            If Not _Additional_To Then
                ' DropDownList blocks typing, so recipients come only from CheckedItems. DropDown
                ' lets the user type, and btnOk_Click then splits txtTo.Text on ";".
                txtTo.DropDownListElement.DropDownStyle = RadDropDownStyle.DropDownList
            Else
                txtTo.DropDownListElement.DropDownStyle = RadDropDownStyle.DropDown
            End If
        End If

        'Subject
        txtSubject.Text = _Subject.Trim
        txtSubject.Enabled = _Enable_Subject
    End Sub

    Private Sub pnlAttachment_Collapsed(sender As Object, e As EventArgs) Handles pnlAttachment.Collapsed
        pnlAttachment.AutoScroll = False
        ' The two heights differ by 161, the height of the expanded attachment panel.
        Me.Height = 469
    End Sub

    Private Sub pnlAttachment_Expanded(sender As Object, e As EventArgs) Handles pnlAttachment.Expanded
        pnlAttachment.AutoScroll = True
        'Resize Form when expand Attachment control
        Me.Height = 630
    End Sub
#End Region

#Region "Button Handle"
    ''' <summary>
    ''' Getting and Validating Value from this Form. Send Data from this form to EmailEngineResult
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Dim loRHtml As DTOHtml

        Dim loEx As New R_Exception

        'Send all data from editor to EmailParameter object
        Try
            'Call Validate
            If Not _Validating() Then
                ' On failed validation the form stays open and the dialog result is unchanged.
                Exit Sub
            End If

            loRHtml = _Editor.toDTOHtml()

            'Set email engine class value into EmailResultParameter
            With _EmailEngineResult
                'From
                .Message.EMAIL_FROM = txtFrom.Text.Trim

                ' EMAIL_TO is cleared first so a second OK press does not append to the value from
                ' an earlier try.
                .Message.EMAIL_TO = ""
                Dim llFirstTo As Boolean = True

                'To Checklist
                If _Additional_To Then
                    Dim lcToItems As String() = txtTo.Text.Split(";"c)
                    For Each lcToIt As String In lcToItems
                        If Not String.IsNullOrWhiteSpace(lcToIt) Then
                            If Not llFirstTo Then .Message.EMAIL_TO &= ";" : llFirstTo = True
                            .Message.EMAIL_TO &= lcToIt.Trim
                            llFirstTo = False
                        End If
                    Next
                Else
                    For Each lcToIt As RadCheckedListDataItem In txtTo.CheckedItems
                        If Not llFirstTo Then .Message.EMAIL_TO &= ";" : llFirstTo = True
                        .Message.EMAIL_TO &= lcToIt.Text.Trim
                        llFirstTo = False
                    Next
                End If

                'Subject
                .Message.EMAIL_SUBJECT = txtSubject.Text.Trim

                'CC
                .Message.EMAIL_CC = txtCC.Text.Trim

                'BCC
                .Message.EMAIL_BCC = txtBCC.Text.Trim

                'Body
                .Message.EMAIL_BODY = loRHtml.HtmlText

                'Body Flag
                .Message.FLAG_HTML = True

                'Add Embedded to collection
                If loRHtml.Images.Count > 0 Then
                    ' The Embeddeds and Attachments lists are only replaced when there are items.
                    ' Otherwise they are left untouched.
                    .Embeddeds = New List(Of R_EmailEngineFrontFile)
                    For Each lodtoImage As DTOImage In loRHtml.Images
                        .Embeddeds.Add(New R_EmailEngineFrontFile With {.FilePath = lodtoImage.FileSrc.Trim, .FileId = lodtoImage.FileId.Trim, .FileName = lodtoImage.FileId.Trim, .FileExtension = Path.GetExtension(lodtoImage.FileSrc.Trim)})
                    Next
                End If

                'Add Attachment
                If _AttachmentCount > 0 Then
                    .Attachments = New List(Of R_EmailEngineFrontFile)
                    For liCount As Integer = 0 To _AttachmentCount - 1
                        ' The lookup depends on the rows being named txt_00 through txt_NN with no
                        ' gaps. _RepositionAttachment keeps that true after a removal.
                        Dim lcControlRadTextBox = CType(pnlAttachment.Controls(0).Controls(0).Controls("txt_" & liCount.ToString("00").Trim), RadTextBox)
                        ' FileId follows the current row order, so ids are Att_00, Att_01 and so
                        ' on after any removal.
                        .Attachments.Add(New R_EmailEngineFrontFile With {.FilePath = lcControlRadTextBox.Text.Trim, .FileId = "Att_" & liCount.ToString("00").Trim, _
                                                                        .FileName = Path.GetFileNameWithoutExtension(lcControlRadTextBox.Text.Trim), .FileExtension = Path.GetExtension(lcControlRadTextBox.Text.Trim)})
                    Next

                End If
            End With

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' If an exception occurs, the form stays open with the error shown and the previous dialog
        ' result kept.
        If loEx.Haserror Then
            Me.R_DisplayException(loEx)
        Else
            _DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        _DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Validate all Component in this form
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function _Validating() As Boolean
        Dim lcEmptyString As String = "This Field cannot be empty"
        Dim lcEmailAddString As String = "Email Address for this field is not valid"
        Dim llResult As Boolean = True
        Dim llResultEmailTo As Boolean

        'From
        If String.IsNullOrWhiteSpace(txtFrom.Text) Then
            ErrEmpty.SetError(txtFrom, lcEmptyString)
            llResult = False
        ElseIf Not IsEmail(txtFrom.Text) Then
            ErrEmpty.SetError(txtFrom, lcEmailAddString)
            llResult = False
        Else
            ErrEmpty.SetError(txtFrom, "")
        End If

        'To
        If String.IsNullOrWhiteSpace(txtTo.Text) Then
            ErrEmpty.SetError(txtTo, lcEmptyString)
            llResult = False
        Else
            llResultEmailTo = True
            ' This flag stays set only if no item was visited. Split always returns at least one
            ' element, so the "check one or more" message can only come from checked-list mode.
            Dim lcEmptyCheckList As String = True
            If _Additional_To Then
                Dim lcToItems As String() = txtTo.Text.Split(";"c)
                For Each lcToIt As String In lcToItems
                    lcEmptyCheckList = False
                    ' Blank segments are skipped, so a trailing ";" does not fail validation.
                    If Not String.IsNullOrWhiteSpace(lcToIt) Then
                        If Not IsEmail(lcToIt.Trim) Then
                            llResultEmailTo = False
                            Exit For
                        End If
                    End If
                Next
            Else
                For Each itmTo As RadCheckedListDataItem In txtTo.CheckedItems
                    lcEmptyCheckList = False
                    If Not IsEmail(itmTo.Text.Trim) Then
                        llResultEmailTo = False
                        Exit For
                    End If
                Next
            End If

            'Validation for CheckedListTo
            If lcEmptyCheckList Then
                ErrEmpty.SetError(txtTo, "Please check one or more option")
                llResult = False
            ElseIf Not llResultEmailTo Then
                ErrEmpty.SetError(txtTo, lcEmailAddString)
                llResult = False
            Else
                ErrEmpty.SetError(txtTo, "")
            End If
        End If


        'CC
        If Not String.IsNullOrWhiteSpace(txtCC.Text) AndAlso Not IsEmail(txtCC.Text) Then
            ErrEmpty.SetError(txtCC, lcEmailAddString)
            llResult = False
        Else
            ErrEmpty.SetError(txtCC, "")
        End If

        'BCC
        If Not String.IsNullOrWhiteSpace(txtBCC.Text) AndAlso Not IsEmail(txtBCC.Text) Then
            ErrEmpty.SetError(txtBCC, lcEmailAddString)
            llResult = False
        Else
            ErrEmpty.SetError(txtBCC, "")
        End If

        'Subject
        If String.IsNullOrWhiteSpace(txtSubject.Text) Then
            ErrEmpty.SetError(txtSubject, lcEmptyString)
            llResult = False
        Else
            ErrEmpty.SetError(txtSubject, "")
        End If

        Return llResult
    End Function

    ''' <summary>
    ''' Function for check email address is valid or not
    ''' </summary>
    ''' <param name="email"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsEmail(email As String) As Boolean
        'Email address is not like "@gmail.com" and not like "1234@@gmail.com"
        Dim lcExpression As String = "^[a-zA-Z][\w\.-]*[a-zA-Z0-9]@[a-zA-Z0-9][\w\.-]*[a-zA-Z0-9]\.[a-zA-Z][a-zA-Z\.]*[a-zA-Z]$"

        'Email address must be PermissableCharacters@FollowedByAtSign.Any characters.(xxx@xxx.xxx)
        Dim lcMatch As Match = Regex.Match(email, lcExpression)
        If lcMatch.Success Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub btnAttachment_Click(sender As Object, e As EventArgs) Handles btnAttachment.Click
        ' Chosen files are handled in OpenDialog_FileOk, so the return value here is not needed.
        OpenDialog.ShowDialog()
    End Sub

    ''' <summary>
    ''' Process Event after File Selected
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OpenDialog_FileOk(sender As Object, e As CancelEventArgs) Handles OpenDialog.FileOk
        'Add Attachment control event for every file that user input for attachment
        For Each lcFilename As String In OpenDialog.FileNames
            ' The current count is passed before incrementing, so each new file takes the next
            ' free index after the existing rows.
            _CreateAttachment(_AttachmentCount, lcFilename.Trim)
            _AttachmentCount += 1
        Next
        ' Expanding raises pnlAttachment_Expanded, which enlarges the form.
        pnlAttachment.IsExpanded = True
    End Sub
#End Region

#Region "Control Handle"
    ''' <summary>
    ''' Create Attachment Textbox and Event
    ''' </summary>
    ''' <param name="pnCount">Attachment Counter</param>
    ''' <param name="pcPath">Path of the file that user selected</param>
    ''' <remarks></remarks>
    Private Sub _CreateAttachment(pnCount As Integer, pcPath As String)
        Dim lcControlRadButton As New R_RadButton
        Dim lcControlRadTextBox As New R_RadTextBox

        'Define Attachment TextBox
        With lcControlRadTextBox
            ' The two-digit suffix is read back with Strings.Right(name, 2) in _btn_Click, so the
            ' naming scheme holds for indices 0 to 99.
            .Name = "txt_" & pnCount.ToString("00")
            .Size = New Size(790, 20)
            ' Rows are 29 px apart, so row 2 sits at y = 13 + 58 = 71. The button is placed at x =
            ' 12 + 790 + 6 = 808 and 2 px higher because it is 24 px tall against the 20 px
            ' textbox.
            .Location = New Point(12, 13 + (pnCount * 29))
            .Text = pcPath.Trim
            .ReadOnly = True
        End With
        pnlAttachment.Controls.Add(lcControlRadTextBox)

        'Define Attachment Button For Hide Textbox
        With lcControlRadButton
            .Name = "btn_" & pnCount.ToString("00")
            .Size = New Size(22, 24)
            .Location = New Point(12 + lcControlRadTextBox.Width + 6, 11 + (pnCount * 29))
            .R_FontType = R_FontTypeEnumeration.eFontType.Reguler
            .Text = "X"
            .ForeColor = Color.Red
            AddHandler lcControlRadButton.Click, AddressOf _btn_Click
            pnlAttachment.Controls.Add(lcControlRadButton)
        End With
    End Sub

    ''' <summary>
    ''' Button Event If User want remove any attachment
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _btn_Click(sender As Object, e As EventArgs)
        ''Control Variable
        Dim lcControlRadButton = CType(sender, R_RadButton)
        Dim lcControlRadTextBox As R_RadTextBox

        ''Get Numerical Number from Sender Name (Ex: btn_02 will get number 2) For Access Control
        Dim liOrder As Integer = CInt(Strings.Right(lcControlRadButton.Name.Trim, 2))

        ''Get Control Name For Access
        Dim lcControlName = "txt_" & Strings.Right(lcControlRadButton.Name.Trim, 2)

        ''Get and Access Textbox
        lcControlRadTextBox = CType(pnlAttachment.Controls(0).Controls(0).Controls(lcControlName), R_RadTextBox)

        ''Remove Textbox and Button
        pnlAttachment.Controls(0).Controls(0).Controls.Remove(lcControlRadTextBox)
        ' The handler is detached before the button is removed and disposed, so the delegate does
        ' not keep it referenced.
        RemoveHandler lcControlRadButton.Click, AddressOf _btn_Click
        pnlAttachment.Controls(0).Controls(0).Controls.Remove(lcControlRadButton)

        ''Collapse panel if file is just last attachment
        If _AttachmentCount = 1 Then
            pnlAttachment.IsExpanded = False
        End If

        'Dispose Textbox and Button
        lcControlRadButton.Dispose() : lcControlRadButton = Nothing
        lcControlRadTextBox.Dispose() : lcControlRadTextBox = Nothing

        ''Reorder/Reposition after remove some control
        _RepositionAttachment(liOrder)
        _AttachmentCount -= 1
        Me.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Reposition Control if it has deleted, after the deleted button it will moving up with it's Text Box
    ''' </summary>
    ''' <param name="pnOrder">Deleted Object Order</param>
    ''' <remarks></remarks>
    Private Sub _RepositionAttachment(pnOrder As Integer)
        'Check attachmentcount is bigger than 0 and deleted object order is not the laast attachment
        If Not _AttachmentCount <= 0 AndAlso Not pnOrder = _AttachmentCount - 1 Then
            'Controls Variabel
            Dim lcControlRadButton As R_RadButton
            Dim lcControlRadTextBox As R_RadTextBox

            ' Each later row moves up one slot and takes the name of index - 1. After removing row
            ' 1 of 4, rows 2 and 3 become txt_01 and txt_02.
            For liCount As Integer = pnOrder + 1 To _AttachmentCount - 1
                Dim lcControlNameTextBox = "txt_" & liCount.ToString("00").Trim
                Dim lcControlNameButton = "btn_" & liCount.ToString("00").Trim

                lcControlRadTextBox = CType(pnlAttachment.Controls(0).Controls(0).Controls(lcControlNameTextBox), R_RadTextBox)
                lcControlRadButton = CType(pnlAttachment.Controls(0).Controls(0).Controls.Item(lcControlNameButton), R_RadButton)

                ''If these control is not null
                If Not lcControlRadTextBox Is Nothing Then
                    'Replace To Deleted Control Location, Name and Size
                    With lcControlRadTextBox
                        .Location = New Point(12, 13 + ((liCount - 1) * 29))
                        .Name = "txt_" & (liCount - 1).ToString("00")
                    End With
                End If
                If Not lcControlRadButton Is Nothing Then
                    With lcControlRadButton
                        ' The textbox width is used to place the button, so the textbox and button
                        ' are expected to exist as a pair.
                        .Location = New Point(12 + lcControlRadTextBox.Width + 6, 11 + ((liCount - 1) * 29))
                        .Name = "btn_" & (liCount - 1).ToString("00")
                    End With
                End If

            Next

        End If
    End Sub
#End Region

End Class
