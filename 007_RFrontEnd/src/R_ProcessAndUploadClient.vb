' Uploads data in chunks to a backend processing service, starts a named server-side process on
' it, and optionally tracks that process with a BackgroundWorker. R_BatchProcess and R_ProcessFile
' send the payload chunk by chunk under a new GUID key and then start processing asynchronously.
' When a worker was supplied, they also start polling: DoWork calls R_MonitoringProcess until the
' server reports a finish value, ProgressChanged updates the bar and label, and RunWorkerCompleted
' raises the outcome events. Without a worker, ProcessDataCompleted raises the events when the
' async call returns. R_AttachFile uploads and processes in one blocking call. _IsProcess,
' _FinalStep, _KeyGUID and _CompleteStatus are shared between the starters and the worker
' handlers, and each start overwrites them, so an instance tracks only its most recent run.
Imports System.ComponentModel
Imports System.ServiceModel
Imports R_FrontEnd.AsynchSpace
Imports R_FrontEnd.R_ServiceClientWrapper
Imports R_Common
Imports System.IO
Imports Telerik.WinControls.UI
Imports R_FrontEnd.R_FrontConfig
Imports HelperStreamExtensionLibrary

''' <summary>
''' Client Connection to Backend
''' </summary>
''' <remarks></remarks>
Public Class R_ProcessAndUploadClient

    ''' <summary>
    ''' Gives the process key and a mode. The mode is Synchronous when monitoring ends with status
    ''' Completed, or when there is no worker and the async call succeeds. It is Asynchronous when
    ''' monitoring ends with CompletedWithError.
    ''' </summary>
    Public Event ProcessComplete(ByVal pcKeyGuid As String, ByVal poProcessResultMode As R_Common.eProcessResultMode)
    ''' <summary>
    ''' Raised when the async process call fails, or when the polling worker ends with an exception.
    ''' </summary>
    Public Event ProcessError(ByVal pcKeyGuid As String, ByVal ex As R_Exception)

    Private Const C_ServiceName As String = "Helper/R_ProcessAndUploadService.svc"
    ''' <summary>
    ''' Size in bytes of each uploaded piece. Chunks are numbered from 0 by the index overload of
    ''' Select and sent in that order as SEQ_NO.
    ''' </summary>
    Private Const CHUNK_SIZE As Integer = 51200
    ''' <summary>
    ''' Number of error rows requested per page in R_GetErrorProcess.
    ''' </summary>
    Private Const ERROR_PAGE_Size As Integer = 50

    ''' <summary>
    ''' Keeps the DoWork polling loop running. It is set when a tracked process starts, and cleared
    ''' when monitoring reports a finish or when the async process call fails.
    ''' </summary>
    Private _IsProcess As Boolean
    ''' <summary>
    ''' Step count that counts as 100 percent when converting the server's IStep into a percentage.
    ''' </summary>
    Private _FinalStep As Integer

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below attach DoWork, ProgressChanged and
    ''' RunWorkerCompleted to whatever worker the constructor receives.
    ''' </summary>
    Private WithEvents _BackgroundWorker As BackgroundWorker
    Private WithEvents _ProgressBar As RadProgressBar
    Private _Label As RadLabel

    ''' <summary>
    ''' Key of the tracked run, reported in the events raised from RunWorkerCompleted.
    ''' </summary>
    Private _KeyGUID As String
    ''' <summary>
    ''' Starts as Uploaded and is replaced by the server's final lFinish value. Only Completed or
    ''' CompletedWithError lead to ProcessComplete.
    ''' </summary>
    Private _CompleteStatus As Integer

    ''' <summary>
    ''' Derfault Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub New()
    End Sub
    ''' <summary>
    ''' Constructor With Paramter
    ''' </summary>
    ''' <param name="poBackgroundWorker">Optional BackgroundWorker Need to Proces</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal poBackgroundWorker As BackgroundWorker, _
                   ByVal poProgressBar As RadProgressBar, _
                   ByVal poLabel As RadLabel)
        ' Any argument may be Nothing. With no worker there is no polling, and success is reported
        ' from ProcessDataCompleted instead.
        Me.New()
        _BackgroundWorker = poBackgroundWorker
        _ProgressBar = poProgressBar

        _Label = poLabel
        If _Label IsNot Nothing Then
            ' Lets the label grow to fit the status text that ProgressChanged writes into it.
            _Label.AutoSize = True
        End If

    End Sub

    ''' <summary>
    ''' Get Error Status
    ''' </summary>
    ''' <param name="poErrorStatusParam"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function R_GetErrorProcess(ByVal poErrorStatusParam As R_UploadAndProcessKey) As List(Of R_ErrorStatusReturn)
        Dim loEx As New R_Exception
        Dim loProxyClient As R_ProcessAndUploadServiceClient
        Dim loReturnDTO As List(Of R_ErrorStatusReturn) = Nothing
        ' Keeps the bare key, because KEY_GUID on the caller's parameter object is overwritten
        ' with paging suffixes and is left holding the last paged key.
        Dim lcKeyGUID As String = poErrorStatusParam.KEY_GUID
        Dim loRtn As List(Of R_ErrorStatusReturn)
        Dim lnPage As Integer = 0
        Dim lnI As Integer
        Dim lnMaxPage As Integer

        loProxyClient = R_GetServiceClient(Of IR_ProcessAndUploadService, R_ProcessAndUploadServiceClient)(e_ServiceClientType.RegularService, C_ServiceName)

        Try
            loReturnDTO = New List(Of R_ErrorStatusReturn)
            'Assume Max page is 0 (untuk melihat jumlah row)
            poErrorStatusParam.KEY_GUID = lcKeyGUID.Trim() & "|0|0"
            loRtn = loProxyClient.Svc_R_GetErrorProcess(poErrorStatusParam)
            If loRtn.Count > 0 Then
                lnPage = loRtn.First().SeqNo
                ' VB's / operator returns a Double here, so Ceiling rounds partial pages up. For
                ' example, SeqNo 120 gives 120/50 = 2.4, which becomes 3, so pages 1, 2 and 3 are
                ' requested with size 50 each.
                lnMaxPage = CInt(Math.Ceiling(lnPage / ERROR_PAGE_Size))
                For lnI = 1 To lnMaxPage
                    poErrorStatusParam.KEY_GUID = lcKeyGUID.Trim() & "|" & _
                                                  lnI.ToString().Trim() & "|" & _
                                                  ERROR_PAGE_Size.ToString().Trim()
                    ' Each page is appended in request order. If the probe returns no rows, the
                    ' method returns an empty list.
                    loRtn = loProxyClient.Svc_R_GetErrorProcess(poErrorStatusParam)
                    loReturnDTO.AddRange(loRtn.ToArray())
                Next
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try
        ' Any service error is collected and rethrown here as an R_Exception, so on failure the
        ' caller gets no partial list.
        loEx.ThrowExceptionIfErrors()

        Return loReturnDTO

    End Function
    ''' <summary>
    ''' Get Montioring Status
    ''' </summary>
    ''' <param name="poMonitorParam"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function R_MonitoringProcess(ByVal poMonitorParam As R_UploadAndProcessKey) As R_MonitoringReturn
        Dim loEx As New R_Exception
        Dim loProxyClient As R_ProcessAndUploadServiceClient
        Dim loReturnDTO As R_MonitoringReturn

        loProxyClient = R_GetServiceClient(Of IR_ProcessAndUploadService, R_ProcessAndUploadServiceClient)(e_ServiceClientType.RegularService, C_ServiceName)
        ' This placeholder is replaced by the service result on success. On failure the collected
        ' exception is thrown instead.
        loReturnDTO = New R_MonitoringReturn

        Try
            loReturnDTO = loProxyClient.Svc_R_MonitoringProcess(poMonitorParam)
        Catch ex As Exception
            loEx.Add(ex)
        End Try
        loEx.ThrowExceptionIfErrors()

        Return loReturnDTO

    End Function
    ''' <summary>
    ''' Call Batch Process 
    ''' </summary>
    ''' <param name="poBatchParameter"></param>
    ''' <returns>Process Key</returns>
    ''' <remarks></remarks>
    Public Function R_BatchProcess(ByVal poBatchParameter As R_BatchParameter, _
                                   ByVal pnFinalStep As Integer) As String
        Dim loEx As New R_Exception
        Dim lcUnitConfig As String
        Dim llstBigData As ArrayList
        Dim loByteFile As List(Of Byte())
        Dim loServiceClient As R_ProcessAndUploadServiceClient
        Dim loParam As New R_UploadData
        Dim loCmd As New R_UploadCommand
        Dim lcPath As String = ""

        Try
            ' The configuration name is derived from the process class name and selects which
            ' service endpoint the client uses.
            lcUnitConfig = R_GetURLConfigName(poBatchParameter.ClassName)
            loServiceClient = R_GetServiceClient(Of IR_ProcessAndUploadService, R_ProcessAndUploadServiceClient)(e_ServiceClientType.RegularService, C_ServiceName, lcUnitConfig)

            With loParam.Key
                .COMPANY_ID = poBatchParameter.COMPANY_ID
                .USER_ID = poBatchParameter.USER_ID
                ' A fresh 32-character key (format "N") ties together every uploaded chunk, the
                ' process command, and all later monitoring and error queries.
                .KEY_GUID = Guid.NewGuid().ToString("N")
            End With

            ' BigObject is optional. Without it, no data is uploaded and only the process command
            ' is sent.
            If poBatchParameter.BigObject IsNot Nothing Then
                llstBigData = New ArrayList
                ' Falls back to a Temporary folder under the application directory when no global
                ' temporary path is configured, and creates it if missing.
                If String.IsNullOrEmpty(R_GlobalVar.TemporaryPath) Then
                    lcPath = Path.Combine(My.Application.Info.DirectoryPath, "Temporary")
                Else
                    lcPath = R_GlobalVar.TemporaryPath
                End If
                If Not Directory.Exists(lcPath) Then
                    Directory.CreateDirectory(lcPath)
                End If
                ' Serialize receives a path in that folder built from the lowercased user id and
                ' the key, plus the chunk size, and returns the chunks to send.
                loByteFile = R_Utility.Serialize(poBatchParameter.BigObject, Path.Combine(lcPath, R_GlobalVar.UserId.ToLower() & "_" & loParam.Key.KEY_GUID.Trim()), CHUNK_SIZE)
                llstBigData.AddRange(loByteFile.Select(Function(x, i) Tuple.Create(i, x)).ToList)

                ' Uploads run one after another and block. The same loParam is reused, so only
                ' SEQ_NO and DATA change between calls while Key stays fixed.
                For Each litm As Tuple(Of Integer, Byte()) In llstBigData

                    loParam.SEQ_NO = litm.Item1
                    loParam.DATA = litm.Item2

                    loServiceClient.Svc_R_UploadData(loParam)
                Next

            End If

            ' The handler is attached before the async call, so the completion (or failure) of
            ' that call reaches ProcessDataCompleted.
            AddHandler loServiceClient.Svc_R_ProcessDataCompleted, AddressOf ProcessDataCompleted

            loCmd.Key = loParam.Key
            loCmd.UploadType = eUploadType.BatchProcess
            loCmd.ClassName = poBatchParameter.ClassName
            loCmd.UserParameters = poBatchParameter.UserParameters
            ' The key is passed as the user state, and ProcessDataCompleted reads it back from
            ' e.UserState to label its events.
            loServiceClient.Svc_R_ProcessDataAsync(loCmd, loParam.Key.KEY_GUID)
            If _BackgroundWorker IsNot Nothing Then
                _IsProcess = True
                _FinalStep = pnFinalStep
                _KeyGUID = loParam.Key.KEY_GUID
                _CompleteStatus = eStatusData.Uploaded
                If _ProgressBar IsNot Nothing Then
                    ' The maximum is 100 because DoWork reports progress as a percentage.
                    _ProgressBar.Maximum = 100
                End If
                If _Label IsNot Nothing Then
                    _Label.Text = "Processing Start...."
                End If
                With _BackgroundWorker
                    .WorkerReportsProgress = True
                    .WorkerSupportsCancellation = True
                    ' The key becomes e.Argument in DoWork, which sends it to every monitoring
                    ' call.
                    .RunWorkerAsync(loParam.Key)
                End With

            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

        ' The key is returned whether or not a worker is tracking the run, so callers can match
        ' events or query monitoring and errors later.
        Return loParam.Key.KEY_GUID

    End Function
    ''' <summary>
    ''' Call File Processing
    ''' </summary>
    ''' <param name="poUploadParameter"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function R_ProcessFile(ByVal poUploadParameter As R_UploadPar, _
                              ByVal pnFinalStep As Integer) As String
        Dim loEx As New R_Exception
        Dim lcUnitConfig As String
        Dim llstBigData As ArrayList
        Dim lcRtn As Byte()
        Dim loServiceClient As R_ProcessAndUploadServiceClient
        Dim loParam As New R_UploadData
        Dim loCmd As New R_UploadCommand

        Try
            lcUnitConfig = R_GetURLConfigName(poUploadParameter.ClassName)
            loServiceClient = R_GetServiceClient(Of IR_ProcessAndUploadService, R_ProcessAndUploadServiceClient)(e_ServiceClientType.RegularService, C_ServiceName, lcUnitConfig)

            llstBigData = New ArrayList

            If String.IsNullOrEmpty(poUploadParameter.FilePath) Then
                ' An empty path is recorded as error EFC003, and Exit Try skips the upload. The
                ' error is thrown below, before anything is sent.
                loEx.Add(R_ExternalException.R_GetClassError("EFC003", "", "", "[" & Trim(poUploadParameter.FilePath) & "]"))
                Exit Try
            End If

            ' The whole file is read into memory and then cut into CHUNK_SIZE slices, each paired
            ' with its zero-based index.
            lcRtn = R_Utility.GetByteFromFile(poUploadParameter.FilePath)
            llstBigData.AddRange(lcRtn.Slices(CHUNK_SIZE, False).Select(Function(x, i) Tuple.Create(i, x)).ToList)

            With loParam.Key
                .COMPANY_ID = poUploadParameter.COMPANY_ID
                .USER_ID = poUploadParameter.USER_ID
                .KEY_GUID = Guid.NewGuid().ToString("N")
            End With

            For Each litm As Tuple(Of Integer, Byte()) In llstBigData

                loParam.SEQ_NO = litm.Item1
                loParam.DATA = litm.Item2

                loServiceClient.Svc_R_UploadData(loParam)
            Next

            AddHandler loServiceClient.Svc_R_ProcessDataCompleted, AddressOf ProcessDataCompleted

            loCmd.Key = loParam.Key
            loCmd.UploadType = eUploadType.ProcessFile
            loCmd.ClassName = poUploadParameter.ClassName
            ' Passes the caller's file descriptor with the command, alongside the uploaded bytes.
            loCmd.File = poUploadParameter.File
            loCmd.UserParameters = poUploadParameter.UserParameters

            loServiceClient.Svc_R_ProcessDataAsync(loCmd, loParam.Key.KEY_GUID)

            If _BackgroundWorker IsNot Nothing Then
                _IsProcess = True
                _FinalStep = pnFinalStep
                _KeyGUID = loParam.Key.KEY_GUID
                _CompleteStatus = eStatusData.Uploaded
                If _ProgressBar IsNot Nothing Then
                    _ProgressBar.Maximum = 100
                End If
                If _Label IsNot Nothing Then
                    _Label.Text = "Processing Start...."
                End If
                With _BackgroundWorker
                    .WorkerReportsProgress = True
                    .WorkerSupportsCancellation = True
                    .RunWorkerAsync(loParam.Key)
                End With

            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

        Return loParam.Key.KEY_GUID

    End Function
    ''' <summary>
    ''' Call Manual Process
    ''' </summary>
    ''' <param name="poUploadParameter"></param>
    ''' <remarks></remarks>
    Public Sub R_AttachFile(ByVal poUploadParameter As R_UploadPar)
        Dim loEx As New R_Exception
        Dim lcUnitConfig As String
        Dim llstBigData As ArrayList
        Dim lcRtn As Byte()
        Dim loServiceClient As R_ProcessAndUploadServiceClient
        Dim loParam As New R_UploadData
        Dim loCmd As New R_UploadCommand

        Try
            lcUnitConfig = R_GetURLConfigName(poUploadParameter.ClassName)
            loServiceClient = R_GetServiceClient(Of IR_ProcessAndUploadService, R_ProcessAndUploadServiceClient)(e_ServiceClientType.RegularService, C_ServiceName, lcUnitConfig)

            ' One base key serves the whole attachment: file chunks are stored under it and object
            ' chunks under the key plus "_1".
            Dim lcMainKeyGuid As String = Guid.NewGuid().ToString("N").Trim

            ' At least one of a file path or a BigObject is required; otherwise EFC003 is recorded
            ' and nothing is sent.
            If String.IsNullOrEmpty(poUploadParameter.FilePath) AndAlso _
               poUploadParameter.BigObject Is Nothing Then
                loEx.Add(R_ExternalException.R_GetClassError("EFC003", "", "", "[" & Trim(poUploadParameter.FilePath) & "]"))
                Exit Try
            End If


            'Check AttachFile File
            If Not String.IsNullOrEmpty(poUploadParameter.FilePath) Then
                llstBigData = New ArrayList

                lcRtn = R_Utility.GetByteFromFile(poUploadParameter.FilePath)
                llstBigData.AddRange(lcRtn.Slices(CHUNK_SIZE, False).Select(Function(x, i) Tuple.Create(i, x)).ToList)

                With loParam.Key
                    .COMPANY_ID = poUploadParameter.COMPANY_ID
                    .USER_ID = poUploadParameter.USER_ID
                    .KEY_GUID = lcMainKeyGuid
                End With

                For Each litm As Tuple(Of Integer, Byte()) In llstBigData
                    loParam.SEQ_NO = litm.Item1
                    loParam.DATA = litm.Item2

                    loServiceClient.Svc_R_UploadData(loParam)
                Next
            End If
            'Check Big Object
            If poUploadParameter.BigObject IsNot Nothing Then

                With loParam.Key
                    .COMPANY_ID = poUploadParameter.COMPANY_ID
                    .USER_ID = poUploadParameter.USER_ID
                    ' The suffixed key keeps the serialized object's chunks apart from the file's
                    ' chunks, which use the same sequence numbers from 0.
                    .KEY_GUID = lcMainKeyGuid & "_1"
                End With

                llstBigData = New ArrayList

                ' This overload of Serialize returns a single byte array, which is then sliced the
                ' same way as a file.
                lcRtn = R_Utility.Serialize(poUploadParameter.BigObject)
                llstBigData.AddRange(lcRtn.Slices(CHUNK_SIZE, False).Select(Function(x, i) Tuple.Create(i, x)).ToList)
                For Each litm As Tuple(Of Integer, Byte()) In llstBigData
                    loParam.SEQ_NO = litm.Item1
                    loParam.DATA = litm.Item2

                    loServiceClient.Svc_R_UploadData(loParam)
                Next
            End If

            ' Restores the base key, because the object upload left the "_1" key on loParam.Key
            ' and the command must name the main upload.
            loParam.Key.KEY_GUID = lcMainKeyGuid
            loCmd.Key = loParam.Key
            loCmd.UploadType = eUploadType.Manual
            loCmd.ClassName = poUploadParameter.ClassName
            If String.IsNullOrEmpty(poUploadParameter.FilePath) Then
                ' An empty R_File is sent when only an object was attached.
                loCmd.File = New R_File
            Else
                loCmd.File = poUploadParameter.File
            End If

            loCmd.UserParameters = poUploadParameter.UserParameters
            ' A blocking call with no events and no worker; any failure surfaces as the exception
            ' thrown below.
            loServiceClient.Svc_R_ProcessData(loCmd)

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

    End Sub

    ''' <summary>
    ''' Handles the end of the async process call. On error it stops polling and raises ProcessError
    ''' with the key carried in UserState. On success it raises ProcessComplete only when no worker
    ''' exists, leaving the worker to report the outcome otherwise.
    ''' </summary>
    Private Sub ProcessDataCompleted(sender As Object, e As System.ComponentModel.AsyncCompletedEventArgs)
        Dim loEx As R_Exception
        If e.Error IsNot Nothing Then
            _IsProcess = False
            loEx = New R_Exception()
            loEx.Add(e.Error)
            RaiseEvent ProcessError(CStr(e.UserState), loEx)
        Else
            If _BackgroundWorker Is Nothing Then
                RaiseEvent ProcessComplete(CStr(e.UserState), eProcessResultMode.Synchronous)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Runs on the worker thread and repeatedly calls R_MonitoringProcess with the key, reporting
    ''' each result until lFinish is positive or _IsProcess is cleared elsewhere.
    ''' </summary>
    Private Sub _BackgroundWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles _BackgroundWorker.DoWork
        Dim loEx As New R_Exception
        Dim loMonitorParam As R_UploadAndProcessKey
        Dim loMonitoringResult As R_MonitoringReturn = New R_MonitoringReturn

        Try

            While _IsProcess
                loMonitorParam = CType(e.Argument, R_UploadAndProcessKey)
                loMonitoringResult = R_MonitoringProcess(loMonitorParam)
                ' The percentage is IStep / _FinalStep * 100; for example, step 3 of 4 gives 0.75
                ' * 100 = 75. With a _FinalStep of 0 the division is not finite and CInt throws,
                ' which ends the worker with an error.
                _BackgroundWorker.ReportProgress(CInt(loMonitoringResult.IStep / _FinalStep * 100), loMonitoringResult.ProcessStatus)
                If loMonitoringResult.lFinish > 0 Then
                    _IsProcess = False
                End If
            End While
            ' The last lFinish value is stored for RunWorkerCompleted, which chooses the event
            ' from it.
            _CompleteStatus = loMonitoringResult.lFinish
            If loMonitoringResult.IStep < _FinalStep Then
                ' Forces the bar to 100 when the server finished before reaching the expected
                ' final step.
                _BackgroundWorker.ReportProgress(100, loMonitoringResult.ProcessStatus)
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' An exception thrown here ends DoWork, and the worker passes it to RunWorkerCompleted as
        ' e.Error, which becomes ProcessError.
        loEx.ThrowExceptionIfErrors()

    End Sub

    Private Sub _BackgroundWorker_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles _BackgroundWorker.ProgressChanged
        Dim lcUserState As String
        Dim loEx As New R_Exception

        Try

            If _ProgressBar IsNot Nothing Then
                ' BackgroundWorker normally raises this event on the thread that started it; the
                ' InvokeRequired checks still marshal to the control's thread when that thread is
                ' different.
                If _ProgressBar.InvokeRequired Then
                    _ProgressBar.Invoke(Sub() _ProgressBar.Value1 = e.ProgressPercentage)
                    _ProgressBar.Invoke(Sub() _ProgressBar.Text = e.ProgressPercentage.ToString() + "%")
                Else
                    _ProgressBar.Value1 = e.ProgressPercentage
                    _ProgressBar.Text = e.ProgressPercentage.ToString() + "%"
                End If
            End If
            If _Label IsNot Nothing Then
                ' A missing status clears the label rather than showing stale text.
                If String.IsNullOrEmpty(e.UserState) Then
                    lcUserState = ""
                Else
                    lcUserState = e.UserState.ToString()
                End If
                If _Label.InvokeRequired Then
                    _Label.Invoke(Sub() _Label.Text = lcUserState)
                Else
                    _Label.Text = lcUserState
                End If
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()


    End Sub

    Private Sub _BackgroundWorker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles _BackgroundWorker.RunWorkerCompleted
        Dim loEx As New R_Exception
        Dim loExErr As R_Exception

        Try
            ' A cancelled run without an error raises no event.
            If e.Cancelled OrElse e.Error IsNot Nothing Then
                If e.Error IsNot Nothing Then
                    loExErr = New R_Exception()
                    loExErr.Add(e.Error)
                    RaiseEvent ProcessError(_KeyGUID, loExErr)
                End If
            Else
                ' Only the two final statuses raise ProcessComplete: Completed maps to Synchronous
                ' and CompletedWithError to Asynchronous. Any other value, including the initial
                ' Uploaded, raises nothing.
                Select Case _CompleteStatus
                    Case eStatusData.Completed
                        RaiseEvent ProcessComplete(_KeyGUID, eProcessResultMode.Synchronous)
                    Case eStatusData.CompletedWithError
                        RaiseEvent ProcessComplete(_KeyGUID, eProcessResultMode.Asynchronous)
                End Select
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

    End Sub

End Class
