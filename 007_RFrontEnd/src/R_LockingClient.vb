' Calls the remote locking service to lock or unlock a record and returns the outcome as an
' R_LockingResult instead of throwing. Each call gets a client from R_ServiceClientWrapper, calls
' the service, and turns both a refused request and any exception into a failed result carrying
' the collected R_Exception.
Imports R_Common
Imports System.ServiceModel
Public Class R_LockingClient
    ''' <summary>
    ''' This is a relative service path that the wrapper resolves into an endpoint.
    ''' </summary>
    Private Const C_ServiceName As String = "Helper/R_LockingService.svc"

    Public Shared Function R_Lock(poLockPar As R_LockPar) As R_LockingResult
        Dim loEx As New R_Exception()
        Dim loClient As R_LockingServiceClient

        ' The client is created outside the Try, so an error here reaches the caller as an
        ' exception, not as a failed result.
        loClient = R_ServiceClientWrapper.R_GetServiceClient(Of IR_LockingService, R_LockingServiceClient)(e_ServiceClientType.RegularService, C_ServiceName)

        ' The result starts as failed and becomes successful only when the service reports success
        ' and nothing was caught.
        Dim loRtn As New R_LockingResult With {.IsSuccess = False}

        Try
            Dim loResult As R_StructureLockResult
            loResult = loClient.Svc_R_Lock(poLockPar)

            If loResult.IsSuccess = False Then
                ' A refused lock is reported under code "01" with the name of the current lock
                ' holder.
                loEx.Add("01", "Locking by " + loResult.LockBy.Trim())
                Exit Try
            End If

            loRtn.IsSuccess = True
        Catch ex As FaultException(Of R_Common.R_ServiceExceptions)
            Dim loServiceException As FaultException(Of R_Common.R_ServiceExceptions)
            loServiceException = ex
            loEx.ErrorList.AddRange(loServiceException.Detail.Exceptions)

        Catch ex As FaultException
            Dim loServiceException As FaultException
            loServiceException = ex
            loEx.Add(loServiceException)
        Catch ex As Exception
            loEx.Add(ex)
        Finally
            ' Any collected error forces failure and attaches the exception list for the caller to
            ' display.
            If loEx.Haserror Then
                loRtn.IsSuccess = False
                loRtn.Exception = loEx
            End If
        End Try

        Return loRtn
    End Function

    Public Shared Function R_Unlock(poUnlockPar As R_UnlockPar) As R_LockingResult
        Dim loEx As New R_Exception()
        Dim loClient As R_LockingServiceClient

        loClient = R_ServiceClientWrapper.R_GetServiceClient(Of IR_LockingService, R_LockingServiceClient)(e_ServiceClientType.RegularService, C_ServiceName)
        Dim loRtn As New R_LockingResult With {.IsSuccess = False}

        Try
            Dim loResult As R_StructureLockResult
            loResult = loClient.Svc_R_Unlock(poUnlockPar)

            If loResult.IsSuccess = False Then
                ' A refused unlock reports the service's own message under code "01".
                loEx.Add("01", loResult.Message.Trim())
                Exit Try
            End If

            loRtn.IsSuccess = True
        Catch ex As FaultException(Of R_Common.R_ServiceExceptions)
            Dim loServiceException As FaultException(Of R_Common.R_ServiceExceptions)
            loServiceException = ex
            loEx.ErrorList.AddRange(loServiceException.Detail.Exceptions)

        Catch ex As FaultException
            Dim loServiceException As FaultException
            loServiceException = ex
            loEx.Add(loServiceException)
        Catch ex As Exception
            loEx.Add(ex)
        Finally
            If loEx.Haserror Then
                loRtn.IsSuccess = False
                loRtn.Exception = loEx
            End If
        End Try

        Return loRtn
    End Function

End Class
