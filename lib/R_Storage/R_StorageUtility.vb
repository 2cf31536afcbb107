Imports System.Data.Common
Imports R_BackEnd
Imports R_Common
Imports R_StorageCommon

''' <summary>
''' Stores files with the business keys of the record they belong to. Local storage keeps them in the table
''' R_STORAGE of the database named by a connection string; cloud providers cannot be reached from here.
''' </summary>
Public NotInheritable Class R_StorageUtility

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Stores the file under a new storage id and returns that id. A cloud storage type is refused with an
    ''' error naming its provider; a failed insert (e.g. no user id) is thrown as an R_Exception.
    ''' </summary>
    Public Shared Function AddFile(ByVal poParameter As R_AddParameter, ByVal pcConnectionName As String) As R_SaveResult
        Dim loEx As New R_Exception
        Dim loResult As New R_SaveResult
        Dim loDb As New R_Db
        Dim loConn As DbConnection = Nothing
        Dim lcStorageId As String = Guid.NewGuid().ToString("N").ToUpperInvariant()

        Try
            If poParameter.StorageType <> R_EStorageType.LocalStorage Then
                Throw New Exception("Cloud storage " & poParameter.ProviderCloudStorage.ToString() & " cannot be reached; only local storage is available.")
            End If

            Dim loValues As Dictionary(Of String, Object)
            With poParameter.BusinessKeyParameter
                loValues = New Dictionary(Of String, Object) From {
                    {"CSTORAGE_ID", lcStorageId}, {"CCOMPANY_ID", .CCOMPANY_ID}, {"CDATA_TYPE", .CDATA_TYPE},
                    {"CKEY01", .CKEY01}, {"CKEY02", .CKEY02}, {"CKEY03", .CKEY03}, {"CKEY04", .CKEY04}, {"CKEY05", .CKEY05},
                    {"CKEY06", .CKEY06}, {"CKEY07", .CKEY07}, {"CKEY08", .CKEY08}, {"CKEY09", .CKEY09}, {"CKEY10", .CKEY10},
                    {"CFILE_NAME", poParameter.FileName}, {"CFILE_EXTENSION", poParameter.FileExtension},
                    {"OFILE", poParameter.UploadData}, {"CCREATE_BY", poParameter.UserId}}
            End With

            loConn = loDb.GetConnection(pcConnectionName)
            loConn.Open()
            Using loCmd As DbCommand = loConn.CreateCommand()
                loCmd.CommandText = String.Format("INSERT INTO R_STORAGE ({0}, DCREATE_DATE) VALUES (@{1}, GETDATE())",
                                                  String.Join(", ", loValues.Keys), String.Join(", @", loValues.Keys))
                For Each loPair In loValues
                    Dim loParam As DbParameter = loCmd.CreateParameter()
                    loParam.ParameterName = "@" & loPair.Key
                    loParam.Value = If(loPair.Value, DBNull.Value)
                    loCmd.Parameters.Add(loParam)
                Next
                loCmd.ExecuteNonQuery()
            End Using
            loResult.StorageId = lcStorageId
        Catch ex As Exception
            loEx.Add(ex)
        Finally
            If loConn IsNot Nothing Then
                loConn.Dispose()
            End If
        End Try

        loEx.ThrowExceptionIfErrors()
        Return loResult
    End Function

End Class
