Imports System.ServiceModel

''' <summary>
''' Sign-in under the account policy (service Helper/R_SecurityPolicyService.svc). Passwords travel
''' as R_Utility.HashPassword hashes, except in Svc_R_LoginValidation.
''' </summary>
<ServiceContract()>
Public Interface IR_SecurityPolicyService
    ''' <summary>The policy of the company with the user's sign-in state; Nothing when the company has no policy.</summary>
    <OperationContract(), FaultContract(GetType(R_ServiceExceptions))>
    Function Svc_R_GetSecurityPolicy(ByVal poParameter As R_SecurityPolicyDTO) As R_SecurityPolicyDTO

    <OperationContract(), FaultContract(GetType(R_ServiceExceptions))>
    Function Svc_R_GetSecurityPolicyParameter() As R_SecurityPolicyParameterDTO

    ''' <summary>True when the password is one of the user's last passwords that the policy keeps.</summary>
    <OperationContract(), FaultContract(GetType(R_ServiceExceptions))>
    Function Svc_R_CheckPasswordHistory(ByVal pcCompanyId As String, ByVal pcUserId As String, ByVal pcHashPassword As String, ByVal pcSecurityAndAccountPolicy As String) As Boolean

    ''' <summary>The server's date and time, yyyy-MM-dd HH:mm:ss.</summary>
    <OperationContract(), FaultContract(GetType(R_ServiceExceptions))>
    Function Svc_R_GetCurrentDate() As String

    <OperationContract(), FaultContract(GetType(R_ServiceExceptions))>
    Sub Svc_R_ResetAccountLockoutDuration(ByVal pcCompanyId As String, ByVal pcUserId As String, ByVal pcSecurityAndAccountPolicy As String)

    <OperationContract(), FaultContract(GetType(R_ServiceExceptions))>
    Sub Svc_R_ResetAccountLockoutThreshold(ByVal pcCompanyId As String, ByVal pcUserId As String, ByVal pcSecurityAndAccountPolicy As String)

    ''' <summary>Sets the new password; a non-empty pcHashCurrentPassword must be the current one.</summary>
    <OperationContract(), FaultContract(GetType(R_ServiceExceptions))>
    Sub Svc_R_UpdatePassword(ByVal poParameter As R_SecurityPolicyDTO, ByVal pcHashPassword As String, ByVal pcHashCurrentPassword As String)

    ''' <summary>True when the password is the user's and the account is not locked; a wrong one counts as a failed attempt.</summary>
    <OperationContract(), FaultContract(GetType(R_ServiceExceptions))>
    Function Svc_R_SecurityPolicyLogon(ByVal poParameter As R_SecurityPolicyDTO, ByVal pcHashPassword As String) As Boolean

    ''' <summary>As Svc_R_SecurityPolicyLogon with the plain password; a refused sign-in is a fault.</summary>
    <OperationContract(), FaultContract(GetType(R_ServiceExceptions))>
    Sub Svc_R_LoginValidation(ByVal poParam As R_SecurityPolicyParameterDTO, ByVal pcCompId As String, ByVal pcUserId As String, ByVal pcPassword As String)
End Interface
