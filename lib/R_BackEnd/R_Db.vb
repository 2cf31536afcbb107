Imports System.Configuration
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Reflection
Imports R_Common

''' <summary>
''' Database access of the business objects. Connections come from the configuration's
''' connection strings through the ADO.NET provider named by their providerName. GetConnection
''' returns the connection closed; the Sql* calls open it when needed (inside a TransactionScope
''' it then joins the ambient transaction) and leave it open unless told to close it.
''' </summary>
Public Class R_Db

    Private Const C_DefaultConnectionName As String = "R_DefaultConnectionString"

    ''' <summary>
    ''' A new connection for the named connection string; R_DefaultConnectionString when no name
    ''' or an empty name is given.
    ''' </summary>
    Public Function GetConnection(Optional ByVal pcConnectionName As String = "") As DbConnection
        Dim loSetting As ConnectionStringSettings = ConfigurationManager.ConnectionStrings(If(String.IsNullOrEmpty(pcConnectionName), C_DefaultConnectionName, pcConnectionName))
        Dim loConn As DbConnection = DbProviderFactories.GetFactory(If(String.IsNullOrEmpty(loSetting.ProviderName), "System.Data.SqlClient", loSetting.ProviderName)).CreateConnection()

        loConn.ConnectionString = loSetting.ConnectionString
        Return loConn
    End Function

    ''' <summary>
    ''' Runs a query and returns its rows. A scalar T (number, string, date, Boolean) takes the
    ''' first column of each row; any other T is created per row and gets each column in the
    ''' property of the same name (case-insensitive). NULL leaves a property at its default.
    ''' </summary>
    Public Function SqlExecObjectQuery(Of T)(ByVal pcQuery As String, ByVal poConn As DbConnection, ByVal plCloseConnection As Boolean) As List(Of T)
        Dim loEx As New R_Exception
        Dim loResult As New List(Of T)
        Dim loType As Type = GetType(T)
        Dim llScalar As Boolean = Type.GetTypeCode(loType) <> TypeCode.Object

        Try
            If poConn.State = ConnectionState.Closed Then
                poConn.Open()
            End If
            Using loCmd As DbCommand = poConn.CreateCommand()
                loCmd.CommandText = pcQuery
                Using loReader As DbDataReader = loCmd.ExecuteReader()
                    While loReader.Read()
                        If llScalar Then
                            loResult.Add(CType(_ConvertValue(loReader.GetValue(0), loType), T))
                        Else
                            Dim loItem As T = Activator.CreateInstance(Of T)()
                            For liColumn As Integer = 0 To loReader.FieldCount - 1
                                Dim loProperty As PropertyInfo = loType.GetProperty(loReader.GetName(liColumn), BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                                If loProperty IsNot Nothing AndAlso Not loReader.IsDBNull(liColumn) Then
                                    loProperty.SetValue(loItem, _ConvertValue(loReader.GetValue(liColumn), loProperty.PropertyType))
                                End If
                            Next
                            loResult.Add(loItem)
                        End If
                    End While
                End Using
            End Using
        Catch ex As Exception
            loEx.Add(ex)
        Finally
            If plCloseConnection Then
                poConn.Close()
            End If
        End Try

        loEx.ThrowExceptionIfErrors()
        Return loResult
    End Function

    ''' <summary>
    ''' Runs a statement and returns the number of rows it affected. piTimeout is the command
    ''' timeout in seconds (0: no limit).
    ''' </summary>
    Public Function SqlExecNonQuery(ByVal pcQuery As String, ByVal poConn As DbConnection, ByVal plCloseConnection As Boolean, Optional ByVal piTimeout As Integer = 30) As Integer
        Dim loEx As New R_Exception
        Dim liResult As Integer

        Try
            If poConn.State = ConnectionState.Closed Then
                poConn.Open()
            End If
            Using loCmd As DbCommand = poConn.CreateCommand()
                loCmd.CommandText = pcQuery
                loCmd.CommandTimeout = piTimeout
                liResult = loCmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            loEx.Add(ex)
        Finally
            If plCloseConnection Then
                poConn.Close()
            End If
        End Try

        loEx.ThrowExceptionIfErrors()
        Return liResult
    End Function

    ''' <summary>
    ''' Copies the list into the table (a #temp table of the same session too) with SqlBulkCopy,
    ''' each public property of T into the column of the same name.
    ''' </summary>
    Public Sub R_BulkInsert(Of T)(ByVal poConn As SqlConnection, ByVal pcTableName As String, ByVal poList As List(Of T))
        Dim loProperties As PropertyInfo() = GetType(T).GetProperties()
        Dim loTable As New DataTable()

        For Each loProperty As PropertyInfo In loProperties
            loTable.Columns.Add(loProperty.Name, If(Nullable.GetUnderlyingType(loProperty.PropertyType), loProperty.PropertyType))
        Next
        For Each loItem As T In poList
            loTable.Rows.Add(loProperties.Select(Function(x) If(x.GetValue(loItem), DBNull.Value)).ToArray())
        Next

        Using loBulkCopy As New SqlBulkCopy(poConn)
            loBulkCopy.DestinationTableName = pcTableName
            For Each loProperty As PropertyInfo In loProperties
                loBulkCopy.ColumnMappings.Add(loProperty.Name, loProperty.Name)
            Next
            loBulkCopy.WriteToServer(loTable)
        End Using
    End Sub

    Private Shared Function _ConvertValue(ByVal poValue As Object, ByVal poType As Type) As Object
        If poValue Is DBNull.Value Then
            Return Nothing
        End If
        Return Convert.ChangeType(poValue, If(Nullable.GetUnderlyingType(poType), poType), CultureInfo.InvariantCulture)
    End Function

End Class
