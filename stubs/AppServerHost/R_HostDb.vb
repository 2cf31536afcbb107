' Stand-in for the company's application server: its database access for the framework services, parameterized
' T-SQL on the connection string R_DefaultConnectionString (the SQL Server stand-in here, SQL Server there).
Imports System.Data.Common
Imports R_BackEnd

''' <summary>
''' Runs one statement with its values bound as @p0, @p1, ... in the order given (Nothing as NULL).
''' </summary>
Public Module R_HostDb

    ''' <summary>The rows of a query.</summary>
    Public Function R_Query(ByVal pcSql As String, ByVal ParamArray paValues() As Object) As DataTable
        Dim loTable As New DataTable()
        Using loConn As DbConnection = New R_Db().GetConnection()
            loConn.Open()
            Using loCmd As DbCommand = _Command(loConn, pcSql, paValues), loReader As DbDataReader = loCmd.ExecuteReader()
                loTable.Load(loReader)
            End Using
        End Using
        Return loTable
    End Function

    ''' <summary>Runs a statement; the number of rows it changed.</summary>
    Public Function R_Execute(ByVal pcSql As String, ByVal ParamArray paValues() As Object) As Integer
        Using loConn As DbConnection = New R_Db().GetConnection()
            loConn.Open()
            Using loCmd As DbCommand = _Command(loConn, pcSql, paValues)
                Return loCmd.ExecuteNonQuery()
            End Using
        End Using
    End Function

    Private Function _Command(ByVal poConn As DbConnection, ByVal pcSql As String, ByVal paValues() As Object) As DbCommand
        Dim loCmd As DbCommand = poConn.CreateCommand()
        loCmd.CommandText = pcSql
        For liIndex As Integer = 0 To paValues.Length - 1
            Dim loParam As DbParameter = loCmd.CreateParameter()
            loParam.ParameterName = "@p" & liIndex
            loParam.Value = If(paValues(liIndex), DBNull.Value)
            loCmd.Parameters.Add(loParam)
        Next
        Return loCmd
    End Function

End Module
