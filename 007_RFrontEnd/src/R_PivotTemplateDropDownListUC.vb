''' <summary>
''' Fills a dropdown with pivot templates. R_LoadPivotTemplate rejects a Nothing parameter with
''' error EFC053, gets the template list from a pivot service client obtained through
''' R_ServiceClientWrapper, and binds it to BSPivotTemplate. Fault details, other faults and plain
''' errors are gathered into one R_Exception and thrown together after the Try. The other members
''' read the binding source's current item, select a template by CTEMPLATE_ID or set its broadcast
''' flag, so they expect a loaded, non-empty list.
''' </summary>
Public Class R_PivotTemplateDropDownListUC

    Private Const C_ServiceName As String = "Helper/R_PivotService.svc"

#Region "Method and Function"
    Public Sub R_LoadPivotTemplate(ByVal poPivotPar As R_Common.R_PivotPar)

        Dim loEx As New R_Common.R_Exception
        Dim lo_client As R_PivotServiceClient

        lo_client = R_ServiceClientWrapper.R_GetServiceClient(Of R_Common.IR_PivotService, R_PivotServiceClient)(e_ServiceClientType.RegularService, C_ServiceName)

        Try
            If poPivotPar Is Nothing Then
                Throw New Exception(R_ExternalException.R_GetClassError("EFC053", "", "", "").ErrDescp)
            End If

            Dim loRtn = lo_client.Svc_R_LoadPivotTemplateList(poPivotPar)

            BSPivotTemplate.DataSource = loRtn

        Catch lo_Fault As System.ServiceModel.FaultException(Of R_Common.R_ServiceExceptions)
            loEx.ErrorList.AddRange(lo_Fault.Detail.Exceptions)
        Catch lo_Fault As System.ServiceModel.FaultException
            loEx.Add(lo_Fault)
        Catch lo_Err As Exception
            loEx.Add(lo_Err)
        End Try

        loEx.ThrowExceptionIfErrors()


    End Sub
#End Region

#Region "Property"
    Public Function R_GetCurrentData() As R_Common.R_PivotPar
        Return CType(BSPivotTemplate.Current, R_Common.R_PivotPar)
    End Function

    Public Sub R_SetCurrentData(ByVal poPivotPar As R_Common.R_PivotPar)
        R_RadDropDownList1.SelectedValue = poPivotPar.CTEMPLATE_ID
    End Sub

    Friend Sub _UpdateCurrentData(ByVal plBroadcast As Boolean)
        CType(BSPivotTemplate.Current, R_Common.R_PivotPar).LTEMPLATE_BROADCAST = plBroadcast
    End Sub

#End Region


End Class
