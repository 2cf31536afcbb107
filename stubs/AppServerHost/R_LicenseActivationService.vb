' Stand-in for the company's licence server: Helper/R_LicenseActivationService.svc. There is no licence here, so
' every activation and licence check is refused.
Imports R_Common

''' <summary>
''' Refuses every check with a fault (R_ServiceExceptions) naming the application and company.
''' </summary>
Public Class R_LicenseActivationService
    Implements IR_LicenseActivationService

    Public Function Svc_R_CheckActivation(ByVal poParameter As R_LicenseActivationDTO) As R_LicenseActivationResult Implements IR_LicenseActivationService.Svc_R_CheckActivation
        Return _Refuse("activation", poParameter)
    End Function

    Public Function Svc_R_CheckLicense(ByVal poParameter As R_LicenseActivationDTO) As R_LicenseActivationResult Implements IR_LicenseActivationService.Svc_R_CheckLicense
        Return _Refuse("licence", poParameter)
    End Function

    Private Shared Function _Refuse(ByVal pcCheck As String, ByVal poParameter As R_LicenseActivationDTO) As R_LicenseActivationResult
        Dim loEx As New R_Exception

        loEx.Add("LICENSE", String.Format("The {0} of application {1} for company {2} is refused.", pcCheck, poParameter.CAPPLICATION_ID, poParameter.CCOMPANY_ID))
        loEx.ThrowExceptionIfErrors()
        Return Nothing
    End Function

End Class
