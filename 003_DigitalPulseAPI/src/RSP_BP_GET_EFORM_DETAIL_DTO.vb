' Holds one flat record of an e-form transaction's detail. It covers the property and transaction
' keys, reference, tenant and contact, statuses, work schedule, vendor, the approval and
' acknowledgement trail, work-item lines, audit fields and building, floor and unit location. The
' class has only auto-implemented properties and no behaviour of its own.
Imports R_Common
Imports R_Storage

Public Class RSP_BP_GET_EFORM_DETAIL_DTO

    ''' <summary>
    ''' CPROPERTY_ID, CTRANSACTION_CODE and CREFERENCE_NO have the same names and types as the key
    ''' fields of UpdateReadTransactionPar.
    ''' </summary>
    Public Property CPROPERTY_ID As String
    Public Property CTRANSACTION_CODE As String
    ''' <summary>
    ''' Reference and schedule dates and times are Strings, not Date, so their format is whatever
    ''' the producer writes and nothing here parses them.
    ''' </summary>
    Public Property CREFERENCE_DATE As String
    Public Property CREFERENCE_NO As String
    Public Property CTENANT_ID As String
    Public Property CPIC_NAME As String
    Public Property CPHONE_NO As String
    Public Property CTRANSACTION_STATUS As String
    ''' <summary>
    ''' Each status code is paired with a _DESC field that holds its display text.
    ''' </summary>
    Public Property CTRANSACTION_STATUS_DESC As String
    Public Property CWORKING_STATUS As String
    Public Property CWORKING_STATUS_DESC As String
    Public Property CTERMCONDITION As String
    Public Property CWORK_SCH_DATE_FROM As String
    Public Property CWORK_SCH_DATE_TO As String
    Public Property CWORK_SCH_TIME_FROM As String
    Public Property CWORK_SCH_TIME_TO As String
    Public Property CVENDOR_NAME As String
    Public Property CVENDOR_PIC As String
    Public Property CVENDOR_PHONE_NO As String
    Public Property CSUBMITED_COMP_NAME As String
    Public Property CSUBMITTED_NAME As String
    Public Property CSUBMITTED_DATE As String
    Public Property CAPPROVED_BY_NAME As String
    Public Property CAPPROVED_BY_DATE As String
    Public Property CENGINEERING_NAME As String
    Public Property CENGINEER_APPR_DATE As String
    Public Property CACKNOWLEDGED_BY_NAME As String
    Public Property CACKNOWLEDGED_BY_GM_NAME As String
    Public Property CACKNOWLEDGED_BY_GM_DATE As String
    Public Property CTENANT_NAME As String
    Public Property CTENANT_APPR_DATE As String
    Public Property COVT_FOR As String
    Public Property COVT_ZONE As String
    Public Property COVT_DESC As String
    ''' <summary>
    ''' ISEQ_NO and IQTY are Integer?, so a record may have no sequence number or quantity; check
    ''' HasValue before using them.
    ''' </summary>
    Public Property ISEQ_NO As Integer?
    Public Property CWORK_ITEM_LIST As String
    Public Property IQTY As Integer?
    Public Property CDESCRIPTION As String
    Public Property CUSER_APPR_NOTES As String
    Public Property CWORKING_STATUS_DETAIL As String
    Public Property CCREATE_BY As String
    ''' <summary>
    ''' DCREATE_DATE and DUPDATE_DATE are non-nullable Date, so an unset value reads as
    ''' Date.MinValue, not Nothing.
    ''' </summary>
    Public Property DCREATE_DATE As Date
    Public Property CUPDATE_BY As String
    Public Property DUPDATE_DATE As Date
    Public Property CBUILDING_ID As String
    Public Property CBUILDING_NAME As String
    Public Property CFLOOR_ID As String
    Public Property CFLOOR_NAME As String
    Public Property CUNIT_ID As String
    Public Property CUNIT_TYPE As String
    Public Property CUNIT_TYPE_NAME As String
    Public Property CAGGREEMENT_NO As String
    Public Property CSTRATA_STATUS As String
    Public Property CLEASE_STATUS As String
    Public Property CSTORAGE_ID As String
End Class
