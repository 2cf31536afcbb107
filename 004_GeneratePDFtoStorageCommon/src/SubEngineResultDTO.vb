''' <summary>
''' Holds one row of values as auto-properties. The two Integer fields default to zero, every String
''' field defaults to Nothing, and nothing validates them.
''' </summary>
Public Class SubEngineResultDTO

    Public Property CPROPERTY_ID As String

    Public Property CTRANSACTION_CODE As String

    ''' <summary>
    ''' This is a string, so its date format comes from whoever fills it.
    ''' </summary>
    Public Property CREFERENCE_DATE As String

    Public Property CREFERENCE_NO As String

    Public Property ISEQ_NO As Integer

    Public Property CWORK_ITEM_LIST As String

    Public Property IQTY As Integer

    Public Property CDESCRIPTION As String

    Public Property CWORKING_STATUS As String

    Public Property CWORKING_STATUS_NAME As String

    Public Property CDESCRIPTION_BY As String

    Public Property CAPPROVER_NAME As String


    Public Property CPOSITION_NAME As String

    Public Property CASSIGNMENT_DATE As String


End Class
