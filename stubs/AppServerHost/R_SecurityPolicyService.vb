' Stand-in for the company's application server: Helper/R_SecurityPolicyService.svc, sign-in under the account
' policy of R_SECURITY_POLICY with the passwords of R_USER_LOGIN and their history in R_PASSWORD_HISTORY.
Imports System.Globalization
Imports R_Common

''' <summary>
''' Sign-in service. Password hashes are compared exactly (not by the column's collation). Under a
''' policy other than "none" a wrong password counts as a failed attempt, and the account locks once
''' the failed attempts reach the policy's threshold.
''' </summary>
Public Class R_SecurityPolicyService
    Implements IR_SecurityPolicyService

    Private Const C_NoPolicy As String = "none"
    Private Const C_DateFormat As String = "yyyy-MM-dd HH:mm:ss"
    Private Const C_UserWhere As String = " WHERE CCOMPANY_ID = @p0 AND CUSER_ID = @p1"

#Region "Policy"
    Public Function Svc_R_GetSecurityPolicyParameter() As R_SecurityPolicyParameterDTO Implements IR_SecurityPolicyService.Svc_R_GetSecurityPolicyParameter
        Dim loTable As DataTable = R_Query("SELECT CSECURITY_AND_ACCOUNT_POLICY, LCHOOSE_COMPANY_AT_LOGIN_PAGE FROM R_SECURITY_POLICY_PARAMETER")
        If loTable.Rows.Count = 0 Then
            Return New R_SecurityPolicyParameterDTO With {.cSecurityAndAccountPolicy = C_NoPolicy}
        End If
        Return New R_SecurityPolicyParameterDTO With {.cSecurityAndAccountPolicy = CStr(loTable.Rows(0)(0)), .lChooseCompanyAtLoginPage = CBool(loTable.Rows(0)(1))}
    End Function

    ''' <summary>The company's policy (each column into the property of its name) and the user's sign-in state.</summary>
    Public Function Svc_R_GetSecurityPolicy(ByVal poParameter As R_SecurityPolicyDTO) As R_SecurityPolicyDTO Implements IR_SecurityPolicyService.Svc_R_GetSecurityPolicy
        Dim loPolicy As DataRow = _GetPolicy(poParameter.CCOMPANY_ID)
        Dim loUser As DataRow = _GetUser(poParameter.CCOMPANY_ID, poParameter.CUSER_ID)
        Dim loResult As R_SecurityPolicyDTO

        If loPolicy Is Nothing Then
            Return Nothing
        End If
        loResult = New R_SecurityPolicyDTO With {.CCOMPANY_ID = poParameter.CCOMPANY_ID, .CUSER_ID = poParameter.CUSER_ID,
                                                 .cSecurityAndAccountPolicy = poParameter.cSecurityAndAccountPolicy,
                                                 .lChooseCompanyAtLoginPage = poParameter.lChooseCompanyAtLoginPage,
                                                 .cCurrentDate = Svc_R_GetCurrentDate()}
        For Each loColumn As DataColumn In loPolicy.Table.Columns
            If loColumn.ColumnName <> "CCOMPANY_ID" Then
                GetType(R_SecurityPolicyDTO).GetProperty(loColumn.ColumnName).SetValue(loResult, loPolicy(loColumn))
            End If
        Next
        If loUser IsNot Nothing Then
            loResult.nFailedAttempt = CInt(loUser("NFAILED_ATTEMPT"))
            loResult.cFailedAttemptDate = _DateText(loUser("DFAILED_ATTEMPT_DATE"))
            loResult.cAccountLockoutDate = _DateText(loUser("DACCOUNT_LOCKOUT_DATE"))
            loResult.cLastUpdatePassword = If(IsDBNull(loUser("CLAST_UPDATE_PASSWORD")), Nothing, CStr(loUser("CLAST_UPDATE_PASSWORD")))
            loResult.cNextUpdatePassword = If(IsDBNull(loUser("CNEXT_UPDATE_PASSWORD")), Nothing, CStr(loUser("CNEXT_UPDATE_PASSWORD")))
        End If
        Return loResult
    End Function

    Public Function Svc_R_GetCurrentDate() As String Implements IR_SecurityPolicyService.Svc_R_GetCurrentDate
        Return Date.Now.ToString(C_DateFormat, CultureInfo.InvariantCulture)
    End Function
#End Region

#Region "Sign-in"
    Public Function Svc_R_SecurityPolicyLogon(ByVal poParameter As R_SecurityPolicyDTO, ByVal pcHashPassword As String) As Boolean Implements IR_SecurityPolicyService.Svc_R_SecurityPolicyLogon
        Return _Logon(poParameter.CCOMPANY_ID, poParameter.CUSER_ID, poParameter.cSecurityAndAccountPolicy, pcHashPassword)
    End Function

    Public Sub Svc_R_LoginValidation(ByVal poParam As R_SecurityPolicyParameterDTO, ByVal pcCompId As String, ByVal pcUserId As String, ByVal pcPassword As String) Implements IR_SecurityPolicyService.Svc_R_LoginValidation
        Dim loEx As New R_Exception

        If Not _Logon(pcCompId, pcUserId, poParam.cSecurityAndAccountPolicy, R_Utility.HashPassword(pcPassword, pcUserId)) Then
            loEx.Add("LOGIN", "The user id or password is not valid, or the account is locked.")
        End If
        loEx.ThrowExceptionIfErrors()
    End Sub

    ''' <summary>
    ''' True for the user's password on an account that is not locked; clears the failed attempts then.
    ''' A wrong password under a policy counts a failed attempt and may lock the account.
    ''' </summary>
    Private Function _Logon(ByVal pcCompanyId As String, ByVal pcUserId As String, ByVal pcPolicy As String, ByVal pcHashPassword As String) As Boolean
        Dim loUser As DataRow = _GetUser(pcCompanyId, pcUserId)
        Dim loPolicy As DataRow = If(String.Equals(pcPolicy, C_NoPolicy, StringComparison.OrdinalIgnoreCase), Nothing, _GetPolicy(pcCompanyId))
        Dim llThreshold As Boolean = loPolicy IsNot Nothing AndAlso CBool(loPolicy("LACCOUNT_LOCKOUT_THRESHOLD"))
        Dim liThreshold As Integer = If(loPolicy Is Nothing, 0, CInt(loPolicy("IACCOUNT_LOCKOUT_THRESHOLD")))

        If loUser Is Nothing OrElse (llThreshold AndAlso CInt(loUser("NFAILED_ATTEMPT")) >= liThreshold) Then
            Return False
        End If
        If String.Equals(CStr(loUser("CPASSWORD")), pcHashPassword, StringComparison.Ordinal) Then
            R_Execute("UPDATE R_USER_LOGIN SET NFAILED_ATTEMPT = 0, DFAILED_ATTEMPT_DATE = NULL, DACCOUNT_LOCKOUT_DATE = NULL" & C_UserWhere, pcCompanyId, pcUserId)
            Return True
        End If
        If loPolicy IsNot Nothing Then
            R_Execute("UPDATE R_USER_LOGIN SET NFAILED_ATTEMPT = NFAILED_ATTEMPT + 1, DFAILED_ATTEMPT_DATE = GETDATE()," &
                      " DACCOUNT_LOCKOUT_DATE = CASE WHEN @p2 = 1 AND NFAILED_ATTEMPT + 1 >= @p3 THEN GETDATE() ELSE DACCOUNT_LOCKOUT_DATE END" & C_UserWhere,
                      pcCompanyId, pcUserId, llThreshold, liThreshold)
        End If
        Return False
    End Function

    Public Sub Svc_R_ResetAccountLockoutThreshold(ByVal pcCompanyId As String, ByVal pcUserId As String, ByVal pcSecurityAndAccountPolicy As String) Implements IR_SecurityPolicyService.Svc_R_ResetAccountLockoutThreshold
        R_Execute("UPDATE R_USER_LOGIN SET NFAILED_ATTEMPT = 0, DFAILED_ATTEMPT_DATE = NULL" & C_UserWhere, pcCompanyId, pcUserId)
    End Sub

    Public Sub Svc_R_ResetAccountLockoutDuration(ByVal pcCompanyId As String, ByVal pcUserId As String, ByVal pcSecurityAndAccountPolicy As String) Implements IR_SecurityPolicyService.Svc_R_ResetAccountLockoutDuration
        R_Execute("UPDATE R_USER_LOGIN SET NFAILED_ATTEMPT = 0, DACCOUNT_LOCKOUT_DATE = NULL" & C_UserWhere, pcCompanyId, pcUserId)
    End Sub
#End Region

#Region "Password"
    ''' <summary>True when the hash is among the last IENFORCE_PASSWORD_HISTORY passwords of the user, under a policy that enforces it.</summary>
    Public Function Svc_R_CheckPasswordHistory(ByVal pcCompanyId As String, ByVal pcUserId As String, ByVal pcHashPassword As String, ByVal pcSecurityAndAccountPolicy As String) As Boolean Implements IR_SecurityPolicyService.Svc_R_CheckPasswordHistory
        Dim loPolicy As DataRow = _GetPolicy(pcCompanyId)

        If String.Equals(pcSecurityAndAccountPolicy, C_NoPolicy, StringComparison.OrdinalIgnoreCase) OrElse loPolicy Is Nothing OrElse Not CBool(loPolicy("LENFORCE_PASSWORD_HISTORY")) Then
            Return False
        End If
        Return R_Query("SELECT CPASSWORD FROM R_PASSWORD_HISTORY" & C_UserWhere & " ORDER BY DCREATE_DATE DESC", pcCompanyId, pcUserId).Rows.Cast(Of DataRow)().
            Take(CInt(loPolicy("IENFORCE_PASSWORD_HISTORY"))).Any(Function(x) String.Equals(CStr(x(0)), pcHashPassword, StringComparison.Ordinal))
    End Function

    ''' <summary>Sets the password (checking a given current one), its last update date and its history row.</summary>
    Public Sub Svc_R_UpdatePassword(ByVal poParameter As R_SecurityPolicyDTO, ByVal pcHashPassword As String, ByVal pcHashCurrentPassword As String) Implements IR_SecurityPolicyService.Svc_R_UpdatePassword
        Dim loEx As New R_Exception
        Dim loUser As DataRow = _GetUser(poParameter.CCOMPANY_ID, poParameter.CUSER_ID)

        If loUser Is Nothing Then
            loEx.Add("LOGIN", "The user " & poParameter.CUSER_ID & " has no sign-in to company " & poParameter.CCOMPANY_ID & ".")
        ElseIf Not String.IsNullOrEmpty(pcHashCurrentPassword) AndAlso Not String.Equals(CStr(loUser("CPASSWORD")), pcHashCurrentPassword, StringComparison.Ordinal) Then
            loEx.Add("PASSWORD", "The current password is not valid.")
        Else
            R_Execute("UPDATE R_USER_LOGIN SET CPASSWORD = @p2, CLAST_UPDATE_PASSWORD = @p3, CNEXT_UPDATE_PASSWORD = NULL" & C_UserWhere,
                      poParameter.CCOMPANY_ID, poParameter.CUSER_ID, pcHashPassword, Date.Today.ToString("yyyyMMdd", CultureInfo.InvariantCulture))
            R_Execute("INSERT INTO R_PASSWORD_HISTORY (CCOMPANY_ID, CUSER_ID, CPASSWORD, DCREATE_DATE) VALUES (@p0, @p1, @p2, GETDATE())",
                      poParameter.CCOMPANY_ID, poParameter.CUSER_ID, pcHashPassword)
        End If
        loEx.ThrowExceptionIfErrors()
    End Sub
#End Region

#Region "Rows"
    Private Shared Function _GetPolicy(ByVal pcCompanyId As String) As DataRow
        Return R_Query("SELECT * FROM R_SECURITY_POLICY WHERE CCOMPANY_ID = @p0", pcCompanyId).Rows.Cast(Of DataRow)().FirstOrDefault()
    End Function

    Private Shared Function _GetUser(ByVal pcCompanyId As String, ByVal pcUserId As String) As DataRow
        Return R_Query("SELECT * FROM R_USER_LOGIN" & C_UserWhere, pcCompanyId, pcUserId).Rows.Cast(Of DataRow)().FirstOrDefault()
    End Function

    Private Shared Function _DateText(ByVal poValue As Object) As String
        Return If(IsDBNull(poValue), Nothing, CDate(poValue).ToString(C_DateFormat, CultureInfo.InvariantCulture))
    End Function
#End Region

End Class
