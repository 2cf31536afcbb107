' Uploads an email's attachment and embedded files to a remote email engine service in numbered
' chunks, then sends one command that refers to the uploaded files and returns the service's
' reply. R_SaveEmail sets the order: each file is streamed through Svc_R_EmailEngineLoadData under
' its own key before Svc_R_EmailEngineProcessData is called, so the command names only files
' already sent. R_EmailEngineServiceClient is the WCF proxy that forwards both calls over its
' channel. Errors from any step are gathered in one R_Exception and raised after the Try block.
Imports System.ServiceModel
Imports R_Common
Imports HelperStreamExtensionLibrary

Public Class R_EmailEngineClient


#Region "Version History"
    '2021/07/21 (+) add csmtp type into front par and back par(TKT-2021061600060)
    '2021/10/14 : PERFORMANCE EMAIL UPDATED
#End Region

    ''' <summary>
    ''' Relative service path handed to the wrapper that builds the service client.
    ''' </summary>
    Private Const C_ServiceName As String = "Helper/R_EmailEngineService.svc"
    ''' <summary>
    ''' Chunk size passed to Slices, 204,800 bytes (200 × 1024).
    ''' </summary>
    Const CHUNK_SIZE As Integer = 204800

    ''' <summary>
    ''' Null Attachments or Embeddeds lists are skipped. An item with an empty path records error
    ''' EFC003 and leaves the Try, so no command is sent, and files uploaded before it are not
    ''' referenced by any command.
    ''' </summary>
    Public Function R_SaveEmail(poEmailPar As R_EmailEngineFrontPar) As String
        ' Collects both validation errors and caught exceptions so they are raised together once,
        ' after the Try block.
        Dim loEx As R_Exception = New R_Exception()
        Dim loEmailServiceClient As R_EmailEngineServiceClient = R_ServiceClientWrapper.R_GetServiceClient(Of IR_EmailEngineService, R_EmailEngineServiceClient)(e_ServiceClientType.RegularService,
                                                                                                                                                                   C_ServiceName)
        Dim loDataPar As R_EmailEngineDataPar = New R_EmailEngineDataPar()
        Dim loCmdPar As R_EmailEngineCommandPar = New R_EmailEngineCommandPar()
        ' File references built during upload and later passed in the command.
        Dim llstFile As List(Of R_EmailEngineBackFile) = New List(Of R_EmailEngineBackFile)()
        Dim llstEmbedded As List(Of R_EmailEngineBackFile) = New List(Of R_EmailEngineBackFile)()
        Dim lcRtn As String

        Try
            Dim lbArrData As Byte() = Nothing
            ' Holds the (index, bytes) tuples of the current file only; it is cleared before each
            ' file.
            Dim llstChunk As ArrayList = New ArrayList

            If poEmailPar.Attachments IsNot Nothing Then
                For Each loItem In poEmailPar.Attachments

                    If String.IsNullOrEmpty(loItem.FilePath) Then
                        loEx.Add(R_ExternalException.R_GetClassError("EFC003", "", "", "[" & If(loItem.FilePath, "").Trim() & "]"))
                        Exit Try
                    Else
                        lbArrData = R_Utility.GetByteFromFile(loItem.FilePath)
                    End If

                    With loDataPar.Key
                        .COMPANY_ID = poEmailPar.COMPANY_ID
                        .USER_ID = poEmailPar.USER_ID
                        ' A fresh GUID for each file gives every upload its own key alongside
                        ' company and user, so chunks of different files are not stored under the
                        ' same key.
                        .KEY_GUID = Guid.NewGuid().ToString("N")
                    End With

                    '' Send data
                    llstChunk.Clear()
                    ' Select with an index pairs each slice with its zero-based position, so three
                    ' slices get SEQ_NO 0, 1 and 2.
                    For Each lvData In lbArrData.Slices(CHUNK_SIZE, False).Select(Function(x, i) System.Tuple.Create(i, x))
                        llstChunk.Add(lvData)
                    Next

                    ' Chunks are sent one call at a time in index order, reusing the same
                    ' loDataPar for every call.
                    For Each loTple As Tuple(Of Integer, Byte()) In llstChunk
                        loDataPar.SEQ_NO = loTple.Item1
                        loDataPar.DATA = loTple.Item2
                        loEmailServiceClient.Svc_R_EmailEngineLoadData(loDataPar)
                    Next

                    ' Records the key the chunks were sent under, together with the file's id,
                    ' name and extension, so the command can refer to the uploaded file.
                    llstFile.Add(New R_EmailEngineBackFile() With
                                    {.Key = loDataPar.Key,
                                     .FileId = loItem.FileId,
                                     .FileName = loItem.FileName,
                                     .FileExtension = loItem.FileExtension})
                Next
            End If

            If poEmailPar.Embeddeds IsNot Nothing Then
                ' Embedded files take the same upload path as attachments, but their references go
                ' into the separate Embeddeds list.
                For Each loItem In poEmailPar.Embeddeds

                    If String.IsNullOrEmpty(loItem.FilePath) Then
                        loEx.Add(R_ExternalException.R_GetClassError("EFC003", "", "", "[" & If(loItem.FilePath, "").Trim() & "]"))
                        Exit Try
                    Else
                        lbArrData = R_Utility.GetByteFromFile(loItem.FilePath)
                    End If

                    With loDataPar.Key
                        .COMPANY_ID = poEmailPar.COMPANY_ID
                        .USER_ID = poEmailPar.USER_ID
                        .KEY_GUID = Guid.NewGuid().ToString("N")
                    End With

                    '' Send data
                    llstChunk.Clear()
                    For Each lvData In lbArrData.Slices(CHUNK_SIZE, False).Select(Function(x, i) System.Tuple.Create(i, x))
                        llstChunk.Add(lvData)
                    Next

                    For Each loTple As Tuple(Of Integer, Byte()) In llstChunk
                        loDataPar.SEQ_NO = loTple.Item1
                        loDataPar.DATA = loTple.Item2
                        loEmailServiceClient.Svc_R_EmailEngineLoadData(loDataPar)
                    Next

                    llstEmbedded.Add(New R_EmailEngineBackFile() With
                                     {.Key = loDataPar.Key,
                                      .FileId = loItem.FileId,
                                      .FileName = loItem.FileName,
                                      .FileExtension = loItem.FileExtension})
                Next
            End If

            '' SendData Command
            loCmdPar.COMPANY_ID = poEmailPar.COMPANY_ID
            ' The command carries the same company and user as the data keys, plus the program,
            ' message and SMTP type.
            loCmdPar.PROGRAM_ID = poEmailPar.PROGRAM_ID
            loCmdPar.USER_ID = poEmailPar.USER_ID
            loCmdPar.Message = poEmailPar.Message
            loCmdPar.Attachments = llstFile
            loCmdPar.Embeddeds = llstEmbedded
            loCmdPar.CSMTP_TYPE_ID = poEmailPar.CSMTP_TYPE_ID

            ' lcRtn is assigned only here, so any earlier exit leaves it Nothing.
            lcRtn = loEmailServiceClient.Svc_R_EmailEngineProcessData(loCmdPar)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' Raises what was collected; a run with no errors falls through to return the service
        ' reply.
        loEx.ThrowExceptionIfErrors()

        Return lcRtn
    End Function
End Class

''' <summary>
''' Each operation forwards its argument unchanged to Channel, the channel that ClientBase opens
''' from its binding and endpoint.
''' </summary>
Public Class R_EmailEngineServiceClient
    Inherits ClientBase(Of IR_EmailEngineService)

    Implements IR_EmailEngineService

#Region "Constructor"
    ''' <summary>
    ''' Each constructor passes its arguments straight to the matching ClientBase constructor,
    ''' choosing either a configured endpoint name or an explicit binding and address.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal endpointConfigurationName As String)
        MyBase.New(endpointConfigurationName)
    End Sub
    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub
    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub
    Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(binding, remoteAddress)
    End Sub
#End Region

#Region " R_EmailEngineServiceClient "
    Public Sub Svc_R_EmailEngineLoadData(poData As R_EmailEngineDataPar) Implements IR_EmailEngineService.Svc_R_EmailEngineLoadData
        Channel.Svc_R_EmailEngineLoadData(poData)
    End Sub

    Public Function Svc_R_EmailEngineProcessData(podata As R_EmailEngineCommandPar) As String Implements IR_EmailEngineService.Svc_R_EmailEngineProcessData
        Return Channel.Svc_R_EmailEngineProcessData(podata)
    End Function

#End Region
End Class
