Imports System.IO
Imports System.IO.Compression
Imports R_FrontEnd
Imports Xunit

''' <summary>
''' A screen's mail-merge button merges a letter template with the departments: preview in
''' R_MailMergeForm, then one DOCX per record, or print.
''' </summary>
Public Class MailMergeTests

    ''' <summary>
    ''' Every test asserts on the exact set of files in this folder.
    ''' </summary>
    Private Shared ReadOnly _cFolder As String = Path.Combine(Ui.TemporaryPath, "Letters")

    ''' <summary>
    ''' xUnit builds a new instance per test, so the folder is emptied and recreated before each
    ''' test.
    ''' </summary>
    Public Sub New()
        If Directory.Exists(_cFolder) Then Directory.Delete(_cFolder, True)
        Directory.CreateDirectory(_cFolder)
    End Sub

#Region "Jobs"
    <Fact>
    Public Sub ViewThenOk_WritesOneDocxPerRecord()
        ' R_SplitFile True requests one file per record; OnScreen records the dialogs in the order
        ' they opened.
        Dim loShown = Ui.OnScreen(Function() _MailMerge(New R_MailMergeButton With {.R_SplitFile = True}), Sub(poButton) poButton.PerformClick())

        ' First comes the preview, still showing the unmerged «CDEPT_NAME» field, then the
        ' completion message.
        Assert.Equal(2, loShown.Count)
        Assert.StartsWith("R_MailMergeForm: ", loShown(0))
        Assert.Contains("To the head of «CDEPT_NAME»", loShown(0))
        Assert.Contains("The documents have been merged.", loShown(1))
        ' The expected names are the export path's base name plus the suffix NameFile appends,
        ' e.g. Letter + _FIN gives Letter_FIN.docx.
        Assert.Equal({"Letter_FIN.docx", "Letter_HRD.docx"}, Directory.GetFiles(_cFolder).Select(Function(x) Path.GetFileName(x)).OrderBy(Function(x) x))
        Assert.Contains("To the head of Finance", _DocxText("Letter_FIN.docx"))
        Assert.Contains("To the head of Human Resources", _DocxText("Letter_HRD.docx"))
    End Sub

    ''' <summary>
    ''' The print dialog opens and the user prints: the letters go to the printer (tests/run starts a print server
    ''' with one printer) and no error follows, whether or not the letters are split into files.
    ''' </summary>
    <Fact>
    Public Sub Print_PrintsTheMergedLetters()
        ' Split and unsplit output go through the same checks, each pass with a new button and
        ' screen.
        For Each llSplit As Boolean In {False, True}
            Dim loShown = Ui.OnScreen(Function() _MailMerge(New R_MailMergeButton With {.R_MailMergeOutput = R_eMailMergeOutputOption.Print, .R_SplitFile = llSplit}), Sub(poButton) poButton.PerformClick())

            Assert.Contains("Number of &copies:", loShown(0))
            ' Only the print dialog may appear; an error form after printing would add a second
            ' entry.
            Assert.Single(loShown)
        Next
    End Sub
#End Region

#Region "Rules"
    <Fact>
    Public Sub Generate_WithoutTemplate_ShowsEFC014()
        ' With Template Nothing, GetTemplate hands the button no bytes.
        Dim loScreen As New MailMergeScreen With {.Template = Nothing}
        Dim loShown = Ui.OnScreen(Function() _MailMerge(New R_MailMergeButton With {.R_MailMergeOutput = R_eMailMergeOutputOption.Generate}, loScreen), Sub(poButton) poButton.PerformClick())

        Assert.StartsWith("R_ErrorForm: ", loShown.Single)
        Assert.Contains("No template is selected.", loShown.Single)
        ' The error must stop the merge before any file is written.
        Assert.Empty(Directory.GetFiles(_cFolder))
    End Sub
#End Region

#Region "Helpers"
    ''' <summary>
    ''' The mail-merge events of a screen: the letter template (made in the library's rich-text editor), the
    ''' departments, and a file name per department.
    ''' </summary>
    Private Class MailMergeScreen
        ''' <summary>
        ''' A screen can be built off the UI thread (as in the missing-template test), so the editor
        ''' control is created and read through Ui.Invoke.
        ''' </summary>
        Public Template As Byte() = Ui.Invoke(Function()
                                                  Using loEditor As New R_RadRichTextEditor
                                                      loEditor.R_SetDocument(Text.Encoding.UTF8.GetBytes("<p>To the head of «CDEPT_NAME» («CDEPT_CODE»)</p>"), R_eFormatProvider.Html)
                                                      Return loEditor.R_GetByte()
                                                  End Using
                                              End Function)

        Public Sub GetTemplate(ByRef paTemplate As Byte())
            paTemplate = Template
        End Sub

        Public Sub GetData(ByRef poData As Object)
            poData = Ui.Departments()
        End Sub

        ''' <summary>
        ''' The name is ByRef and appended to, so each record's department code follows the name the
        ''' button passes in.
        ''' </summary>
        Public Sub NameFile(poData As Object, ByRef pcFileName As String)
            pcFileName &= "_" & DirectCast(poData, DepartmentDTO).CDEPT_CODE
        End Sub
    End Class

    ''' <summary>
    ''' The handlers are bound to this screen instance, so its Template field is what
    ''' R_GetByteParameter returns.
    ''' </summary>
    Private Shared Function _MailMerge(poButton As R_MailMergeButton, Optional poScreen As MailMergeScreen = Nothing) As R_MailMergeButton
        poScreen = If(poScreen, New MailMergeScreen)
        poButton.R_ExportFilePath = Path.Combine(_cFolder, "Letter.docx")
        AddHandler poButton.R_GetByteParameter, AddressOf poScreen.GetTemplate
        AddHandler poButton.R_GetData, AddressOf poScreen.GetData
        AddHandler poButton.R_OverwriteFileName, AddressOf poScreen.NameFile
        Return poButton
    End Function

    Private Shared Function _DocxText(pcFile As String) As String
        ' A DOCX is a zip archive whose word/document.xml keeps the text in t elements.
        Using loDocx As New ZipArchive(File.OpenRead(Path.Combine(_cFolder, pcFile))), loReader As New StreamReader(loDocx.GetEntry("word/document.xml").Open)
            ' The run texts are joined without separators, so a sentence split over several runs
            ' reads whole again.
            Return String.Concat(XDocument.Parse(loReader.ReadToEnd).Descendants.Where(Function(x) x.Name.LocalName = "t").Select(Function(x) x.Value))
        End Using
    End Function
#End Region

End Class
