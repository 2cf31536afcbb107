' Holds a company ID and a program ID as form parameters.
Imports Telerik.WinControls.UI
Imports R_Common
Imports R_Deployment

Public Class R_MailMergeFormPar
    Public Property CCOMPANY_ID As String
    Public Property CPROGRAM_ID As String

End Class
