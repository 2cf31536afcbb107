''' <summary>
''' One e-form waiting for its PDF (a row of RSP_BP_GET_EFORM_STORAGE_LIST), and the file made for it.
''' </summary>
Public Class EngineParameterDTO

    Public Property CPROPERTY_ID As String

    Public Property CREFERENCE_NO As String

    Public Property CTRANSACTION_CODE As String

    Public Property CUSER_ID As String

    Public Property CLANG_ID As String

    Public Property CCOMPANY_ID As String

    Public Property CFILE_NAME As String

    Public Property CFILE_EXT As String

    Public Property OFILE As Byte()

End Class
