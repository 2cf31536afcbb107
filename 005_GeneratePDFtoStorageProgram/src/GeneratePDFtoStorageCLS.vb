' Reads e-form transaction data for report building through stored procedures on the report
' connection, and saves a generated file to storage, writing the returned storage id back.
' getParam supplies the list of entries as EngineParameterDTO rows; getReport, getSubReport and
' getSubReport2 each take one such entry and fetch its detail, worklist and approval rows using
' the same five keys; saveStorage uploads that entry's file. Each method gathers any exception
' into an R_Exception, logs it, closes and disposes its connection in Finally, and only then calls
' ThrowExceptionIfErrors.
Imports GeneratePDFtoStorageCommon
Imports R_Common
Imports R_BackEnd
Imports R_Storage
Imports R_StorageCommon
Public Class GeneratePDFtoStorageCLS

    ''' <summary>
    ''' Doubles each single quote so a value stays inside the N'...' literal it is placed in; for
    ''' example O'Neil becomes O''Neil. Nothing is returned as Nothing, which String.Format renders
    ''' as an empty string, giving N''.
    ''' </summary>
    Private Shared Function EscapeSql(pcValue As String) As String
        If pcValue Is Nothing Then Return Nothing
        Return pcValue.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Runs the transaction detail procedure and maps each returned row onto EngineResultDTO. The
    ''' arguments go in the order property, reference, transaction code, user, language, and that
    ''' order must match the procedure's parameters.
    ''' </summary>
    Public Function getReport(poParam As EngineParameterDTO) As List(Of EngineResultDTO)

        Dim loDb As R_Db
        Dim loEx As R_Exception
        Dim lcQuery As String
        Dim loConn As System.Data.Common.DbConnection
        Dim loRtn As New List(Of EngineResultDTO)

        loDb = New R_Db()
        loEx = New R_Exception

        Try
            With poParam
                ' The connection is looked up by its configuration name. If this call throws,
                ' loConn stays Nothing, and the Finally block checks for that.
                loConn = loDb.GetConnection("R_ReportConnectionString")

                lcQuery = String.Format(" EXEC RSP_BP_GET_EFORM_TRANSACTION_DETAIL N'{0}',N'{1}',N'{2}',N'{3}',N'{4}'",
                                                        EscapeSql(.CPROPERTY_ID), EscapeSql(.CREFERENCE_NO), EscapeSql(.CTRANSACTION_CODE), EscapeSql(.CUSER_ID), EscapeSql(.CLANG_ID))

                loRtn = loDb.SqlExecObjectQuery(Of EngineResultDTO)(lcQuery, loConn, False)

                ' The query text is logged only after the call succeeds. On failure, only the
                ' exception is logged.
                Logger.Log.Info(lcQuery)
            End With

        Catch ex As Exception
            loEx.Add(ex)
            Logger.Log.Error(ex)
        Finally
            ' The connection is closed only if it is still open, then disposed in every case, so a
            ' failed query does not leave a connection behind.
            If loConn IsNot Nothing Then
                If loConn.State <> ConnectionState.Closed Then
                    loConn.Close()
                End If

                loConn.Dispose()
                loConn = Nothing
            End If
        End Try

        ' Errors are raised here, after the connection has been released, rather than inside the
        ' Catch.
        loEx.ThrowExceptionIfErrors()

        Return loRtn

    End Function

    ''' <summary>
    ''' Same keys and argument order as getReport, but calls the worklist procedure and maps its
    ''' rows onto SubEngineResultDTO.
    ''' </summary>
    Public Function getSubReport(poParam As EngineParameterDTO) As List(Of SubEngineResultDTO)

        Dim loDb As R_Db
        Dim loEx As R_Exception
        Dim lcQuery As String
        Dim loConn As System.Data.Common.DbConnection
        Dim loRtn As New List(Of SubEngineResultDTO)

        loDb = New R_Db()
        loEx = New R_Exception

        Try
            With poParam
                loConn = loDb.GetConnection("R_ReportConnectionString")

                lcQuery = String.Format(" EXEC RSP_BP_GET_EFORM_TRX_WORKLIST N'{0}',N'{1}',N'{2}',N'{3}',N'{4}'",
                                                        EscapeSql(.CPROPERTY_ID), EscapeSql(.CREFERENCE_NO), EscapeSql(.CTRANSACTION_CODE), EscapeSql(.CUSER_ID), EscapeSql(.CLANG_ID))

                loRtn = loDb.SqlExecObjectQuery(Of SubEngineResultDTO)(lcQuery, loConn, False)

                Logger.Log.Info(lcQuery)
            End With

        Catch ex As Exception
            loEx.Add(ex)
            Logger.Log.Error(ex)
        Finally
            If loConn IsNot Nothing Then
                If loConn.State <> ConnectionState.Closed Then
                    loConn.Close()
                End If

                loConn.Dispose()
                loConn = Nothing
            End If
        End Try

        loEx.ThrowExceptionIfErrors()

        Return loRtn

    End Function

    ''' <summary>
    ''' Same keys and argument order as getSubReport, but calls the approval list procedure. Its
    ''' rows share the SubEngineResultDTO shape.
    ''' </summary>
    Public Function getSubReport2(poParam As EngineParameterDTO) As List(Of SubEngineResultDTO)

        Dim loDb As R_Db
        Dim loEx As R_Exception
        Dim lcQuery As String
        Dim loConn As System.Data.Common.DbConnection
        Dim loRtn As New List(Of SubEngineResultDTO)

        loDb = New R_Db()
        loEx = New R_Exception

        Try
            With poParam
                loConn = loDb.GetConnection("R_ReportConnectionString")

                lcQuery = String.Format(" EXEC RSP_BP_GET_EFORM_TRX_APPR_LIST N'{0}',N'{1}',N'{2}',N'{3}',N'{4}'",
                                                        EscapeSql(.CPROPERTY_ID), EscapeSql(.CREFERENCE_NO), EscapeSql(.CTRANSACTION_CODE), EscapeSql(.CUSER_ID), EscapeSql(.CLANG_ID))

                loRtn = loDb.SqlExecObjectQuery(Of SubEngineResultDTO)(lcQuery, loConn, False)

                Logger.Log.Info(lcQuery)
            End With

        Catch ex As Exception
            loEx.Add(ex)
            Logger.Log.Error(ex)
        Finally
            If loConn IsNot Nothing Then
                If loConn.State <> ConnectionState.Closed Then
                    loConn.Close()
                End If

                loConn.Dispose()
                loConn = Nothing
            End If
        End Try

        loEx.ThrowExceptionIfErrors()

        Return loRtn

    End Function

    ''' <summary>
    ''' Takes no input. Each row returned by the storage list procedure becomes one
    ''' EngineParameterDTO, which is the parameter object the report methods and saveStorage take.
    ''' </summary>
    Public Function getParam() As List(Of EngineParameterDTO)

        Dim loDb As R_Db
        Dim loEx As R_Exception
        Dim lcQuery As String
        Dim loConn As System.Data.Common.DbConnection
        Dim loRtn As New List(Of EngineParameterDTO)
        loDb = New R_Db()
        loEx = New R_Exception

        Try
            loConn = loDb.GetConnection("R_ReportConnectionString")

            ' The text contains no placeholders, so String.Format returns it unchanged.
            lcQuery = String.Format(" EXEC RSP_BP_GET_EFORM_STORAGE_LIST ")

            loRtn = loDb.SqlExecObjectQuery(Of EngineParameterDTO)(lcQuery, loConn, False)

            Logger.Log.Info(lcQuery)

        Catch ex As Exception
            loEx.Add(ex)
            Logger.Log.Error(ex)
        Finally
            If loConn IsNot Nothing Then
                If loConn.State <> ConnectionState.Closed Then
                    loConn.Close()
                End If

                loConn.Dispose()
                loConn = Nothing
            End If
        End Try

        loEx.ThrowExceptionIfErrors()

        Return loRtn

    End Function

    ''' <summary>
    ''' Uploads OFILE under a business key made of the company, data type BPT_TRANSACTION_HD and the
    ''' property, reference and transaction code. It then records the returned StorageId against the
    ''' same e-form through an update procedure.
    ''' </summary>
    Public Sub saveStorage(poParam As EngineParameterDTO)
        Dim leProvider As R_EProviderForCloudStorage
        Dim lcQuery As String
        Dim loConn As System.Data.Common.DbConnection
        Dim loEx As New R_Exception
        Dim loDb As New R_Db

        loConn = loDb.GetConnection("")
        Dim lcIsCloud As String = ""
        Dim lcProvider As String = ""
        With poParam
            Try
                ' Required joins an ambient transaction if there is one and otherwise starts a new
                ' one. Because of the Using block, leaving it without reaching Complete rolls the
                ' scope back.
                Using loTr As New Transactions.TransactionScope(Transactions.TransactionScopeOption.Required)
                    Dim leStorageType As R_EStorageType

                    If lcIsCloud.Trim().Equals("1") Then
                        leStorageType = R_EStorageType.CloudStorage
                        If lcProvider.ToLower().Trim().Equals("azure") Then
                            leProvider = R_EProviderForCloudStorage.Azure
                        ElseIf lcProvider.ToLower().Trim().Equals("google") Then
                            leProvider = R_EProviderForCloudStorage.Google
                        Else
                            Throw New Exception(R_Utility.R_GetMessage(GetType(Resources_Dummy_Class), "ErrorStorageProvider", Nothing, "GeneratePDFtoStorageFrontResources_msgrsc"))
                        End If
                    Else
                        leStorageType = R_EStorageType.LocalStorage

                    End If

                    ' The storage type and provider chosen above are passed to the storage utility
                    ' together with the user and file details.
                    Dim loStorage As New R_AddParameter()
                    With loStorage
                        .UserId = poParam.CUSER_ID
                        .StorageType = leStorageType
                        .ProviderCloudStorage = leProvider
                        ' Only the first three keys identify the transaction. Keys 04 to 10 are
                        ' set to empty strings.
                        With .BusinessKeyParameter
                            .CCOMPANY_ID = poParam.CCOMPANY_ID
                            .CDATA_TYPE = "BPT_TRANSACTION_HD"
                            .CKEY01 = poParam.CPROPERTY_ID
                            .CKEY02 = poParam.CREFERENCE_NO
                            .CKEY03 = poParam.CTRANSACTION_CODE
                            .CKEY04 = ""
                            .CKEY05 = ""
                            .CKEY06 = ""
                            .CKEY07 = ""
                            .CKEY08 = ""
                            .CKEY09 = ""
                            .CKEY10 = ""
                        End With
                        .UploadData = poParam.OFILE
                        .FileName = poParam.CFILE_NAME
                        .FileExtension = poParam.CFILE_EXT
                    End With

                    ' The file is added through the storage connection name, not the report
                    ' connection used by the read methods.
                    Dim loStorageResult As R_SaveResult = R_Storage.R_StorageUtility.AddFile(loStorage, "R_StorageConnectionString")

                    ' A Nothing, empty or whitespace-only StorageId counts as a failed upload and
                    ' goes to the Throw below, so Complete is never reached.
                    If Not String.IsNullOrWhiteSpace(loStorageResult.StorageId) Then


                        ' Argument order here is property, transaction code, reference, storage
                        ' id, user. Reference and transaction code swap places compared with the
                        ' read procedures, so the order must follow this procedure's parameters.
                        lcQuery = String.Format("EXEC RSP_BP_UPDATE_EFORM_STORAGE N'{0}',N'{1}',N'{2}',N'{3}',N'{4}'", EscapeSql(.CPROPERTY_ID), EscapeSql(.CTRANSACTION_CODE), EscapeSql(.CREFERENCE_NO), EscapeSql(loStorageResult.StorageId), EscapeSql(.CUSER_ID))
                        Try
                            ' A failed update is rethrown, so Complete below is skipped and the
                            ' scope rolls back. The error is raised at ThrowExceptionIfErrors.
                            loDb.SqlExecNonQuery(lcQuery, loConn, False, 0)

                        Catch ex As Exception
                            Throw
                        End Try

                    Else
                        Throw New Exception("Storage Id not found")
                    End If

                    ' Marks the scope as successful. The commit happens when the Using block
                    ' disposes it.
                    loTr.Complete()
                End Using

            Catch ex As Exception
                loEx.Add(ex)
                ' Only the message is logged here, while the other methods log the whole exception
                ' object.
                Logger.Log.Error(ex.Message)
            Finally
                If loConn IsNot Nothing Then
                    If loConn.State <> ConnectionState.Closed Then
                        loConn.Close()
                    End If
                    loConn.Dispose()
                    loConn = Nothing
                End If
            End Try
            ' Runs after the Finally block, so the connection is already disposed when any
            ' collected error is raised.
            loEx.ThrowExceptionIfErrors()
        End With
    End Sub

End Class
