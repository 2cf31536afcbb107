Imports System.Runtime.Serialization

''' <summary>
''' The account policy of a company together with one user's sign-in state. Dates are text:
''' cCurrentDate, cFailedAttemptDate and cAccountLockoutDate as yyyy-MM-dd HH:mm:ss,
''' cLastUpdatePassword and cNextUpdatePassword as yyyyMMdd. Each L* flag switches a rule on, its
''' I* value is the rule's number (attempts, minutes, characters, days or passwords).
''' </summary>
<DataContract()>
Public Class R_SecurityPolicyDTO
    <DataMember()> Public Property CCOMPANY_ID As String
    <DataMember()> Public Property CUSER_ID As String
    <DataMember()> Public Property cSecurityAndAccountPolicy As String
    <DataMember()> Public Property lChooseCompanyAtLoginPage As Boolean
    <DataMember()> Public Property cCurrentDate As String
    <DataMember()> Public Property nFailedAttempt As Integer
    <DataMember()> Public Property cFailedAttemptDate As String
    <DataMember()> Public Property cAccountLockoutDate As String
    <DataMember()> Public Property cLastUpdatePassword As String
    <DataMember()> Public Property cNextUpdatePassword As String

    <DataMember()> Public Property LACCOUNT_LOCKOUT_THRESHOLD As Boolean
    <DataMember()> Public Property IACCOUNT_LOCKOUT_THRESHOLD As Integer
    <DataMember()> Public Property LRESET_ACCOUNT_LOCKOUT_THRESHOLD As Boolean
    <DataMember()> Public Property IRESET_ACCOUNT_LOCKOUT_THRESHOLD As Integer
    <DataMember()> Public Property LACCOUNT_LOCKOUT_DURATION As Boolean
    <DataMember()> Public Property IACCOUNT_LOCKOUT_DURATION As Integer
    <DataMember()> Public Property LMINIMUM_PASSWORD_LENGTH As Boolean
    <DataMember()> Public Property IMINIMUM_PASSWORD_LENGTH As Integer
    <DataMember()> Public Property LMINIMUM_PASSWORD_AGE As Boolean
    <DataMember()> Public Property IMINIMUM_PASSWORD_AGE As Integer
    <DataMember()> Public Property LENFORCE_PASSWORD_HISTORY As Boolean
    <DataMember()> Public Property IENFORCE_PASSWORD_HISTORY As Integer
    <DataMember()> Public Property LCOMPLEXITY As Boolean
    <DataMember()> Public Property LINCLUDE_LETTER As Boolean
    <DataMember()> Public Property LINCLUDE_UPPERCASE As Boolean
    <DataMember()> Public Property LINCLUDE_LOWERCASE As Boolean
    <DataMember()> Public Property LINCLUDE_NUMBER As Boolean
    <DataMember()> Public Property LINCLUDE_SPECIAL_CHARACTER As Boolean
    <DataMember()> Public Property LCANNOT_CONTAIN_USER_ID As Boolean
End Class
