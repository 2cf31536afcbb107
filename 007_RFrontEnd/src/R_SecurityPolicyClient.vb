Option Compare Text
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports R_Common

''' <summary>
''' Client-side entry points to the security policy web service. Each shared method gets a fresh
''' service client, calls one operation, collects any failure into an R_Exception and throws it only
''' after the call finishes.
''' </summary>
Public Class R_SecurityPolicyClient
	''' <summary>
	''' Relative service address passed to R_ServiceClientWrapper by every method below to pick the
	''' endpoint.
	''' </summary>
	Private Const C_ServiceName As String = "Helper/R_SecurityPolicyService.svc"

#Region "Proxy"
	''' <summary>
	''' Logs a user on under the security and account policy. It reads the user's policy state,
	''' handles account lockout, calls the logon operation with a hashed password and, after a
	''' successful logon, may force a password change. It returns True only when the logon succeeded
	''' and nothing was added to the error list.
	''' </summary>
	Public Shared Function R_SecurityPolicyLogin(poSecurityPolicyParameter As R_SecurityPolicyParameterDTO, pcCompanyId As String, pcUserId As String,
												 pcPassword As String) As Boolean
		Dim lcRtn As R_SecurityPolicyServiceClient
		' Every failure in the Try below ends up in this list; it is thrown only at the end, so
		' the method never returns with errors pending.
		Dim lcError As R_Exception = New R_Exception()

		lcRtn = R_ServiceClientWrapper.R_GetServiceClient(Of IR_SecurityPolicyService, R_SecurityPolicyServiceClient)(e_ServiceClientType.RegularService, C_ServiceName)

		Dim llRtn As Boolean = False
		Try
			Dim loSecurityPolicyDto As R_SecurityPolicyDTO = Nothing
			' Option Compare Text makes this comparison ignore case, so "NONE" or "None" also skip
			' all policy checks.
			If poSecurityPolicyParameter.cSecurityAndAccountPolicy <> "none" Then
				loSecurityPolicyDto = R_GetSecurityPolicy(New R_SecurityPolicyDTO With {.CCOMPANY_ID = pcCompanyId,
					.CUSER_ID = pcUserId,
					.lChooseCompanyAtLoginPage = poSecurityPolicyParameter.lChooseCompanyAtLoginPage,
					.cSecurityAndAccountPolicy = poSecurityPolicyParameter.cSecurityAndAccountPolicy})

				' A missing policy record stops the logon here; the exception is caught by the
				' generic handler below and becomes an EFC037 entry in lcError.
				If loSecurityPolicyDto Is Nothing Then
					Throw New Exception(R_ExternalException.R_GetClassError("EFC037", "", "", "").ErrDescp)

				End If

				' Caller values overwrite what the service returned, so the logon and the
				' change-password form work with the company, user and policy mode used for this
				' attempt.
				loSecurityPolicyDto.CCOMPANY_ID = pcCompanyId
				loSecurityPolicyDto.CUSER_ID = pcUserId
				loSecurityPolicyDto.lChooseCompanyAtLoginPage = poSecurityPolicyParameter.lChooseCompanyAtLoginPage
				loSecurityPolicyDto.cSecurityAndAccountPolicy = poSecurityPolicyParameter.cSecurityAndAccountPolicy

				' If the service supplies no current date, the local clock is used in the same
				' text format so the parsing below still succeeds.
				If loSecurityPolicyDto.cCurrentDate Is Nothing Then
					loSecurityPolicyDto.cCurrentDate = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
				End If

				' All stored dates must be in exactly this format; any other text throws a
				' FormatException, which is caught below and aborts the logon.
				Dim loCurrentDate = DateTime.ParseExact(loSecurityPolicyDto.cCurrentDate, "yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.CurrentCulture)
				With loSecurityPolicyDto
					Dim laPwdDate As DateTime, laLockoutExpiredDate As DateTime

					' Threshold block: it runs only when the failed count has reached the limit.
					' Example: limit 3, 3 failures, reset window 30, last failure 45 minutes
					' before the current date; 45 is at least 30, so the server-side failure
					' counter is reset.
					If .LACCOUNT_LOCKOUT_THRESHOLD Then
						If .nFailedAttempt >= .IACCOUNT_LOCKOUT_THRESHOLD Then
							If .LRESET_ACCOUNT_LOCKOUT_THRESHOLD Then
								'reset threshold
								If .cFailedAttemptDate IsNot Nothing Then
									laPwdDate = DateTime.ParseExact(.cFailedAttemptDate, "yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.CurrentCulture)
									If DateDiff(DateInterval.Minute, laPwdDate, loCurrentDate) >= .IRESET_ACCOUNT_LOCKOUT_THRESHOLD Then
										R_ResetAccountLockoutThreshold(.CCOMPANY_ID, .CUSER_ID, .cSecurityAndAccountPolicy)
									End If
								End If
							End If

							' Example: duration 15, locked 10 minutes ago; 10 is less than 15, so
							' an EFC038 message carrying the 15 is added and Exit Try skips the
							' logon call, leaving the result False. After 20 minutes the lockout
							' is reset instead.
							If .LACCOUNT_LOCKOUT_DURATION Then
								If Not String.IsNullOrWhiteSpace(.cAccountLockoutDate) Then
									laPwdDate = DateTime.ParseExact(.cAccountLockoutDate, "yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.CurrentCulture)

									If DateDiff(DateInterval.Minute, laPwdDate, loCurrentDate) < .IACCOUNT_LOCKOUT_DURATION Then
										lcError.Add("EFC038", String.Format(R_ExternalException.R_GetClassError("EFC038", "", "", "").ErrDescp, .IACCOUNT_LOCKOUT_DURATION.ToString()))
										Exit Try
									Else
										'disbaled account lockout duration
										R_ResetAccountLockoutDuration(.CCOMPANY_ID, .CUSER_ID, .cSecurityAndAccountPolicy)
									End If
								End If
							End If
						End If
					End If

					' Runs whatever the failed count is, and uses a strict greater-than. At
					' exactly the duration this block does not reset. When the threshold was also
					' reached and more time has passed, both blocks call the reset.
					If .LACCOUNT_LOCKOUT_DURATION Then
						If Not String.IsNullOrWhiteSpace(.cAccountLockoutDate) Then
							laLockoutExpiredDate = DateTime.ParseExact(.cAccountLockoutDate, "yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.CurrentCulture)

							If DateDiff(DateInterval.Minute, laLockoutExpiredDate, loCurrentDate) > .IACCOUNT_LOCKOUT_DURATION Then
								'disbaled account lockout duration
								R_ResetAccountLockoutDuration(.CCOMPANY_ID, .CUSER_ID, .cSecurityAndAccountPolicy)
							End If
						End If
					End If
				End With
			End If

			' With no policy, a bare DTO holding only company, user and policy mode is sent, so
			' none of the lockout or expiry fields are filled.
			If poSecurityPolicyParameter.cSecurityAndAccountPolicy = "none" Then
				loSecurityPolicyDto = New R_SecurityPolicyDTO With {.CCOMPANY_ID = pcCompanyId,
					.CUSER_ID = pcUserId,
					.cSecurityAndAccountPolicy = "none"}
			End If

			' The password is hashed together with the user id before it is sent; the Boolean
			' result comes straight from the service.
			llRtn = lcRtn.Svc_R_SecurityPolicyLogon(loSecurityPolicyDto,
												R_Utility.HashPassword(pcPassword, pcUserId))

			' Password-age checks run only after a successful logon under an active policy.
			If llRtn AndAlso poSecurityPolicyParameter.cSecurityAndAccountPolicy <> "none" Then
				With loSecurityPolicyDto
					Dim ldNextUpdatePassword As DateTime
					If .cNextUpdatePassword IsNot Nothing Then
						Try
							' Converts a next-update value stored as yyyyMMdd into the full
							' format. If the value is already in the full format, ParseExact
							' throws, the empty Catch swallows it and the value is left as it was.
							.cNextUpdatePassword = DateTime.ParseExact(.cNextUpdatePassword, "yyyyMMdd", System.Globalization.CultureInfo.CurrentCulture).ToString("yyyy-MM-dd HH:mm:ss")
						Catch ex As Exception
						End Try

						' Any value that neither format fits throws here; the outer handler
						' records it and the method then throws.
						ldNextUpdatePassword = DateTime.ParseExact(.cNextUpdatePassword, "yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.CurrentCulture)

						' A due date on or before the current date forces the change-password
						' dialog. It is filled from the same DTO, so it updates the same company
						' and user.
						If ldNextUpdatePassword <= CDate(.cCurrentDate) Then
							Dim loChangePassword As New R_ChangePasswordForm
							loChangePassword._InitFromMaster(loSecurityPolicyDto, R_eFormModel.Detail, Nothing, Nothing)
							Try
								' Cancelling raises EFC039. It is rethrown to the outer handler
								' and recorded there, so the caller gets an exception even though
								' the logon itself returned True.
								If loChangePassword.ShowDialog() = DialogResult.Cancel Then
									Throw New Exception(R_ExternalException.R_GetClassError("EFC039", "", "", "").ErrDescp)
								End If
							Catch ex As Exception
								Throw ex
							End Try
						End If
					End If

					' A user with no recorded password change is also forced to change it. If the
					' expiry check above already showed the dialog, the user sees it a second
					' time.
					If .cLastUpdatePassword Is Nothing Then
						Dim loChangePassword As New R_ChangePasswordForm
						loChangePassword._InitFromMaster(loSecurityPolicyDto, R_eFormModel.Detail, Nothing, Nothing)
						Try
							If loChangePassword.ShowDialog() = DialogResult.Cancel Then
								Throw New Exception(R_ExternalException.R_GetClassError("EFC039", "", "", "").ErrDescp)
							End If
						Catch ex As Exception
							Throw ex
						End Try
					End If
				End With
			End If
		Catch ex As System.ServiceModel.FaultException(Of R_ServiceExceptions)
			' A typed service fault carries a list of errors, and all of them are copied; any
			' other fault or exception is added as a single entry.
			lcError.ErrorList.AddRange(ex.Detail.Exceptions)
		Catch ex As System.ServiceModel.FaultException
			lcError.Add(ex)
		Catch ex As Exception
			lcError.Add(ex)
		End Try


		' Throws when any error was collected, so a False return means only that the service
		' rejected the logon without raising an error.
		lcError.ThrowExceptionIfErrors()
		Return llRtn

	End Function
	''' <summary>
	''' Reads the global policy settings, including the policy mode and whether the company is
	''' chosen at the login page. The login methods branch on these values.
	''' </summary>
	Public Shared Function R_GetSecurityPolicyParameter() As R_SecurityPolicyParameterDTO
		Dim lcRtn As R_SecurityPolicyServiceClient
		Dim lcError As R_Exception = New R_Exception()

		lcRtn = R_ServiceClientWrapper.R_GetServiceClient(Of IR_SecurityPolicyService, R_SecurityPolicyServiceClient)(e_ServiceClientType.RegularService, C_ServiceName)

		Dim loRtn As R_SecurityPolicyParameterDTO = Nothing
		Try
			loRtn = lcRtn.Svc_R_GetSecurityPolicyParameter()
		Catch ex As System.ServiceModel.FaultException(Of R_ServiceExceptions)
			lcError.ErrorList.AddRange(ex.Detail.Exceptions)
		Catch ex As System.ServiceModel.FaultException
			lcError.Add(ex)
		Catch ex As Exception
			lcError.Add(ex)
		End Try

		lcError.ThrowExceptionIfErrors()
		Return loRtn
	End Function
	''' <summary>
	''' Returns the service's policy record for the company and user in poParameter. Handling a
	''' Nothing result is left to the caller, as R_SecurityPolicyLogin does.
	''' </summary>
	Public Shared Function R_GetSecurityPolicy(poParameter As R_SecurityPolicyDTO) As R_SecurityPolicyDTO
		Dim lcRtn As R_SecurityPolicyServiceClient
		Dim lcError As R_Exception = New R_Exception()

		lcRtn = R_ServiceClientWrapper.R_GetServiceClient(Of IR_SecurityPolicyService, R_SecurityPolicyServiceClient)(e_ServiceClientType.RegularService, C_ServiceName)

		Dim loRtn As R_SecurityPolicyDTO = Nothing
		Try
			loRtn = lcRtn.Svc_R_GetSecurityPolicy(poParameter)
		Catch ex As System.ServiceModel.FaultException(Of R_ServiceExceptions)
			lcError.ErrorList.AddRange(ex.Detail.Exceptions)
		Catch ex As System.ServiceModel.FaultException
			lcError.Add(ex)
		Catch ex As Exception
			lcError.Add(ex)
		End Try

		lcError.ThrowExceptionIfErrors()
		Return loRtn
	End Function
	''' <summary>
	''' Sends an already hashed password and returns the service's Boolean answer about the user's
	''' password history unchanged.
	''' </summary>
	Public Shared Function R_CheckPasswordHistory(pcCompanyId As String, pcUserId As String, pcHashPassword As String,
												  pcSecurityAndAccountPolicy As String) As Boolean
		Dim lcRtn As R_SecurityPolicyServiceClient
		Dim lcError As R_Exception = New R_Exception()

		lcRtn = R_ServiceClientWrapper.R_GetServiceClient(Of IR_SecurityPolicyService, R_SecurityPolicyServiceClient)(e_ServiceClientType.RegularService, C_ServiceName)

		Dim llRtn As Boolean
		Try
			llRtn = lcRtn.Svc_R_CheckPasswordHistory(pcCompanyId, pcUserId, pcHashPassword, pcSecurityAndAccountPolicy)
		Catch ex As System.ServiceModel.FaultException(Of R_ServiceExceptions)
			lcError.ErrorList.AddRange(ex.Detail.Exceptions)
		Catch ex As System.ServiceModel.FaultException
			lcError.Add(ex)
		Catch ex As Exception
			lcError.Add(ex)
		End Try

		lcError.ThrowExceptionIfErrors()
		Return llRtn
	End Function
	''' <summary>
	''' Returns the server's current date text. On any failure it throws instead of returning the
	''' empty default.
	''' </summary>
	Public Shared Function R_GetCurrentDate() As String
		Dim lcRtn As R_SecurityPolicyServiceClient
		Dim lcError As R_Exception = New R_Exception()

		lcRtn = R_ServiceClientWrapper.R_GetServiceClient(Of IR_SecurityPolicyService, R_SecurityPolicyServiceClient)(e_ServiceClientType.RegularService, C_ServiceName)

		Dim lcCurrentDate As String = String.Empty
		Try
			lcCurrentDate = lcRtn.Svc_R_GetCurrentDate()
		Catch ex As System.ServiceModel.FaultException(Of R_ServiceExceptions)
			lcError.ErrorList.AddRange(ex.Detail.Exceptions)
		Catch ex As System.ServiceModel.FaultException
			lcError.Add(ex)
		Catch ex As Exception
			lcError.Add(ex)
		End Try

		lcError.ThrowExceptionIfErrors()
		Return lcCurrentDate
	End Function
	''' <summary>
	''' Asks the service to clear the failed-attempt state; R_SecurityPolicyLogin calls it once the
	''' reset window has passed.
	''' </summary>
	Public Shared Sub R_ResetAccountLockoutThreshold(pcCompanyId As String, pcUserId As String, pcSecurityAndAccountPolicy As String)
		Dim lcRtn As R_SecurityPolicyServiceClient
		Dim lcError As R_Exception = New R_Exception()

		lcRtn = R_ServiceClientWrapper.R_GetServiceClient(Of IR_SecurityPolicyService, R_SecurityPolicyServiceClient)(e_ServiceClientType.RegularService, C_ServiceName)

		Try
			lcRtn.Svc_R_ResetAccountLockoutThreshold(pcCompanyId, pcUserId, pcSecurityAndAccountPolicy)
		Catch ex As System.ServiceModel.FaultException(Of R_ServiceExceptions)
			lcError.ErrorList.AddRange(ex.Detail.Exceptions)
		Catch ex As System.ServiceModel.FaultException
			lcError.Add(ex)
		Catch ex As Exception
			lcError.Add(ex)
		End Try

		lcError.ThrowExceptionIfErrors()
	End Sub
	''' <summary>
	''' Asks the service to end the account lockout; R_SecurityPolicyLogin calls it once the lockout
	''' duration has elapsed.
	''' </summary>
	Public Shared Sub R_ResetAccountLockoutDuration(pcCompanyId As String, pcUserId As String, pcSecurityAndAccountPolicy As String)
		Dim lcRtn As R_SecurityPolicyServiceClient
		Dim lcError As R_Exception = New R_Exception()

		lcRtn = R_ServiceClientWrapper.R_GetServiceClient(Of IR_SecurityPolicyService, R_SecurityPolicyServiceClient)(e_ServiceClientType.RegularService, C_ServiceName)

		Try
			lcRtn.Svc_R_ResetAccountLockoutDuration(pcCompanyId, pcUserId, pcSecurityAndAccountPolicy)
		Catch ex As System.ServiceModel.FaultException(Of R_ServiceExceptions)
			lcError.ErrorList.AddRange(ex.Detail.Exceptions)
		Catch ex As System.ServiceModel.FaultException
			lcError.Add(ex)
		Catch ex As Exception
			lcError.Add(ex)
		End Try

		lcError.ThrowExceptionIfErrors()
	End Sub
	''' <summary>
	''' Sends both the new and the current password already hashed, together with the policy record
	''' that identifies the user.
	''' </summary>
	Public Shared Sub R_UpdatePassword(poParameter As R_SecurityPolicyDTO, pcHashPassword As String, pcHashCurrentPassword As String)
		Dim lcRtn As R_SecurityPolicyServiceClient
		Dim lcError As R_Exception = New R_Exception()

		lcRtn = R_ServiceClientWrapper.R_GetServiceClient(Of IR_SecurityPolicyService, R_SecurityPolicyServiceClient)(e_ServiceClientType.RegularService, C_ServiceName)

		Try
			lcRtn.Svc_R_UpdatePassword(poParameter, pcHashPassword, pcHashCurrentPassword)
		Catch ex As System.ServiceModel.FaultException(Of R_ServiceExceptions)
			lcError.ErrorList.AddRange(ex.Detail.Exceptions)
		Catch ex As System.ServiceModel.FaultException
			lcError.Add(ex)
		Catch ex As Exception
			lcError.Add(ex)
		End Try

		lcError.ThrowExceptionIfErrors()
	End Sub
	''' <summary>
	''' Validates the login against the policy settings the caller supplies, without a password hash
	''' or lockout logic on this side.
	''' </summary>
	Public Shared Sub R_LoginValidation(poParam As R_SecurityPolicyParameterDTO, pcCompId As String, pcUserId As String, pcPassword As String)
		Dim lcRtn As R_SecurityPolicyServiceClient
		Dim lcError As R_Exception = New R_Exception()

		lcRtn = R_ServiceClientWrapper.R_GetServiceClient(Of IR_SecurityPolicyService, R_SecurityPolicyServiceClient)(e_ServiceClientType.RegularService, C_ServiceName)

		Try
			lcRtn.Svc_R_LoginValidation(poParam, pcCompId, pcUserId, pcPassword)
		Catch ex As System.ServiceModel.FaultException(Of R_ServiceExceptions)
			lcError.ErrorList.AddRange(ex.Detail.Exceptions)
		Catch ex As System.ServiceModel.FaultException
			lcError.Add(ex)
		Catch ex As Exception
			lcError.Add(ex)
		End Try

		lcError.ThrowExceptionIfErrors()
	End Sub
	''' <summary>
	''' Fetches the policy settings from the service first. If that call throws, the exception is
	''' caught by the handlers here and added to this method's error list.
	''' </summary>
	Public Shared Sub R_LoginValidation(pcCompId As String, pcUserId As String, pcPassword As String)
		Dim lcRtn As R_SecurityPolicyServiceClient
		Dim lcError As R_Exception = New R_Exception()

		lcRtn = R_ServiceClientWrapper.R_GetServiceClient(Of IR_SecurityPolicyService, R_SecurityPolicyServiceClient)(e_ServiceClientType.RegularService, C_ServiceName)

		Try
			lcRtn.Svc_R_LoginValidation(R_GetSecurityPolicyParameter(), pcCompId, pcUserId, pcPassword)
		Catch ex As System.ServiceModel.FaultException(Of R_ServiceExceptions)
			lcError.ErrorList.AddRange(ex.Detail.Exceptions)
		Catch ex As System.ServiceModel.FaultException
			lcError.Add(ex)
		Catch ex As Exception
			lcError.Add(ex)
		End Try

		lcError.ThrowExceptionIfErrors()
	End Sub


#End Region
End Class

''' <summary>
''' Pairs a success flag with an R_Exception that holds the collected errors.
''' </summary>
Public Class R_SecurityPolicyResult
#Region "Properties"
	Property IsSuccess As Boolean
	Property Exception As R_Common.R_Exception

