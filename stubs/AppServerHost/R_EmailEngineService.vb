' Stand-in for the company's mail server: Helper/R_EmailEngineService.svc. It composes the mail from the uploaded
' files and, instead of sending it, writes it as <id>.eml to the folder Outbox under the host's folder.
Imports System.IO
Imports System.Net.Mail
Imports R_Common

''' <summary>
''' Takes the chunks of the mail's files, then composes the mail (attachments, and embedded images as
''' inline parts whose content id is their FileId, for the cid: links of the HTML body) and writes it
''' to the outbox.
''' </summary>
Public Class R_EmailEngineService
    Implements IR_EmailEngineService

    Public Sub Svc_R_EmailEngineLoadData(ByVal poData As R_EmailEngineDataPar) Implements IR_EmailEngineService.Svc_R_EmailEngineLoadData
        R_SaveChunk(poData.Key.COMPANY_ID, poData.Key.USER_ID, poData.Key.KEY_GUID, poData.SEQ_NO, poData.DATA)
    End Sub

    ''' <summary>Writes the mail to Outbox\&lt;id&gt;.eml and returns its id.</summary>
    Public Function Svc_R_EmailEngineProcessData(ByVal poData As R_EmailEngineCommandPar) As String Implements IR_EmailEngineService.Svc_R_EmailEngineProcessData
        Dim lcId As String = Guid.NewGuid().ToString("N")
        Dim lcOutbox As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Outbox")
        Dim lcPickup As String = Path.Combine(lcOutbox, lcId)

        Using loMail As New MailMessage()
            With poData.Message
                loMail.From = New MailAddress(.EMAIL_FROM)
                _AddAddresses(loMail.To, .EMAIL_TO)
                _AddAddresses(loMail.CC, .EMAIL_CC)
                _AddAddresses(loMail.Bcc, .EMAIL_BCC)
                loMail.Subject = .EMAIL_SUBJECT
                loMail.Body = .EMAIL_BODY
                loMail.IsBodyHtml = .FLAG_HTML
            End With
            For Each loFile As R_EmailEngineBackFile In poData.Attachments
                loMail.Attachments.Add(_Attachment(loFile))
            Next
            For Each loFile As R_EmailEngineBackFile In poData.Embeddeds
                Dim loInline As Attachment = _Attachment(loFile)
                loInline.ContentId = loFile.FileId
                loInline.ContentDisposition.Inline = True
                loMail.Attachments.Add(loInline)
            Next
            ' The pickup directory gets the one mail; it is then moved to its id's name.
            Directory.CreateDirectory(lcPickup)
            Using loSmtp As New SmtpClient() With {.DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory, .PickupDirectoryLocation = lcPickup}
                loSmtp.Send(loMail)
            End Using
        End Using
        File.Move(Directory.GetFiles(lcPickup).Single(), Path.Combine(lcOutbox, lcId & ".eml"))
        Directory.Delete(lcPickup)
        Return lcId
    End Function

    ''' <summary>The file with its uploaded bytes, named FileName + FileExtension.</summary>
    Private Shared Function _Attachment(ByVal poFile As R_EmailEngineBackFile) As Attachment
        Return New Attachment(New MemoryStream(R_TakeChunks(poFile.Key.COMPANY_ID, poFile.Key.USER_ID, poFile.Key.KEY_GUID)), poFile.FileName & poFile.FileExtension)
    End Function

    ''' <summary>Adds the addresses of a list separated by ";" or ",", if any.</summary>
    Private Shared Sub _AddAddresses(ByVal poAddresses As MailAddressCollection, ByVal pcList As String)
        If Not String.IsNullOrWhiteSpace(pcList) Then
            poAddresses.Add(pcList.Replace(";"c, ","c))
        End If
    End Sub

End Class
