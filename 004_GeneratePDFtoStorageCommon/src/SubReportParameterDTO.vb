''' <summary>
''' Holds only auto-implemented properties with no logic or validation, so every String member reads
''' as Nothing and every DateTime member reads as DateTime.MinValue until a caller assigns it.
''' </summary>
Public Class SubReportParameterDTO
    ''' <summary>
    ''' P_COMPANYNAME, H_eCompanyName and PmCOMPANY are three independent properties; setting one
    ''' leaves the others unchanged.
    ''' </summary>
    Public Property P_COMPANYNAME As String
    Public Property H_eFitOutWorkingPermit As String
    Public Property H_eReferenceNo As String
    Public Property H_eReferenceDate As String
    Public Property H_eTenant As String
    Public Property H_ePICName As String
    Public Property H_UNIT As String
    Public Property H_ePhoneNo As String
    Public Property H_eTermandCondition As String
    Public Property H_WORKINGSCHEDULEDATE As String
    Public Property H_WORKINGSCHEDULETIME As String
    Public Property H_TO As String
    Public Property H_eVendorName As String
    Public Property H_eVendorPIC As String
    Public Property H_eVendorPhoneNo As String
    Public Property H_eSubmittedBy As String
    Public Property H_eCompanyName As String
    Public Property H_eSubmittedName As String
    Public Property H_eSubmittedDate As String
    Public Property H_eApprovedBy As String
    Public Property H_eFitOutName As String
    Public Property H_eDate As String
    Public Property H_eEngineeringName As String
    Public Property H_eAcknowledgedBy As String
    Public Property H_eSecurityName As String
    Public Property H_eGMOfficeName As String
    Public Property H_OvertimeRequest As String
    Public Property H_OvertimeRequestDate As String
    Public Property H_Zone As String
    Public Property H_Please As String
    Public Property H_OvertimePeriod As String
    Public Property H_NO As String
    Public Property H_WORKINGLIST As String
    Public Property H_ITEMLIST As String
    Public Property H_QTY As String
    Public Property H_DESC As String
    Public Property H_DESCRIPTION As String
    Public Property H_NAME As String
    Public Property H_POSITION As String
    Public Property H_ASSIGNMENTDATE As String

#Region "Parameter"
    Public Property PmCOMPANY As String
    Public Property PmPRINTEDBY As String
    Public Property PmREPORTNAME As String
    Public Property PmPROGRAMID As String
    ''' <summary>
    ''' DateTime is a value type and cannot be Nothing, so an unset value reads as DateTime.MinValue
    ''' rather than empty. Nothing in the class ties it to the String PmDATEPARAM, so each must be
    ''' assigned separately.
    ''' </summary>
    Public Property PmCURRENTDATE As DateTime
    Public Property PmDATEPARAM As String
    Public Property PmLOGO As String
    ''' <summary>
    ''' Like PmCURRENTDATE, this has no link to its String counterpart PmTIMEPARAM, and it reads as
    ''' DateTime.MinValue when never set.
    ''' </summary>
    Public Property PmCURRENTTIME As DateTime
    Public Property PmTIMEPARAM As String
#End Region

End Class