#End Region

End Class


''' <summary>
''' WCF proxy for IR_SecurityPolicyService. Each constructor passes its arguments to the matching
''' ClientBase constructor, and each operation forwards unchanged to the inner channel.
''' </summary>
Public Class R_SecurityPolicyServiceClient
	Inherits ClientBase(Of IR_SecurityPolicyService)
	Implements IR_SecurityPolicyService

    ''' <summary>
    ''' Uses the default endpoint configuration for the contract, as ClientBase does.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal endpointConfigurationName As String)
        MyBase.New(endpointConfigurationName)
    End Sub

    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub

    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As EndpointAddress)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub

    Public Sub New(ByVal binding As Binding, ByVal remoteAddress As EndpointAddress)
        MyBase.New(binding, remoteAddress)
    End Sub

	''' <summary>
	''' Faults raised by the service pass through here unchanged and are sorted by the handlers in
	''' R_SecurityPolicyClient.
	''' </summary>
	Public Function Svc_R_GetSecurityPolicy(poParameter As R_SecurityPolicyDTO) As R_SecurityPolicyDTO Implements IR_SecurityPolicyService.Svc_R_GetSecurityPolicy
		Return MyBase.Channel.Svc_R_GetSecurityPolicy(poParameter)
	End Function

	Public Function Svc_R_GetSecurityPolicyParameter() As R_SecurityPolicyParameterDTO Implements IR_SecurityPolicyService.Svc_R_GetSecurityPolicyParameter
		Return MyBase.Channel.Svc_R_GetSecurityPolicyParameter()
	End Function

	Public Function Svc_R_CheckPasswordHistory(pcCompanyId As String, pcUserId As String, pcHashPassword As String, pcSecurityAndAccountPolicy As String) As Boolean Implements IR_SecurityPolicyService.Svc_R_CheckPasswordHistory
		Return MyBase.Channel.Svc_R_CheckPasswordHistory(pcCompanyId, pcUserId, pcHashPassword, pcSecurityAndAccountPolicy)
	End Function

	Public Function Svc_R_GetCurrentDate() As String Implements IR_SecurityPolicyService.Svc_R_GetCurrentDate
		Return MyBase.Channel.Svc_R_GetCurrentDate()
	End Function

	Public Sub Svc_R_ResetAccountLockoutDuration(pcCompanyId As String, pcUserId As String, pcSecurityAndAccountPolicy As String) Implements IR_SecurityPolicyService.Svc_R_ResetAccountLockoutDuration
		MyBase.Channel.Svc_R_ResetAccountLockoutDuration(pcCompanyId, pcUserId, pcSecurityAndAccountPolicy)
	End Sub

	Public Sub Svc_R_ResetAccountLockoutThreshold(pcCompanyId As String, pcUserId As String, pcSecurityAndAccountPolicy As String) Implements IR_SecurityPolicyService.Svc_R_ResetAccountLockoutThreshold
		MyBase.Channel.Svc_R_ResetAccountLockoutThreshold(pcCompanyId, pcUserId, pcSecurityAndAccountPolicy)
	End Sub

	Public Sub Svc_R_UpdatePassword(poParameter As R_SecurityPolicyDTO, pcHashPassword As String, pcHashCurrentPassword As String) Implements IR_SecurityPolicyService.Svc_R_UpdatePassword
		MyBase.Channel.Svc_R_UpdatePassword(poParameter, pcHashPassword, pcHashCurrentPassword)
	End Sub

	Public Function Svc_R_SecurityPolicyLogon(poParameter As R_SecurityPolicyDTO, pcHashPassword As String) As Boolean Implements IR_SecurityPolicyService.Svc_R_SecurityPolicyLogon
		Return MyBase.Channel.Svc_R_SecurityPolicyLogon(poParameter, pcHashPassword)
	End Function

	Public Sub Svc_R_LoginValidation(poParam As R_SecurityPolicyParameterDTO, pcCompId As String, pcUserId As String, pcPassword As String) Implements IR_SecurityPolicyService.Svc_R_LoginValidation
		MyBase.Channel.Svc_R_LoginValidation(poParam, pcCompId, pcUserId, pcPassword)
	End Sub
End Class
