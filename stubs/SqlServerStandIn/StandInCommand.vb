' Stands in for SQL Server: the command, its parameters and their collection. A command's text is a T-SQL
' batch that the stand-in's engine translates to SQLite; result sets come back as data table readers.
Imports System.Data.Common

''' <summary>A T-SQL batch run on a StandInConnection; @name parameters are bound as T-SQL variables.</summary>
Public Class StandInCommand
    Inherits DbCommand

#Region "Fields"
    Private ReadOnly moParameters As New StandInParameterCollection()
#End Region

#Region "Properties"
    Public Overrides Property CommandText As String
    ''' <summary>
    ''' Never read here, so a batch runs to its end, whereas SqlCommand gives up after this many
    ''' seconds.
    ''' </summary>
    Public Overrides Property CommandTimeout As Integer = 30
    ''' <summary>
    ''' Run ignores it, so with StoredProcedure a bare procedure name is not called as SqlCommand
    ''' would call it; only a batch such as EXEC name runs the procedure.
    ''' </summary>
    Public Overrides Property CommandType As CommandType = CommandType.Text
    Public Overrides Property DesignTimeVisible As Boolean
    Public Overrides Property UpdatedRowSource As UpdateRowSource
    Protected Overrides Property DbConnection As DbConnection
    Protected Overrides Property DbTransaction As DbTransaction

    Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
        Get
            Return moParameters
        End Get
    End Property
#End Region

#Region "Execution"
    ''' <summary>Runs the batch on the connection's engine with the parameters as variables.</summary>
    Private Function Run() As RunResult
        Dim loConn As StandInConnection = DirectCast(DbConnection, StandInConnection)
        Dim loValues As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        If loConn Is Nothing OrElse loConn.State <> ConnectionState.Open Then
            Throw New InvalidOperationException("The command needs an open connection.")
        End If
        For Each loParam As DbParameter In moParameters
            ' Only Value is handed on and Direction is never looked at, so output and return-value
            ' parameters get nothing back, unlike with SqlCommand.
            loValues(loParam.ParameterName) = loParam.Value
        Next
        Return loConn.moEngine.Execute(CommandText, loValues)
    End Function

    Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
        ' The behavior argument is ignored, and the reader holds only the batch's last result set,
        ' whereas SqlCommand returns each result set in turn.
        Return If(Run().Table, New DataTable()).CreateDataReader()
    End Function

    Public Overrides Function ExecuteNonQuery() As Integer
        Return Run().Rows
    End Function

    Public Overrides Function ExecuteScalar() As Object
        ' This reads the last result set, where SqlCommand's ExecuteScalar takes the first.
        Dim loTable As DataTable = Run().Table
        Return If(loTable Is Nothing OrElse loTable.Rows.Count = 0 OrElse loTable.Columns.Count = 0, Nothing, loTable.Rows(0)(0))
    End Function

    Protected Overrides Function CreateDbParameter() As DbParameter
        Return New StandInParameter()
    End Function

    Public Overrides Sub Cancel()
    End Sub

    Public Overrides Sub Prepare()
    End Sub
#End Region

End Class

''' <summary>A named value bound to an @variable of the batch.</summary>
Public Class StandInParameter
    Inherits DbParameter

    Public Overrides Property DbType As DbType = DbType.String
    Public Overrides Property Direction As ParameterDirection = ParameterDirection.Input
    Public Overrides Property IsNullable As Boolean
    Public Overrides Property ParameterName As String = ""
    Public Overrides Property Size As Integer
    Public Overrides Property SourceColumn As String = ""
    Public Overrides Property SourceColumnNullMapping As Boolean
    Public Overrides Property Value As Object

    Public Overrides Sub ResetDbType()
        DbType = DbType.String
    End Sub
End Class

''' <summary>The parameters of a StandInCommand, in a plain list.</summary>
Public Class StandInParameterCollection
    Inherits DbParameterCollection

    Private ReadOnly moList As New List(Of DbParameter)

    Public Overrides ReadOnly Property Count As Integer
        Get
            Return moList.Count
        End Get
    End Property

    Public Overrides ReadOnly Property SyncRoot As Object
        Get
            Return moList
        End Get
    End Property

    Public Overrides Function Add(value As Object) As Integer
        moList.Add(DirectCast(value, DbParameter))
        Return moList.Count - 1
    End Function

    Public Overrides Sub AddRange(values As Array)
        For Each loValue As Object In values
            Add(loValue)
        Next
    End Sub

    Public Overrides Sub Clear()
        moList.Clear()
    End Sub

    Public Overrides Function Contains(value As Object) As Boolean
        Return moList.Contains(TryCast(value, DbParameter))
    End Function

    Public Overloads Overrides Function Contains(value As String) As Boolean
        Return IndexOf(value) >= 0
    End Function

    Public Overrides Sub CopyTo(array As Array, index As Integer)
        DirectCast(moList, ICollection).CopyTo(array, index)
    End Sub

    Public Overrides Function GetEnumerator() As IEnumerator
        Return moList.GetEnumerator()
    End Function

    Protected Overloads Overrides Function GetParameter(index As Integer) As DbParameter
        Return moList(index)
    End Function

    Protected Overloads Overrides Function GetParameter(parameterName As String) As DbParameter
        Return moList(IndexOf(parameterName))
    End Function

    Public Overrides Function IndexOf(value As Object) As Integer
        Return moList.IndexOf(TryCast(value, DbParameter))
    End Function

    Public Overloads Overrides Function IndexOf(parameterName As String) As Integer
        Return moList.FindIndex(Function(x) String.Equals(x.ParameterName, parameterName, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Overrides Sub Insert(index As Integer, value As Object)
        moList.Insert(index, DirectCast(value, DbParameter))
    End Sub

    Public Overrides Sub Remove(value As Object)
        moList.Remove(TryCast(value, DbParameter))
    End Sub

    Public Overloads Overrides Sub RemoveAt(index As Integer)
        moList.RemoveAt(index)
    End Sub

    Public Overloads Overrides Sub RemoveAt(parameterName As String)
        moList.RemoveAt(IndexOf(parameterName))
    End Sub

    Protected Overloads Overrides Sub SetParameter(index As Integer, value As DbParameter)
        moList(index) = value
    End Sub

    Protected Overloads Overrides Sub SetParameter(parameterName As String, value As DbParameter)
        moList(IndexOf(parameterName)) = value
    End Sub
End Class
