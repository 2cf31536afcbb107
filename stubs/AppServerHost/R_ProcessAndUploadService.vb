' Stand-in for the company's application server: Helper/R_ProcessAndUploadService.svc. It takes the chunks of an
' upload, rebuilds the uploaded bytes, runs the R_IBatchProcess class the command names and answers the client's
' monitoring and error-row requests from R_UPLOAD_PROCESS_STATUS (written by RSP_WriteUploadProcessStatus) and
' R_UPLOAD_PROCESS_ERROR.
Imports System.IO
Imports System.Reflection
Imports System.ServiceModel
Imports R_Common

''' <summary>
''' The service side of the front end's AsynchSpace.IR_ProcessAndUploadService: the same contract name,
''' namespace, actions and parameter names. Svc_R_ProcessData is one synchronous operation here; the
''' client's Begin/End pair calls the same action.
''' </summary>
<ServiceContract(Name:="IR_ProcessAndUploadService")>
Public Interface IR_ProcessAndUploadService
    <OperationContract(), FaultContract(GetType(R_ServiceExceptions))>
    Sub Svc_R_DeleteUpload(ByVal poData As R_UploadData)

    <OperationContract(), FaultContract(GetType(R_ServiceExceptions))>
    Sub Svc_R_UploadData(ByVal poData As R_UploadData)

    <OperationContract(), FaultContract(GetType(R_ServiceExceptions))>
    Function Svc_R_MonitoringProcess(ByVal poMonitorParam As R_UploadAndProcessKey) As R_MonitoringReturn

    <OperationContract(), FaultContract(GetType(R_ServiceExceptions))>
    Function Svc_R_GetErrorProcess(ByVal poErrorStatusParam As R_UploadAndProcessKey) As List(Of R_ErrorStatusReturn)

    <OperationContract(), FaultContract(GetType(R_ServiceExceptions))>
    Sub Svc_R_ProcessData(ByVal podata As R_UploadCommand)
End Interface

''' <summary>
''' Upload and process service. Calls run side by side, so the client can poll while its process runs.
''' </summary>
<ServiceBehavior(InstanceContextMode:=InstanceContextMode.PerCall, ConcurrencyMode:=ConcurrencyMode.Multiple)>
Public Class R_ProcessAndUploadService
    Implements IR_ProcessAndUploadService

    Private Const C_KeyWhere As String = " WHERE CCOMPANY_ID = @p0 AND CUSER_ID = @p1 AND CKEY_GUID = @p2"

#Region "Upload"
    Public Sub Svc_R_UploadData(ByVal poData As R_UploadData) Implements IR_ProcessAndUploadService.Svc_R_UploadData
        R_SaveChunk(poData.Key.COMPANY_ID, poData.Key.USER_ID, poData.Key.KEY_GUID, poData.SEQ_NO, poData.DATA)
    End Sub

    Public Sub Svc_R_DeleteUpload(ByVal poData As R_UploadData) Implements IR_ProcessAndUploadService.Svc_R_DeleteUpload
        R_DeleteChunks(poData.Key.COMPANY_ID, poData.Key.USER_ID, poData.Key.KEY_GUID)
    End Sub
#End Region

