''' <summary>
''' Carries a flat set of string values for a report and has no logic of its own. Each property is a
''' read-write auto-property that stays Nothing until a caller sets it. Nothing here checks, trims
''' or formats the values.
''' </summary>
Public Class ReportParameterDTO

    Public Property P_COMPANYNAME As String

    Public Property H_eFitOutWorkingPermit As String

    Public Property H_eReferenceNo As String

    ''' <summary>
    ''' This is a string, not a Date, so the caller must format the date before assigning it. The
    ''' same holds for the other date and time fields below.
    ''' </summary>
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

    Public Property H_eFitOutGoodsPermit As String

    Public Property H_OvertimeRequest As String

    Public Property H_OvertimeRequestDate As String

    Public Property H_Zone As String

    Public Property H_Please As String

    Public Property H_OvertimePeriod As String
End Class
