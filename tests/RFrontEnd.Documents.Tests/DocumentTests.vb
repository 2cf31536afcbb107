Imports System.IO
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports R_FrontEnd
Imports Xunit

''' <summary>
''' R_Pdf.R_EncryptPdf, and R_XpertDoc.R_GenerateDocument with the document program.
''' </summary>
Public Class DocumentTests

    ''' <summary>
    ''' Folder the test binaries run from; the merge tests pass it as the working folder and expect
    ''' Letter.txt to be found there.
    ''' </summary>
    Private Shared ReadOnly _cFolder As String = AppDomain.CurrentDomain.BaseDirectory

    <Fact>
    Public Sub EncryptPdf_OpensOnlyWithThePassword()
        Dim lcSource As String = Path.Combine(Ui.TemporaryPath, "Plain.pdf")
        Dim lcTarget As String = Path.Combine(Ui.TemporaryPath, "Locked.pdf")
        ' FileMode.Create fails when the folder is missing, and CreateDirectory does nothing when
        ' it already exists.
        Directory.CreateDirectory(Ui.TemporaryPath)
        Using loStream As New FileStream(lcSource, FileMode.Create)
            Dim loDocument As New Document
            ' GetInstance ties the writer to both the document and the stream, so Open, Add and
            ' Close write a one-page PDF that is complete before R_EncryptPdf reads it.
            PdfWriter.GetInstance(loDocument, loStream)
            loDocument.Open()
            loDocument.Add(New Paragraph("Payslip"))
            loDocument.Close()
        End Using

        R_Pdf.R_EncryptPdf(lcSource, lcTarget, "s3cret")

        ' No password and a wrong one must both be refused with BadPasswordException.
        Assert.Throws(Of BadPasswordException)(Function() New PdfReader(lcTarget))
        Assert.Throws(Of BadPasswordException)(Function() New PdfReader(lcTarget, Text.Encoding.ASCII.GetBytes("guess")))
        Dim loReader As New PdfReader(lcTarget, Text.Encoding.ASCII.GetBytes("s3cret"))
        Assert.True(loReader.IsEncrypted)
        ' With the right password, page 1's content stream still holds the paragraph as the
        ' literal (Payslip), so the text survived encryption.
        Assert.Contains("(Payslip)", Text.Encoding.ASCII.GetString(loReader.GetPageContent(1)))
    End Sub

    <Fact>
    Public Sub GenerateDocument_MergesTheTableIntoTheTemplate()
        Dim lcResult As String = Path.Combine(Ui.TemporaryPath, "Letters.txt")
        ' Deleting first means a result left by an earlier run cannot make the assertions pass.
        File.Delete(lcResult)

        R_XpertDoc.R_GenerateDocument(_cFolder, Path.Combine(_cFolder, "Letter.txt"), _Table(), "merge", lcResult)

        ' Blank lines are dropped before comparing, leaving one merged line per table row in row
        ' order, FIN then HRD.
        Assert.Equal({"To the head of Finance (FIN)", "To the head of Human Resources (HRD)"}, File.ReadAllLines(lcResult).Where(Function(x) x <> ""))
        Assert.False(File.Exists(Path.ChangeExtension(lcResult, ".xml")))
    End Sub

    <Fact>
    Public Sub GenerateDocument_MissingTemplateThrowsTheProgramsError()
        Dim lcResult As String = Path.Combine(Ui.TemporaryPath, "NoLetters.txt")

        ' ThrowsAny accepts any exception type, so the message is what gets checked.
        Dim loEx = Assert.ThrowsAny(Of Exception)(Sub() R_XpertDoc.R_GenerateDocument(_cFolder, Path.Combine(_cFolder, "NoSuchLetter.txt"), _Table(), "merge", lcResult))

        Assert.StartsWith("Error: ", loEx.Message)
        Assert.Contains("NoSuchLetter.txt", loEx.Message)
        ' No result file may be written when the template is missing.
        Assert.False(File.Exists(lcResult))
    End Sub

    ''' <summary>
    ''' Column names must match the template's merge fields; the two rows come from Ui.Departments.
    ''' </summary>
    Private Shared Function _Table() As DataTable
        Dim loTable As New DataTable
        loTable.Columns.Add("CDEPT_CODE", GetType(String))
        loTable.Columns.Add("CDEPT_NAME", GetType(String))
        For Each loDepartment As DepartmentDTO In Ui.Departments()
            loTable.Rows.Add(loDepartment.CDEPT_CODE, loDepartment.CDEPT_NAME)
        Next
        Return loTable
    End Function

End Class