#Region "Process"
    ''' <summary>
    ''' Runs the class with the uploaded bytes as BigObject (an object's bytes, uploaded under the key's
    ''' GUID + "_1", before a file's). Its errors become error rows and the status CompletedWithError; a
    ''' Manual upload, which the client waits for without monitoring, gets them back as a fault too.
    ''' </summary>
    Public Sub Svc_R_ProcessData(ByVal podata As R_UploadCommand) Implements IR_ProcessAndUploadService.Svc_R_ProcessData
        Dim loEx As New R_Exception
        Dim loKey As R_UploadAndProcessKey = podata.Key
        Dim loPar As New R_BatchProcessPar With {.Key = loKey, .UserParameters = If(podata.UserParameters, New List(Of KeyValuePair(Of String, Object)))}

        Try
            Dim lbObject As Byte() = R_TakeChunks(loKey.COMPANY_ID, loKey.USER_ID, loKey.KEY_GUID & "_1")
            Dim lbFile As Byte() = R_TakeChunks(loKey.COMPANY_ID, loKey.USER_ID, loKey.KEY_GUID)
            loPar.BigObject = If(lbObject, lbFile)
            DirectCast(Activator.CreateInstance(_GetClass(podata.ClassName)), R_IBatchProcess).R_BatchProcess(loPar)
        Catch ex As Exception
            loEx.Add(ex)
        End Try
        _Finish(loKey, loEx)

        If podata.UploadType = eUploadType.Manual Then
            loEx.ThrowExceptionIfErrors()
        End If
    End Sub

    ''' <summary>
    ''' The class by its assembly-qualified name, or by its full name in the assembly of the host's folder
    ''' whose name begins it (GSM00500Back.GSM00510Cls in GSM00500Back.dll).
    ''' </summary>
    Private Shared Function _GetClass(ByVal pcClassName As String) As Type
        Dim loEx As New R_Exception
        Dim loType As Type = Type.GetType(pcClassName)

        For Each lcFile As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*.dll")
            If loType Is Nothing AndAlso pcClassName.StartsWith(Path.GetFileNameWithoutExtension(lcFile) & ".", StringComparison.OrdinalIgnoreCase) Then
                loType = Assembly.LoadFrom(lcFile).GetType(pcClassName, False, True)
            End If
        Next
        If loType Is Nothing Then
            loEx.Add("CLASS", "The class " & pcClassName & " is not in the application server's folder.")
        End If
        loEx.ThrowExceptionIfErrors()
        Return loType
    End Function

    ''' <summary>
    ''' Writes the error rows, and the final status unless the class has written it: an error always
    ''' (CompletedWithError), else Completed when the status row is still running or missing.
    ''' </summary>
    Private Sub _Finish(ByVal poKey As R_UploadAndProcessKey, ByVal poEx As R_Exception)
        Dim loState As R_MonitoringReturn = Svc_R_MonitoringProcess(poKey)

        For liSeqNo As Integer = 1 To poEx.ErrorList.Count
            R_Execute("INSERT INTO R_UPLOAD_PROCESS_ERROR (CCOMPANY_ID, CUSER_ID, CKEY_GUID, ISEQ_NO, CERROR_MESSAGE) VALUES (@p0, @p1, @p2, @p3, @p4)",
                      poKey.COMPANY_ID, poKey.USER_ID, poKey.KEY_GUID, liSeqNo, poEx.ErrorList(liSeqNo - 1).ErrDescp)
        Next
        If poEx.Haserror OrElse loState.lFinish = eStatusData.Uploaded Then
            R_Execute("EXEC RSP_WriteUploadProcessStatus @p0, @p1, @p2, @p3, @p4, @p5", poKey.COMPANY_ID, poKey.USER_ID, poKey.KEY_GUID, loState.IStep,
                      If(poEx.Haserror, "Process Complete With Error", "Process Complete"), CInt(If(poEx.Haserror, eStatusData.CompletedWithError, eStatusData.Completed)))
        End If
    End Sub
#End Region

#Region "Monitoring"
    ''' <summary>The key's status row; step 0 and still running while there is none.</summary>
    Public Function Svc_R_MonitoringProcess(ByVal poMonitorParam As R_UploadAndProcessKey) As R_MonitoringReturn Implements IR_ProcessAndUploadService.Svc_R_MonitoringProcess
        Dim loRow As DataRow = R_Query("SELECT ISTEP, CPROCESS_STATUS, LFINISH FROM R_UPLOAD_PROCESS_STATUS" & C_KeyWhere,
                                       poMonitorParam.COMPANY_ID, poMonitorParam.USER_ID, poMonitorParam.KEY_GUID).Rows.Cast(Of DataRow)().FirstOrDefault()

        If loRow Is Nothing Then
            Return New R_MonitoringReturn With {.ProcessStatus = ""}
        End If
        Return New R_MonitoringReturn With {.IStep = CInt(loRow(0)), .ProcessStatus = If(IsDBNull(loRow(1)), "", CStr(loRow(1))), .lFinish = CInt(loRow(2))}
    End Function

    ''' <summary>
    ''' The key's KEY_GUID is "guid|page|size". Page 0 gives one row whose SeqNo is the number of error
    ''' rows (no row when there are none); page n (from 1) gives the rows (n - 1) * size + 1 to n * size.
    ''' </summary>
    Public Function Svc_R_GetErrorProcess(ByVal poErrorStatusParam As R_UploadAndProcessKey) As List(Of R_ErrorStatusReturn) Implements IR_ProcessAndUploadService.Svc_R_GetErrorProcess
        Dim laPart As String() = poErrorStatusParam.KEY_GUID.Split("|"c)
        Dim liPage As Integer = CInt(laPart(1))
        Dim liSize As Integer = CInt(laPart(2))

        With poErrorStatusParam
            If liPage = 0 Then
                Dim liCount As Integer = CInt(R_Query("SELECT COUNT(*) FROM R_UPLOAD_PROCESS_ERROR" & C_KeyWhere, .COMPANY_ID, .USER_ID, laPart(0)).Rows(0)(0))
                Return If(liCount = 0, New List(Of R_ErrorStatusReturn), New List(Of R_ErrorStatusReturn) From {New R_ErrorStatusReturn With {.SeqNo = liCount}})
            End If
            Return R_Query("SELECT ISEQ_NO, CERROR_MESSAGE FROM R_UPLOAD_PROCESS_ERROR" & C_KeyWhere & " AND ISEQ_NO > @p3 AND ISEQ_NO <= @p4 ORDER BY ISEQ_NO",
                           .COMPANY_ID, .USER_ID, laPart(0), (liPage - 1) * liSize, liPage * liSize).Rows.Cast(Of DataRow)().
                Select(Function(x) New R_ErrorStatusReturn With {.SeqNo = CInt(x(0)), .ErrDescp = If(IsDBNull(x(1)), "", CStr(x(1)))}).ToList()
        End With
    End Function
#End Region

End Class
