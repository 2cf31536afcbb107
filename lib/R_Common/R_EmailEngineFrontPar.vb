''' <summary>
''' An e-mail as the client composes it, with its attachments and embedded images as files;
''' R_EmailEngineClient.R_SaveEmail sends it.
''' </summary>
Public Class R_EmailEngineFrontPar
    Public Property COMPANY_ID As String
    Public Property USER_ID As String
    Public Property PROGRAM_ID As String
    Public Property CSMTP_TYPE_ID As String
    Public Property Message As New R_EmailEngineMessage
    Public Property Attachments As List(Of R_EmailEngineFrontFile)
    Public Property Embeddeds As List(Of R_EmailEngineFrontFile)
End Class
