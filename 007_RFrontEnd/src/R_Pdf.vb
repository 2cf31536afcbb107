' Writes a password-protected copy of a PDF file. The source is opened read-only with shared
' reading, and the target is created or overwritten with exclusive access.
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.IO

Public Class R_Pdf

    Public Shared Sub R_EncryptPdf(ByVal pcSourceFile As String,
                                  ByVal pcTargetFile As String,
                                  ByVal pcPassword As String)

        Using lsSourceStream As New FileStream(pcSourceFile, FileMode.Open, FileAccess.Read, FileShare.Read),
               lsTargetStream As New FileStream(pcTargetFile, FileMode.Create, FileAccess.Write, FileShare.None)

            Dim lsReader As New iTextSharp.text.pdf.PdfReader(lsSourceStream)
            ' The same password serves as both user and owner password. True selects strong
            ' 128-bit encryption, and printing is the only permission granted.
            PdfEncryptor.Encrypt(lsReader, lsTargetStream, True, pcPassword, pcPassword, PdfWriter.ALLOW_PRINTING)

        End Using

    End Sub

End Class
