Imports System.ServiceModel

''' <summary>
''' Activation and licence checks of an application for a company (service
''' Helper/R_LicenseActivationService.svc). A refusal is a fault.
''' </summary>
<ServiceContract()>
Public Interface IR_LicenseActivationService
    <OperationContract(), FaultContract(GetType(R_ServiceExceptions))>
    Function Svc_R_CheckActivation(ByVal poParameter As R_LicenseActivationDTO) As R_LicenseActivationResult

    <OperationContract(), FaultContract(GetType(R_ServiceExceptions))>
    Function Svc_R_CheckLicense(ByVal poParameter As R_LicenseActivationDTO) As R_LicenseActivationResult
End Interface
