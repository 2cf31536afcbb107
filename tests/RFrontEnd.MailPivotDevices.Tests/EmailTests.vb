Imports System.IO
Imports R_Common
Imports R_FrontEnd
Imports Telerik.WinControls.UI
Imports Xunit

''' <summary>
''' An e-mail composed in R_EmailForm and sent through R_EmailEngineClient; a template edited through
''' R_EmailTemplateButton / R_EmailTemplateForm.
''' </summary>
<Collection("UI")>
Public Class EmailTests

    ''' <summary>The HTML editor's text box (where the editor stand-in edits the HTML under Mono).</summary>
    Private Shared Function BodyBox(poPanel As Control) As TextBox
        ' Single throws unless the panel has exactly one Editor child and that editor has exactly
        ' one TextBox.
        Return poPanel.Controls.OfType(Of LiveSwitch.TextControl.Editor).Single().Controls.OfType(Of TextBox).Single()
    End Function

    ''' <summary>
    ''' Writes an 8×8 PNG to a fixed path in the working folder, overwriting any earlier one, and
    ''' returns that full path.
    ''' </summary>
    Private Shared Function Logo() As String
        Dim lcImage As String = Path.GetFullPath("logo.png")
        Using loLogo As New Bitmap(8, 8)
            loLogo.Save(lcImage, Imaging.ImageFormat.Png)
        End Using
        Return lcImage
    End Function

    <Fact>
    Public Sub EmailForm_ComposedMail_IsSentToTheOutbox_WithItsEmbeddedImage()
        Dim lcImage As String = Logo()
        Dim lcId As String = Nothing
        ' No control is hosted: the steps open the e-mail form themselves, so it is the first
        ' modal and gets the first answer, and ShowDialog returns once OK closes it.
        Ui.Run(Nothing,
               Sub()
                   Dim loForm As New R_EmailForm
                   With loForm.Email
                       .R_Reply_To = "sender@example.com"
                       .R_To = "anna@example.com;budi@example.com"
                       .R_Subject = "Monthly report"
                   End With
                   loForm.ShowDialog()
                   Assert.Equal(DialogResult.OK, loForm.Email.R_DialogResult)
                   ' The form's result gets company, user and program from the session before the
                   ' client saves it; R_SaveEmail returns the id that names the .eml file.
                   Dim loMail As R_EmailEngineFrontPar = loForm.Email.R_EmailEngineResult
                   loMail.COMPANY_ID = R_GlobalVar.CompId
                   loMail.USER_ID = R_GlobalVar.UserId
                   loMail.PROGRAM_ID = "GSM00500"
                   lcId = New R_EmailEngineClient().R_SaveEmail(loMail)
               End Sub,
               Sub(f)
                   Ui.Find(Of Control)(f, "txtCC").Text = "cc@example.com"
                   ' The body refers to the logo by its file URI; the saved mail is expected to
                   ' embed it as part img00 and point the img at cid:img00.
                   BodyBox(Ui.Find(Of Control)(f, "pnlBody")).Text = "<p>Dear all,</p><img src=""" & New Uri(lcImage).AbsoluteUri & """>"
                   Ui.Find(Of RadButton)(f, "btnOk").PerformClick()
               End Sub)
        ' Outbox is relative to the working folder, which HostFixture sets to the test assembly's
        ' folder.
        Dim lcMail As String = File.ReadAllText(Path.Combine("Outbox", lcId & ".eml"))
        Assert.Contains("Subject: Monthly report", lcMail)
        ' The semicolon-separated recipients are expected in one To header, joined by a comma and
        ' a space.
        Assert.Contains("To: anna@example.com, budi@example.com", lcMail)
        Assert.Contains("Cc: cc@example.com", lcMail)
        Assert.Contains("cid:img00", lcMail)
        ' The check ignores case, since MIME header names are case-insensitive.
        Assert.Contains("Content-ID: <img00>", lcMail, StringComparison.OrdinalIgnoreCase)
    End Sub

    <Fact>
    Public Sub EmailTemplateButton_NewTemplate_ComesBackWithBodyAndImages()
        Dim lcImage As String = Logo()
        Dim loButton As New R_EmailTemplateButton
        Dim loResult As R_EmailTemplateFormPar = Nothing
        ' The form opens for a new template through the parameter that R_Before_Open_Form sets.
        AddHandler loButton.R_Before_Open_Form, Sub(ByRef poPar As R_EmailTemplateFormPar) poPar = New R_EmailTemplateFormPar With {.TemplateAction = R_eEmailTemplateAction.[New]}
        ' The result is kept only when the form closes with OK, so a cancelled form leaves
        ' loResult Nothing.
        AddHandler loButton.R_After_Open_Form, Sub(peResult, poEntity) If peResult = DialogResult.OK Then loResult = poEntity
        Ui.Run(loButton, AddressOf loButton.PerformClick,
               Sub(f)
                   Ui.Find(Of Control)(f, "txtTemplateID").Text = "WELCOME"
                   Ui.Find(Of Control)(f, "txtDesc").Text = "Welcome letter"
                   BodyBox(Ui.Find(Of Control)(f, "pnlEditor")).Text = "<p>Welcome</p><img src=""" & New Uri(lcImage).AbsoluteUri & """>"
                   Ui.Find(Of RadButton)(f, "btnOk").PerformClick()
               End Sub)
        Assert.Equal("WELCOME", loResult.TemplateID)
        Assert.Equal("Welcome letter", loResult.TemplateDescription)
        ' The file URI in the body becomes cid:img00, and the single image entry keeps the
        ' original path.
        Assert.Equal("<p>Welcome</p><img src=""cid:img00"">", loResult.TemplateBody)
        Assert.Equal(lcImage, loResult.TemplateImageList.Single().FilePath)
    End Sub

    <Fact>
    Public Sub EmailForm_InvalidCcAddress_KeepsTheFormOpen_AndCancelSendsNothing()
        Dim leResult As DialogResult
        Dim llOpenAfterOk As Boolean
        Ui.Run(Nothing,
               Sub()
                   Dim loForm As New R_EmailForm
                   With loForm.Email
                       .R_Reply_To = "sender@example.com"
                       .R_To = "anna@example.com"
                       .R_Subject = "Monthly report"
                   End With
                   loForm.ShowDialog()
                   leResult = loForm.Email.R_DialogResult
               End Sub,
               Sub(f)
                   ' A CC value without an at sign; OK must leave the form visible, which is read
                   ' before Cancel is pressed.
                   Ui.Find(Of Control)(f, "txtCC").Text = "anna.example.com"
                   Ui.Find(Of RadButton)(f, "btnOk").PerformClick()
                   llOpenAfterOk = f.Visible
                   Ui.Find(Of RadButton)(f, "btnCancel").PerformClick()
               End Sub)
        Assert.True(llOpenAfterOk)
        Assert.Equal(DialogResult.Cancel, leResult)
    End Sub

    <Fact>
    Public Sub EmailEngineClient_SendsALargeAttachmentInChunks_AndRefusesOneWithoutPath()
        Dim lbData As Byte() = Enumerable.Range(0, 500000).Select(Function(i) CByte(i Mod 251)).ToArray()
        File.WriteAllBytes("figures.bin", lbData)
        Dim loMail As New R_EmailEngineFrontPar With {.COMPANY_ID = "RCD", .USER_ID = "ADMIN", .PROGRAM_ID = "GSM00500",
            .Attachments = New List(Of R_EmailEngineFrontFile) From {New R_EmailEngineFrontFile With {
                .FilePath = Path.GetFullPath("figures.bin"), .FileId = "Att_00", .FileName = "figures", .FileExtension = ".bin"}}}
        loMail.Message.EMAIL_FROM = "sender@example.com"
        loMail.Message.EMAIL_TO = "anna@example.com"
        loMail.Message.EMAIL_SUBJECT = "Figures"
        loMail.Message.EMAIL_BODY = "Attached."
        Dim lcMail As String = File.ReadAllText(Path.Combine("Outbox", New R_EmailEngineClient().R_SaveEmail(loMail) & ".eml"))
        ' With the CRLF line breaks stripped, the Base64 of the whole file must appear unbroken,
        ' which holds only if every chunk arrives and in order.
        Assert.Contains(Convert.ToBase64String(lbData), lcMail.Replace(vbCrLf, ""))

        ' With an empty path, the save must throw R_Exception with the single error EFC003 and
        ' write no file, checked by counting the Outbox files before and after.
        loMail.Attachments(0).FilePath = ""
        Dim liSent As Integer = Directory.GetFiles("Outbox").Length
        Dim loEx = Assert.Throws(Of R_Exception)(Sub() Call New R_EmailEngineClient().R_SaveEmail(loMail))
        Assert.Equal("EFC003", loEx.ErrorList.Single().ErrNo, ignoreCase:=True)
        Assert.Equal(liSent, Directory.GetFiles("Outbox").Length)
    End Sub

    <Fact>
    Public Sub EmailTemplateForm_BlankTemplateId_IsRefused_AndCancelReturnsCancel()
        Dim loButton As New R_EmailTemplateButton
        ' Starting at None means that a handler which never ran fails the Cancel check.
        Dim leResult As DialogResult = DialogResult.None
        AddHandler loButton.R_Before_Open_Form, Sub(ByRef poPar As R_EmailTemplateFormPar) poPar = New R_EmailTemplateFormPar With {.TemplateAction = R_eEmailTemplateAction.[New]}
        AddHandler loButton.R_After_Open_Form, Sub(peResult, poEntity) leResult = peResult
        Dim loShown = Ui.Run(loButton, AddressOf loButton.PerformClick,
               Sub(f)
                   Ui.Find(Of Control)(f, "txtDesc").Text = "Welcome letter"
                   Ui.Find(Of RadButton)(f, "btnOk").PerformClick()
                   Ui.Find(Of RadButton)(f, "btnCancel").PerformClick()
               End Sub)
        ' Index 1 is the message shown after OK; it names only the missing Template ID, not the
        ' description, which was filled.
        Assert.Contains("Please fill Template ID", loShown(1))
        Assert.DoesNotContain("Please fill Template Description", loShown(1))
        Assert.Equal(DialogResult.Cancel, leResult)
    End Sub

End Class
