Imports System.Runtime.Serialization

''' <summary>
''' The sign-in settings of the installation: the security and account policy in force ("none"
''' for no policy) and whether the company is chosen on the login page.
''' </summary>
<DataContract()>
Public Class R_SecurityPolicyParameterDTO
    <DataMember()> Public Property cSecurityAndAccountPolicy As String
    <DataMember()> Public Property lChooseCompanyAtLoginPage As Boolean
End Class
