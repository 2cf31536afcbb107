Imports System.ServiceModel

''' <summary>
''' Pivot layout templates of the programs (service Helper/R_PivotService.svc).
''' </summary>
<ServiceContract()>
Public Interface IR_PivotService
    ''' <summary>Saves a template: pcMode "ADD" (a new one), "EDIT" (an existing one) or "INITPIVOT" (the program's initial one, added or replaced).</summary>
    <OperationContract(), FaultContract(GetType(R_ServiceExceptions))>
    Sub Svc_R_SavePivotTemplate(ByVal poPivotPar As R_PivotPar, ByVal pcMode As String)

    ''' <summary>The template of the key, with its layout.</summary>
    <OperationContract(), FaultContract(GetType(R_ServiceExceptions))>
    Function Svc_R_LoadPivotTemplate(ByVal poPivotPar As R_PivotPar) As R_PivotPar

    ''' <summary>The templates of the company's program that the user sees (own, broadcast and initial ones), without layouts.</summary>
    <OperationContract(), FaultContract(GetType(R_ServiceExceptions))>
    Function Svc_R_LoadPivotTemplateList(ByVal poPivotPar As R_PivotPar) As List(Of R_PivotPar)

    <OperationContract(), FaultContract(GetType(R_ServiceExceptions))>
    Sub Svc_R_DeletePivotTemplate(ByVal poPivotPar As R_PivotPar)
End Interface
