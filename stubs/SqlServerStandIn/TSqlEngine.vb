' Stands in for SQL Server: reads the T-SQL subset the project sends (queries, DML, CREATE TABLE, #temp tables,
' stored procedures with DECLARE / SET / SELECT @v = / IF / BEGIN..END / RETURN, inline table-valued
' functions) and runs it on SQLite, translating the SQL Server dialect on the way.
Imports System.Globalization
Imports Mono.Data.Sqlite

#Region "Model"
''' <summary>One T-SQL token. Kind: W word, S string literal, N number, V @variable, Q quoted name, P punctuation.</summary>
Friend Class Tok
    Public Kind As Char
    Public Text As String

    Public Sub New(pcKind As Char, pcText As String)
        Kind = pcKind
        Text = pcText
    End Sub

    ''' <summary>True when the token is the word pcWord, in any case.</summary>
    Public Function IsWord(pcWord As String) As Boolean
        Return Kind = "W"c AndAlso String.Equals(Text, pcWord, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>The token written for SQLite.</summary>
    Public Function ToSql() As String
        Return If(Kind = "S"c, "'" & Text.Replace("'", "''") & "'", Text)
    End Function
End Class

''' <summary>A parsed statement: SIMPLE (Toks), BLOCK (Body), IF (Toks = condition, ThenPart, ElsePart).</summary>
Friend Class Stmt
    Public Kind As String = "SIMPLE"
    Public Toks As List(Of Tok)
    Public Body As New List(Of Stmt)
    Public ThenPart As Stmt
    Public ElsePart As Stmt
End Class

''' <summary>A T-SQL variable or routine parameter with its declared type.</summary>
Friend Class Variable
    Public Name As String
    Public TypeName As String
    Public Value As Object = DBNull.Value
    Public DefaultToks As List(Of Tok)
End Class

''' <summary>A stored procedure (Body) or inline table-valued function (Query).</summary>
Friend Class Routine
    Public Name As String
    Public Params As New List(Of Variable)
    Public Body As List(Of Stmt)
    Public Query As List(Of Tok)
End Class

''' <summary>What a batch gives back: the last result set and the rows its INSERT/UPDATE/DELETE touched (-1 for none).</summary>
Friend Class RunResult
    Public Table As DataTable
    Public Rows As Integer = -1
End Class

''' <summary>SQL Server's '+': concatenation when both sides are strings, otherwise addition; NULL gives NULL.</summary>
<SqliteFunction(Name:="TSQL_PLUS", Arguments:=2, FuncType:=FunctionType.Scalar)>
Friend Class TSqlPlusFunction
    Inherits SqliteFunction

    Public Overrides Function Invoke(args() As Object) As Object
        If IsDBNull(args(0)) OrElse IsDBNull(args(1)) Then Return DBNull.Value
        If TypeOf args(0) Is String AndAlso TypeOf args(1) Is String Then Return CStr(args(0)) & CStr(args(1))
        ' SQL Server would convert a text operand to the other side's numeric type. Here, text
        ' holding a dot makes the sum a Double, so '1.5' + 1 gives 2.5 where SQL Server fails to
        ' convert '1.5' to int. A datetime, stored as text, plus a number fails to convert instead
        ' of adding days.
        If TypeOf args(0) Is Double OrElse TypeOf args(1) Is Double OrElse args.Any(Function(x) TypeOf x Is String AndAlso CStr(x).Contains(".")) Then
            Return Convert.ToDouble(args(0), CultureInfo.InvariantCulture) + Convert.ToDouble(args(1), CultureInfo.InvariantCulture)
        End If
        ' Integers add as Int64 without SQL Server's int overflow check, so 2147483647 + 1 gives
        ' 2147483648 here.
        Return Convert.ToInt64(args(0), CultureInfo.InvariantCulture) + Convert.ToInt64(args(1), CultureInfo.InvariantCulture)
    End Function
End Class
#End Region

''' <summary>Runs T-SQL batches of one session on a SQLite connection.</summary>
Friend Class TSqlEngine

#Region "Fields"
    Private Shared ReadOnly goInv As CultureInfo = CultureInfo.InvariantCulture
    ''' <summary>
    ''' WHILE, PRINT, RAISERROR and THROW, which SQL Server takes as statements, are not listed, so
    ''' they never begin a statement here.
    ''' </summary>
    Private Shared ReadOnly gaStarts As New HashSet(Of String)(Split("SELECT INSERT UPDATE DELETE SET DECLARE IF ELSE BEGIN END RETURN EXEC EXECUTE CREATE ALTER DROP TRUNCATE"), StringComparer.OrdinalIgnoreCase)
    Private Shared ReadOnly gaKeywords As New HashSet(Of String)(Split("SELECT FROM WHERE AND OR NOT AS ON JOIN INNER LEFT RIGHT OUTER CROSS FULL CASE WHEN THEN ELSE END IS IN LIKE BETWEEN EXISTS DISTINCT UNION ALL ORDER BY GROUP HAVING ASC DESC SET VALUES INTO INSERT UPDATE DELETE LIMIT TOP COLLATE ESCAPE WITH INTERSECT EXCEPT"), StringComparer.OrdinalIgnoreCase)
    Private Shared ReadOnly gaCharTypes As New HashSet(Of String)(Split("CHAR VARCHAR NCHAR NVARCHAR TEXT NTEXT"), StringComparer.OrdinalIgnoreCase)
    Private ReadOnly moConn As SqliteConnection
    Private ReadOnly moRoutines As New Dictionary(Of String, Routine)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly moFunctions As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
#End Region

    ''' <summary>Prepares the routine table (texts of procedures and functions) of the database.</summary>
    Public Sub New(poConn As SqliteConnection)
        moConn = poConn
        RunSqlite("CREATE TABLE IF NOT EXISTS ROUTINES__ (NAME TEXT PRIMARY KEY COLLATE NOCASE, KIND TEXT, BODY TEXT)", Nothing, False)
        For Each loRow As DataRow In DirectCast(RunSqlite("SELECT NAME FROM ROUTINES__ WHERE KIND = 'FUNCTION'", Nothing, True), DataTable).Rows
            moFunctions.Add(CStr(loRow(0)))
        Next
    End Sub

#Region "Batches"
    ''' <summary>Runs one batch; poParams are the caller's parameters, seen as variables.</summary>
    Public Function Execute(pcBatch As String, poParams As Dictionary(Of String, Object)) As RunResult
        Dim loResult As New RunResult
        Dim laToks As List(Of Tok) = Tokenize(pcBatch)
        Dim loScope As New Dictionary(Of String, Variable)(StringComparer.OrdinalIgnoreCase)
        Dim lnPos As Integer = 0

        For Each loPair In poParams
            Dim lcName As String = If(loPair.Key.StartsWith("@"), loPair.Key, "@" & loPair.Key)
            loScope(lcName) = New Variable With {.Name = lcName, .Value = ToSqlite(loPair.Value)}
        Next
        If laToks.Count > 1 AndAlso (laToks(0).IsWord("CREATE") OrElse laToks(0).IsWord("ALTER")) AndAlso
           (laToks(1).IsWord("PROC") OrElse laToks(1).IsWord("PROCEDURE") OrElse laToks(1).IsWord("FUNCTION")) Then
            ' A routine is kept as text and parsed when it is first called.
            Dim lcKind As String = If(laToks(1).IsWord("FUNCTION"), "FUNCTION", "PROCEDURE")
            ' INSERT OR REPLACE lets CREATE overwrite an existing routine and lets ALTER create a
            ' missing one, whereas SQL Server rejects both.
            RunSqlite("INSERT OR REPLACE INTO ROUTINES__ (NAME, KIND, BODY) VALUES (@n, @k, @b)",
                      New Dictionary(Of String, Object) From {{"@n", laToks(2).Text}, {"@k", lcKind}, {"@b", pcBatch}}, False)
            moRoutines.Remove(laToks(2).Text)
            If lcKind = "FUNCTION" Then moFunctions.Add(laToks(2).Text)
            Return loResult
        End If
        While lnPos < laToks.Count
            If laToks(lnPos).Text = ";" Then
                lnPos += 1
            ElseIf ExecStmt(ParseStmt(laToks, lnPos), loScope, loResult) Then
                Exit While
            End If
        End While
        Return loResult
    End Function
#End Region

#Region "Tokenizer"
    ''' <summary>Splits T-SQL into tokens: comments dropped, N'' read as '', #temp names quoted, dbo. and (NOLOCK) hints dropped.</summary>
    Friend Shared Function Tokenize(pcSql As String) As List(Of Tok)
        Dim laToks As New List(Of Tok)
        Dim i As Integer = 0
        Dim n As Integer = pcSql.Length
        Dim lnStart As Integer
        Dim lcNext As Char

        While i < n
            Dim lcChar As Char = pcSql(i)
            lcNext = If(i + 1 < n, pcSql(i + 1), ChrW(0))
            lnStart = i
            If Char.IsWhiteSpace(lcChar) Then
                i += 1
            ElseIf lcChar = "-"c AndAlso lcNext = "-"c Then
                i = pcSql.IndexOf(vbLf, i)
                If i < 0 Then i = n
            ElseIf lcChar = "/"c AndAlso lcNext = "*"c Then
                i = pcSql.IndexOf("*/", i + 2) + 2
                If i < 2 Then i = n
            ElseIf lcChar = "'"c OrElse ((lcChar = "N"c OrElse lcChar = "n"c) AndAlso lcNext = "'"c) Then
                Dim loText As New Text.StringBuilder()
                i = pcSql.IndexOf("'"c, i) + 1
                Do
                    Dim lnEnd As Integer = pcSql.IndexOf("'"c, i)
                    If lnEnd < 0 Then Throw New InvalidOperationException("Unclosed quotation mark in: " & pcSql)
                    loText.Append(pcSql, i, lnEnd - i)
                    i = lnEnd + 1
                    If i < n AndAlso pcSql(i) = "'"c Then
                        loText.Append("'"c)
                        i += 1
                    Else
                        Exit Do
                    End If
                Loop
                laToks.Add(New Tok("S"c, loText.ToString()))
            ElseIf lcChar = "["c OrElse lcChar = """"c Then
                ' A name holding ]] (SQL Server's escaped ]) ends at its first ] here.
                i = pcSql.IndexOf(If(lcChar = "["c, "]"c, """"c), i + 1) + 1
                If i = 0 Then Throw New InvalidOperationException("Unclosed quoted name in: " & pcSql)
                laToks.Add(New Tok("Q"c, """" & pcSql.Substring(lnStart + 1, i - lnStart - 2) & """"))
            ElseIf Char.IsDigit(lcChar) OrElse (lcChar = "."c AndAlso Char.IsDigit(lcNext)) Then
                While i < n AndAlso (Char.IsDigit(pcSql(i)) OrElse pcSql(i) = "."c)
                    i += 1
                End While
                laToks.Add(New Tok("N"c, pcSql.Substring(lnStart, i - lnStart)))
            ElseIf Char.IsLetter(lcChar) OrElse lcChar = "_"c OrElse lcChar = "#"c OrElse lcChar = "@"c Then
                i += 1
                While i < n AndAlso (Char.IsLetterOrDigit(pcSql(i)) OrElse "_#@$.".IndexOf(pcSql(i)) >= 0)
                    i += 1
                End While
                Dim lcWord As String = pcSql.Substring(lnStart, i - lnStart)
                If lcWord.StartsWith("dbo.", StringComparison.OrdinalIgnoreCase) Then lcWord = lcWord.Substring(4)
                If lcChar = "@"c Then
                    laToks.Add(New Tok("V"c, lcWord))
                ElseIf lcChar = "#"c Then
                    Dim lnDot As Integer = (lcWord & ".").IndexOf("."c)
                    ' Names starting with ## get the same treatment and become TEMP tables of this
                    ' connection only, while in SQL Server other sessions see them too.
                    laToks.Add(New Tok("Q"c, """" & lcWord.Substring(0, lnDot) & """" & lcWord.Substring(lnDot)))
                Else
                    laToks.Add(New Tok("W"c, lcWord))
                End If
            Else
                Dim lcTwo As String = lcChar & lcNext
                i += If(lcTwo = "<>" OrElse lcTwo = "!=" OrElse lcTwo = "<=" OrElse lcTwo = ">=" OrElse lcTwo = "||", 2, 1)
                laToks.Add(New Tok("P"c, pcSql.Substring(lnStart, i - lnStart)))
            End If
        End While
        ' Table hints: A (NOLOCK), A WITH (NOLOCK) -> A
        For j As Integer = laToks.Count - 3 To 0 Step -1
            If laToks(j).Text = "(" AndAlso laToks(j + 1).IsWord("NOLOCK") AndAlso laToks(j + 2).Text = ")" Then
                laToks.RemoveRange(j, 3)
                If j > 0 AndAlso laToks(j - 1).IsWord("WITH") Then laToks.RemoveAt(j - 1)
            End If
        Next
        Return laToks
    End Function

    ''' <summary>Index of the parenthesis that closes the one at pnOpen.</summary>
    Private Shared Function MatchClose(paToks As List(Of Tok), pnOpen As Integer) As Integer
        Dim lnDepth As Integer = 0
        For i As Integer = pnOpen To paToks.Count - 1
            If paToks(i).Text = "(" Then lnDepth += 1
            If paToks(i).Text = ")" Then lnDepth -= 1
            If lnDepth = 0 Then Return i
        Next
        Throw New InvalidOperationException("Unbalanced parentheses.")
    End Function

    ''' <summary>The tokens from pnFrom to before pnTo, split at commas outside parentheses.</summary>
    Private Shared Function SplitTopLevel(paToks As List(Of Tok), pnFrom As Integer, pnTo As Integer) As List(Of List(Of Tok))
        Dim laParts As New List(Of List(Of Tok)) From {New List(Of Tok)}
        Dim lnDepth As Integer = 0
        For i As Integer = pnFrom To pnTo - 1
            If paToks(i).Text = "(" Then lnDepth += 1
            If paToks(i).Text = ")" Then lnDepth -= 1
            If lnDepth = 0 AndAlso paToks(i).Text = "," Then
                laParts.Add(New List(Of Tok))
            Else
                laParts.Last().Add(paToks(i))
            End If
        Next
        Return laParts
    End Function

    Private Shared Function Join(paToks As IEnumerable(Of Tok)) As String
        Return String.Join(" ", paToks.Select(Function(x) x.ToSql()))
    End Function

    Private Shared Function P(pcText As String) As Tok
        Return New Tok("P"c, pcText)
    End Function
#End Region

#Region "Parser"
    ''' <summary>Reads one statement at pnPos (a BEGIN..END block, an IF or a simple statement) and moves past it.</summary>
    Private Function ParseStmt(paToks As List(Of Tok), ByRef pnPos As Integer) As Stmt
        Dim loStmt As New Stmt
        Dim loFirst As Tok = paToks(pnPos)

        ' BEGIN always opens a block here, so BEGIN TRAN and BEGIN TRY, which SQL Server accepts,
        ' are not understood.
        If loFirst.IsWord("BEGIN") Then
            loStmt.Kind = "BLOCK"
            pnPos += 1
            While Not paToks(pnPos).IsWord("END")
                If paToks(pnPos).Text = ";" Then pnPos += 1 Else loStmt.Body.Add(ParseStmt(paToks, pnPos))
            End While
            pnPos += 1
        ElseIf loFirst.IsWord("IF") Then
            loStmt.Kind = "IF"
            pnPos += 1
            loStmt.Toks = ScanSimple(paToks, pnPos, loFirst)
            loStmt.ThenPart = ParseStmt(paToks, pnPos)
            While pnPos < paToks.Count AndAlso paToks(pnPos).Text = ";"
                pnPos += 1
            End While
            If pnPos < paToks.Count AndAlso paToks(pnPos).IsWord("ELSE") Then
                pnPos += 1
                loStmt.ElsePart = ParseStmt(paToks, pnPos)
            End If
        Else
            pnPos += 1
            loStmt.Toks = New List(Of Tok) From {loFirst}
            loStmt.Toks.AddRange(ScanSimple(paToks, pnPos, loFirst))
        End If
        Return loStmt
    End Function

    ''' <summary>
    ''' Tokens from pnPos up to the next statement start outside parentheses and CASE..END. A statement
    ''' begun by INSERT keeps its first SELECT, one begun by UPDATE its first SET; UNION SELECT continues.
    ''' </summary>
    Private Function ScanSimple(paToks As List(Of Tok), ByRef pnPos As Integer, poFirst As Tok) As List(Of Tok)
        Dim laOut As New List(Of Tok)
        Dim lnDepth As Integer = 0
        Dim lnCase As Integer = 0
        Dim llBodySeen As Boolean = False

        While pnPos < paToks.Count
            Dim loTok As Tok = paToks(pnPos)
            If loTok.Text = "(" Then lnDepth += 1
            If loTok.Text = ")" Then lnDepth -= 1
            If lnDepth = 0 Then
                If loTok.Text = ";" Then Exit While
                If loTok.IsWord("CASE") Then
                    lnCase += 1
                ElseIf loTok.IsWord("END") AndAlso lnCase > 0 Then
                    lnCase -= 1
                ElseIf lnCase = 0 AndAlso loTok.Kind = "W"c AndAlso gaStarts.Contains(loTok.Text) Then
                    Dim loPrev As Tok = If(laOut.Count > 0, laOut.Last(), Nothing)
                    If loTok.IsWord("SELECT") AndAlso loPrev IsNot Nothing AndAlso (loPrev.IsWord("UNION") OrElse loPrev.IsWord("ALL") OrElse loPrev.IsWord("EXCEPT") OrElse loPrev.IsWord("INTERSECT")) Then
                    ElseIf Not llBodySeen AndAlso ((loTok.IsWord("SELECT") AndAlso poFirst.IsWord("INSERT")) OrElse (loTok.IsWord("SET") AndAlso poFirst.IsWord("UPDATE"))) Then
                        llBodySeen = True
                    Else
                        Exit While
                    End If
                ElseIf loTok.IsWord("VALUES") Then
                    llBodySeen = True
                End If
            End If
            laOut.Add(loTok)
            pnPos += 1
        End While
        Return laOut
    End Function

    ''' <summary>The procedure or function of that name, parsed from its stored text.</summary>
    Private Function GetRoutine(pcName As String) As Routine
        Dim loRoutine As Routine = Nothing
        If moRoutines.TryGetValue(pcName, loRoutine) Then Return loRoutine

        Dim loTable As DataTable = DirectCast(RunSqlite("SELECT BODY FROM ROUTINES__ WHERE NAME = @n", New Dictionary(Of String, Object) From {{"@n", pcName}}, True), DataTable)
        If loTable.Rows.Count = 0 Then Throw New InvalidOperationException("Could not find stored procedure '" & pcName & "'.")
        Dim laToks As List(Of Tok) = Tokenize(CStr(loTable.Rows(0)(0)))
        Dim lnAs As Integer = 3
        Dim lnDepth As Integer = 0

        loRoutine = New Routine With {.Name = laToks(2).Text}
        ' The parameters run to the first AS / RETURNS outside parentheses.
        While lnDepth > 0 OrElse Not (laToks(lnAs).IsWord("AS") OrElse laToks(lnAs).IsWord("RETURNS"))
            If laToks(lnAs).Text = "(" Then lnDepth += 1
            If laToks(lnAs).Text = ")" Then lnDepth -= 1
            lnAs += 1
        End While
        Dim lnFrom As Integer = If(laToks(3).Text = "(" AndAlso MatchClose(laToks, 3) = lnAs - 1, 4, 3)
        For Each laPart In SplitTopLevel(laToks, lnFrom, If(lnFrom = 4, lnAs - 1, lnAs)).Where(Function(x) x.Count > 0)
            Dim lnEq As Integer = laPart.FindIndex(Function(x) x.Text = "=")
            Dim laType = laPart.Skip(1).Take(If(lnEq < 0, laPart.Count, lnEq) - 1).Where(Function(x) Not (x.IsWord("AS") OrElse x.IsWord("OUTPUT") OrElse x.IsWord("OUT") OrElse x.IsWord("READONLY")))
            loRoutine.Params.Add(New Variable With {.Name = laPart(0).Text, .TypeName = String.Join("", laType.Select(Function(x) x.Text)),
                                                    .DefaultToks = If(lnEq < 0, Nothing, laPart.Skip(lnEq + 1).Where(Function(x) Not (x.IsWord("OUTPUT") OrElse x.IsWord("OUT"))).ToList())})
        Next
        While Not laToks(lnAs).IsWord("AS")
            lnAs += 1
        End While
        If laToks(1).IsWord("FUNCTION") Then
            ' RETURNS TABLE AS RETURN (SELECT ...)
            Dim laQuery As List(Of Tok) = laToks.Skip(lnAs + 2).Where(Function(x) x.Text <> ";").ToList()
            If laQuery(0).Text = "(" AndAlso MatchClose(laQuery, 0) = laQuery.Count - 1 Then laQuery = laQuery.GetRange(1, laQuery.Count - 2)
            loRoutine.Query = laQuery
        Else
            loRoutine.Body = New List(Of Stmt)
            Dim lnPos As Integer = lnAs + 1
            While lnPos < laToks.Count
                If laToks(lnPos).Text = ";" Then lnPos += 1 Else loRoutine.Body.Add(ParseStmt(laToks, lnPos))
            End While
        End If
        moRoutines(pcName) = loRoutine
        Return loRoutine
    End Function
#End Region

#Region "Interpreter"
    ''' <summary>Runs one statement; True when it was (or held) a RETURN.</summary>
    Private Function ExecStmt(poStmt As Stmt, poScope As Dictionary(Of String, Variable), poResult As RunResult) As Boolean
        Select Case poStmt.Kind
            Case "BLOCK"
                For Each loStmt As Stmt In poStmt.Body
                    If ExecStmt(loStmt, poScope, poResult) Then Return True
                Next
                Return False
            Case "IF"
                Dim laCond As New List(Of Tok) From {New Tok("W"c, "CASE"), New Tok("W"c, "WHEN")}
                laCond.AddRange(poStmt.Toks)
                laCond.AddRange(Tokenize("THEN 1 ELSE 0 END"))
                If Convert.ToInt64(EvalScalar(laCond, poScope)) = 1 Then Return ExecStmt(poStmt.ThenPart, poScope, poResult)
                Return poStmt.ElsePart IsNot Nothing AndAlso ExecStmt(poStmt.ElsePart, poScope, poResult)
        End Select

        Dim laToks As List(Of Tok) = poStmt.Toks
        Select Case laToks(0).Text.ToUpperInvariant()
            Case "RETURN"
                Return True
            Case "DECLARE"
                For Each laPart In SplitTopLevel(laToks, 1, laToks.Count)
                    Dim lnEq As Integer = laPart.FindIndex(Function(x) x.Text = "=")
                    Dim loVar As New Variable With {.Name = laPart(0).Text, .TypeName = String.Join("", laPart.Skip(1).Take(If(lnEq < 0, laPart.Count, lnEq) - 1).Where(Function(x) Not x.IsWord("AS")).Select(Function(x) x.Text))}
                    If lnEq > 0 Then loVar.Value = Coerce(EvalScalar(laPart.Skip(lnEq + 1).ToList(), poScope), loVar.TypeName)
                    poScope(loVar.Name) = loVar
                Next
            Case "SET"
                ' SET @v = expr; other SET options (NOCOUNT, ANSI_NULLS, ...) change nothing here.
                If laToks.Count > 2 AndAlso laToks(1).Kind = "V"c AndAlso laToks(2).Text = "=" Then
                    Assign(poScope, laToks(1).Text, EvalScalar(laToks.Skip(3).ToList(), poScope))
                End If
            Case "SELECT"
                Dim lnItems As Integer = 1
                If laToks(lnItems).IsWord("DISTINCT") Then lnItems += 1
                If laToks(lnItems).IsWord("TOP") Then lnItems += If(laToks(lnItems + 1).Text = "(", 4, 2)
                If lnItems + 1 < laToks.Count AndAlso laToks(lnItems).Kind = "V"c AndAlso laToks(lnItems + 1).Text = "=" Then
                    AssignSelect(laToks, lnItems, poScope)
                Else
                    poResult.Table = DirectCast(RunStatement(laToks, poScope, True), DataTable)
                End If
            Case "EXEC", "EXECUTE"
                ExecRoutine(laToks, poScope, poResult)
            Case Else
                Dim lnRows As Integer = CInt(RunStatement(laToks, poScope, False))
                If laToks(0).IsWord("INSERT") OrElse laToks(0).IsWord("UPDATE") OrElse laToks(0).IsWord("DELETE") Then
                    ' Counts are added even after SET NOCOUNT ON, under which SqlCommand's
                    ' ExecuteNonQuery would return -1.
                    poResult.Rows = Math.Max(poResult.Rows, 0) + lnRows
                End If
        End Select
        Return False
    End Function

    ''' <summary>SELECT @a = x, @b = y FROM ...: each variable takes its value from the last row, if any.</summary>
    Private Sub AssignSelect(paToks As List(Of Tok), pnItems As Integer, poScope As Dictionary(Of String, Variable))
        Dim lnFrom As Integer = pnItems
        Dim lnDepth As Integer = 0
        While lnFrom < paToks.Count AndAlso Not (lnDepth = 0 AndAlso paToks(lnFrom).IsWord("FROM"))
            If paToks(lnFrom).Text = "(" Then lnDepth += 1
            If paToks(lnFrom).Text = ")" Then lnDepth -= 1
            lnFrom += 1
        End While
        Dim laItems = SplitTopLevel(paToks, pnItems, lnFrom)
        Dim laQuery As List(Of Tok) = paToks.Take(pnItems).ToList()
        For Each laItem In laItems
            If laQuery.Count > pnItems Then laQuery.Add(P(","))
            laQuery.AddRange(laItem.Skip(2))
        Next
        laQuery.AddRange(paToks.Skip(lnFrom))
        Dim loTable As DataTable = DirectCast(RunStatement(laQuery, poScope, True), DataTable)
        If loTable.Rows.Count = 0 Then Return
        For i As Integer = 0 To laItems.Count - 1
            Assign(poScope, laItems(i)(0).Text, loTable.Rows(loTable.Rows.Count - 1)(i))
        Next
    End Sub

    Private Sub Assign(poScope As Dictionary(Of String, Variable), pcName As String, poValue As Object)
        If Not poScope.ContainsKey(pcName) Then Throw New InvalidOperationException("Must declare the scalar variable """ & pcName & """.")
        poScope(pcName).Value = Coerce(poValue, poScope(pcName).TypeName)
    End Sub

    ''' <summary>EXEC [@r =] name arg, ... / @p = arg, ...: runs a stored procedure in a scope of its own parameters.</summary>
    Private Sub ExecRoutine(paToks As List(Of Tok), poScope As Dictionary(Of String, Variable), poResult As RunResult)
        ' The @r of EXEC @r = name is skipped and never assigned, and a RETURN value is dropped,
        ' whereas SQL Server sets @r to the procedure's return status.
        Dim lnName As Integer = If(paToks.Count > 2 AndAlso paToks(1).Kind = "V"c AndAlso paToks(2).Text = "=", 3, 1)
        Dim loRoutine As Routine = GetRoutine(paToks(lnName).Text)
        Dim loScope As New Dictionary(Of String, Variable)(StringComparer.OrdinalIgnoreCase)
        Dim laArgs = SplitTopLevel(paToks, lnName + 1, paToks.Count).Where(Function(x) x.Count > 0).ToList()

        For i As Integer = 0 To laArgs.Count - 1
            ' OUTPUT is dropped and the procedure runs in a scope of its own, so a caller's
            ' variable passed as OUTPUT never receives the value SQL Server would copy back.
            Dim laArg As List(Of Tok) = laArgs(i).Where(Function(x) Not (x.IsWord("OUTPUT") OrElse x.IsWord("OUT"))).ToList()
            Dim loParam As Variable
            If laArg.Count > 2 AndAlso laArg(0).Kind = "V"c AndAlso laArg(1).Text = "=" Then
                loParam = loRoutine.Params.FirstOrDefault(Function(x) String.Equals(x.Name, laArg(0).Text, StringComparison.OrdinalIgnoreCase))
                laArg = laArg.Skip(2).ToList()
            Else
                loParam = If(i < loRoutine.Params.Count, loRoutine.Params(i), Nothing)
            End If
            If loParam Is Nothing Then Throw New InvalidOperationException("Procedure or function " & loRoutine.Name & " has too many arguments specified.")
            If laArg.Count = 1 AndAlso laArg(0).IsWord("DEFAULT") Then Continue For
            loScope(loParam.Name) = New Variable With {.Name = loParam.Name, .TypeName = loParam.TypeName, .Value = Coerce(EvalScalar(laArg, poScope), loParam.TypeName)}
        Next
        For Each loParam As Variable In loRoutine.Params.Where(Function(x) Not loScope.ContainsKey(x.Name))
            If loParam.DefaultToks Is Nothing Then Throw New InvalidOperationException("Procedure or function '" & loRoutine.Name & "' expects parameter '" & loParam.Name & "', which was not supplied.")
            loScope(loParam.Name) = New Variable With {.Name = loParam.Name, .TypeName = loParam.TypeName, .Value = Coerce(EvalScalar(loParam.DefaultToks, loScope), loParam.TypeName)}
        Next
        For Each loStmt As Stmt In loRoutine.Body
            If ExecStmt(loStmt, loScope, poResult) Then Exit For
        Next
    End Sub

    ''' <summary>The value of an expression: a literal as it is, anything else through SELECT expr.</summary>
    Private Function EvalScalar(paExpr As List(Of Tok), poScope As Dictionary(Of String, Variable)) As Object
        If paExpr.Count = 1 AndAlso paExpr(0).Kind = "S"c Then Return paExpr(0).Text
        Dim laQuery As New List(Of Tok) From {New Tok("W"c, "SELECT")}
        laQuery.AddRange(paExpr)
        Dim loTable As DataTable = DirectCast(RunStatement(laQuery, poScope, True), DataTable)
        Return If(loTable.Rows.Count = 0, DBNull.Value, loTable.Rows(0)(0))
    End Function

    ''' <summary>A value converted to a declared T-SQL type, in the form SQLite stores it.</summary>
    Private Shared Function Coerce(poValue As Object, pcType As String) As Object
        poValue = ToSqlite(poValue)
        If IsDBNull(poValue) OrElse String.IsNullOrEmpty(pcType) Then Return poValue
        Dim lcBase As String = pcType.Split("("c)(0).ToUpperInvariant()
        Select Case lcBase
            Case "BIT"
                Dim lcText As String = Convert.ToString(poValue, goInv).Trim()
                ' Any text other than 0 or false becomes 1, whereas SQL Server accepts only
                ' numbers, 'true' and 'false' and rejects text such as 'abc'.
                Return If(lcText = "0" OrElse lcText.Equals("false", StringComparison.OrdinalIgnoreCase), 0L, 1L)
            Case "INT", "INTEGER", "BIGINT", "SMALLINT", "TINYINT"
                ' Every integer type is kept as Int64 without range checks, so 300 in a TINYINT
                ' stays 300 and the text '2.7' becomes 2. SQL Server raises an overflow for the
                ' first and a conversion error for the second.
                Return Convert.ToInt64(Decimal.Truncate(Convert.ToDecimal(poValue, goInv)))
            Case "DECIMAL", "NUMERIC", "MONEY", "FLOAT", "REAL"
                ' Precision and scale are ignored, so 1.005 in a DECIMAL(10,2) stays 1.005 here,
                ' where SQL Server rounds it to 1.01.
                Return Convert.ToDouble(poValue, goInv)
            Case "DATETIME", "DATE", "SMALLDATETIME", "DATETIME2"
                Return If(TypeOf poValue Is String, ToSqlite(If(CStr(poValue).Trim() = "", New DateTime(1900, 1, 1), DateTime.Parse(CStr(poValue), goInv))), poValue)
        End Select
        If gaCharTypes.Contains(lcBase) Then
            Dim lcText As String = Convert.ToString(poValue, goInv)
            Dim lnLength As Integer
            ' Without a length the text is kept whole, whereas SQL Server gives a variable
            ' declared as plain VARCHAR or CHAR a length of 1.
            If pcType.Contains("(") AndAlso Integer.TryParse(pcType.Split("("c, ")"c)(1), lnLength) AndAlso lcText.Length > lnLength Then lcText = lcText.Substring(0, lnLength)
            Return lcText
        End If
        Return poValue
    End Function

    ''' <summary>A .NET value as SQLite takes it: bit as 0/1, dates as sortable text.</summary>
    Private Shared Function ToSqlite(poValue As Object) As Object
        If poValue Is Nothing Then Return DBNull.Value
        If TypeOf poValue Is Boolean Then Return If(CBool(poValue), 1L, 0L)
        If TypeOf poValue Is DateTime Then Return CDate(poValue).ToString("yyyy-MM-dd HH:mm:ss.fff", goInv)
        If TypeOf poValue Is Decimal Then Return Convert.ToDouble(poValue)
        If TypeOf poValue Is Guid Then Return poValue.ToString()
        Return poValue
    End Function
#End Region

#Region "Translation to SQLite"
    ''' <summary>Translates one statement and runs it with its @variables bound: a DataTable for a query, else rows affected.</summary>
    Private Function RunStatement(paToks As List(Of Tok), poScope As Dictionary(Of String, Variable), plQuery As Boolean) As Object
        Dim laSql As List(Of Tok) = If(paToks(0).IsWord("CREATE") AndAlso paToks(1).IsWord("TABLE"), CreateTable(paToks), Translate(paToks))
        Dim loValues As New Dictionary(Of String, Object)
        For Each loTok As Tok In laSql.Where(Function(x) x.Kind = "V"c)
            If Not poScope.ContainsKey(loTok.Text) Then Throw New InvalidOperationException("Must declare the scalar variable """ & loTok.Text & """.")
            loValues(loTok.Text) = poScope(loTok.Text).Value
        Next
        Return RunSqlite(Join(laSql), loValues, plQuery)
    End Function

    ''' <summary>Runs SQLite text; a query comes back as a DataTable typed from the columns' declared T-SQL types.</summary>
    Private Function RunSqlite(pcSql As String, poValues As Dictionary(Of String, Object), plQuery As Boolean) As Object
        Using loCmd As New SqliteCommand(pcSql, moConn)
            If poValues IsNot Nothing Then
                For Each loPair In poValues
                    loCmd.Parameters.Add(New SqliteParameter(loPair.Key, ToSqlite(loPair.Value)))
                Next
            End If
            If Not plQuery Then Return loCmd.ExecuteNonQuery()
            Using loReader As SqliteDataReader = loCmd.ExecuteReader()
                Return Fill(loReader)
            End Using
        End Using
    End Function

    ''' <summary>Reads all rows; BIT gives Boolean, INT Int32, DATETIME DateTime...; expressions keep SQLite's type (integers as Int32 when they fit).</summary>
    Private Shared Function Fill(poReader As SqliteDataReader) As DataTable
        Dim loTable As New DataTable()
        Dim laTypes(poReader.FieldCount - 1) As Type
        Dim laRows As New List(Of Object())

        For i As Integer = 0 To poReader.FieldCount - 1
            laTypes(i) = DeclaredType(poReader.GetDataTypeName(i))
        Next
        While poReader.Read()
            Dim laValues(poReader.FieldCount - 1) As Object
            For i As Integer = 0 To poReader.FieldCount - 1
                laValues(i) = poReader.GetValue(i)
                If laTypes(i) IsNot Nothing AndAlso Not IsDBNull(laValues(i)) Then laValues(i) = Convert.ChangeType(laValues(i), laTypes(i), goInv)
            Next
            laRows.Add(laValues)
        End While
        For i As Integer = 0 To poReader.FieldCount - 1
            Dim lnCol As Integer = i
            Dim laSeen = laRows.Select(Function(x) x(lnCol)).Where(Function(x) Not IsDBNull(x)).ToList()
            Dim loType As Type = laTypes(i)
            ' SQLite's AVG always yields a floating value, so AVG over an INT column is not cut to
            ' an integer as it is in SQL Server.
            If loType Is Nothing AndAlso laSeen.Count > 0 AndAlso laSeen.All(Function(x) TypeOf x Is Long AndAlso CLng(x) >= Integer.MinValue AndAlso CLng(x) <= Integer.MaxValue) Then
                loType = GetType(Integer)
                For Each laRow In laRows.Where(Function(x) Not IsDBNull(x(lnCol)))
                    laRow(lnCol) = CInt(laRow(lnCol))
                Next
            ElseIf loType Is Nothing Then
                loType = If(laSeen.Select(Function(x) x.GetType()).Distinct().Count() = 1, laSeen(0).GetType(), GetType(Object))
            End If
            Dim lcName As String = poReader.GetName(i)
            ' SqlClient returns repeated column names as they are, but a DataTable needs unique
            ' ones, so a second ID column comes back as ID1.
            While loTable.Columns.Contains(lcName)
                lcName &= "1"
            End While
            loTable.Columns.Add(lcName, loType)
        Next
        For Each laRow In laRows
            loTable.Rows.Add(laRow)
        Next
        Return loTable
    End Function

    ''' <summary>The .NET type of a declared T-SQL column type; Nothing for an expression.</summary>
    Private Shared Function DeclaredType(pcDecl As String) As Type
        Select Case pcDecl.Split("("c)(0).Trim().ToUpperInvariant()
            Case "" : Return Nothing
            Case "BIT" : Return GetType(Boolean)
            Case "TINYINT" : Return GetType(Byte)
            Case "SMALLINT" : Return GetType(Short)
            Case "INT", "INTEGER" : Return GetType(Integer)
            Case "BIGINT" : Return GetType(Long)
            Case "DECIMAL", "NUMERIC", "MONEY" : Return GetType(Decimal)
            Case "FLOAT" : Return GetType(Double)
            Case "REAL" : Return GetType(Single)
            Case "DATETIME", "DATE", "SMALLDATETIME", "DATETIME2" : Return GetType(DateTime)
            Case "VARBINARY", "BINARY", "IMAGE" : Return GetType(Byte())
            ' UNIQUEIDENTIFIER and other unlisted types read as String here, since ToSqlite stores
            ' Guids as text, whereas SqlClient gives a Guid for UNIQUEIDENTIFIER.
            Case Else : Return GetType(String)
        End Select
    End Function

    ''' <summary>The SQL Server dialect of a DML or query statement in SQLite's.</summary>
    Private Function Translate(paToks As List(Of Tok)) As List(Of Tok)
        Dim la As New List(Of Tok)(paToks)
        Dim i As Integer = 0

        ' Inline table-valued functions become subqueries with the arguments in place of the parameters.
        While i < la.Count - 1
            If la(i).Kind = "W"c AndAlso moFunctions.Contains(la(i).Text) AndAlso la(i + 1).Text = "(" Then
                Dim loFn As Routine = GetRoutine(la(i).Text)
                Dim lnClose As Integer = MatchClose(la, i + 1)
                Dim laArgs = SplitTopLevel(la, i + 2, lnClose)
                Dim laNew As New List(Of Tok) From {P("(")}
                For Each loTok As Tok In loFn.Query
                    Dim lnParam As Integer = loFn.Params.FindIndex(Function(x) loTok.Kind = "V"c AndAlso String.Equals(x.Name, loTok.Text, StringComparison.OrdinalIgnoreCase))
                    If lnParam < 0 Then
                        laNew.Add(loTok)
                    Else
                        laNew.Add(P("("))
                        ' A left-out argument takes the parameter's default here, whereas SQL
                        ' Server demands every function argument and the word DEFAULT for a
                        ' default; that word is copied into the SQL unchanged.
                        laNew.AddRange(If(lnParam < laArgs.Count, laArgs(lnParam), loFn.Params(lnParam).DefaultToks))
                        laNew.Add(P(")"))
                    End If
                Next
                laNew.Add(P(")"))
                Dim loNext As Tok = If(lnClose + 1 < la.Count, la(lnClose + 1), Nothing)
                If loNext Is Nothing OrElse Not (loNext.IsWord("AS") OrElse loNext.Kind = "Q"c OrElse (loNext.Kind = "W"c AndAlso Not gaKeywords.Contains(loNext.Text))) Then
                    laNew.Add(New Tok("W"c, "AS"))
                    laNew.Add(New Tok("W"c, loFn.Name))
                End If
                la.RemoveRange(i, lnClose - i + 1)
                la.InsertRange(i, laNew)
            End If
            i += 1
        End While
        ' SELECT TOP n ... -> SELECT ... LIMIT n, at the end of that SELECT's parentheses or statement.
        i = 0
        While i < la.Count - 1
            Dim lnTop As Integer = i + If(la(i + 1).IsWord("DISTINCT"), 2, 1)
            If la(i).IsWord("SELECT") AndAlso lnTop < la.Count AndAlso la(lnTop).IsWord("TOP") Then
                Dim llParen As Boolean = la(lnTop + 1).Text = "("
                Dim loCount As Tok = la(lnTop + If(llParen, 2, 1))
                la.RemoveRange(lnTop, If(llParen, 4, 2))
                Dim lnEnd As Integer = lnTop
                Dim lnDepth As Integer = 0
                While lnEnd < la.Count AndAlso Not (lnDepth = 0 AndAlso (la(lnEnd).Text = ")" OrElse la(lnEnd).IsWord("UNION")))
                    If la(lnEnd).Text = "(" Then lnDepth += 1
                    If la(lnEnd).Text = ")" Then lnDepth -= 1
                    lnEnd += 1
                End While
                la.InsertRange(lnEnd, {New Tok("W"c, "LIMIT"), loCount})
            End If
            i += 1
        End While
        ' DELETE table WHERE ... -> DELETE FROM table WHERE ...
        If la(0).IsWord("DELETE") AndAlso Not la(1).IsWord("FROM") Then la.Insert(1, New Tok("W"c, "FROM"))
        ' Unlike SQL Server's TRUNCATE, this DELETE leaves the AUTOINCREMENT counter where it was,
        ' so new keys go on past the highest key ever used.
        If la(0).IsWord("TRUNCATE") Then la = Tokenize("DELETE FROM " & Join(la.Skip(2)))
        Return RewritePlus(RewriteCalls(la))
    End Function

    ''' <summary>ISNULL, GETDATE(), CONVERT(type, x), @@ROWCOUNT and (MAX) in SQLite's words.</summary>
    Private Shared Function RewriteCalls(paToks As List(Of Tok)) As List(Of Tok)
        Dim la As New List(Of Tok)(paToks)
        For i As Integer = la.Count - 1 To 0 Step -1
            Dim llCall As Boolean = i + 1 < la.Count AndAlso la(i + 1).Text = "("
            If llCall AndAlso la(i).IsWord("ISNULL") Then
                la(i) = New Tok("W"c, "IFNULL")
            ElseIf llCall AndAlso la(i).IsWord("GETDATE") Then
                la.RemoveRange(i, 3)
                la.InsertRange(i, Tokenize("(strftime('%Y-%m-%d %H:%M:%f', 'now', 'localtime'))"))
            ElseIf llCall AndAlso la(i).IsWord("CONVERT") Then
                Dim lnClose As Integer = MatchClose(la, i + 1)
                ' Only the type and value are used. A style argument such as 103 is dropped, and a
                ' char type loses its length, so CONVERT(VARCHAR(10), x) is not cut to 10
                ' characters as it is in SQL Server.
                Dim laArgs = SplitTopLevel(la, i + 2, lnClose)
                Dim laNew As New List(Of Tok) From {New Tok("W"c, "CAST"), P("(")}
                laNew.AddRange(laArgs(1))
                laNew.Add(New Tok("W"c, "AS"))
                laNew.AddRange(If(gaCharTypes.Contains(laArgs(0)(0).Text), {New Tok("W"c, "TEXT")}.ToList(), laArgs(0)))
                laNew.Add(P(")"))
                la.RemoveRange(i, lnClose - i + 1)
                la.InsertRange(i, laNew)
            ElseIf la(i).Kind = "V"c AndAlso la(i).Text.Equals("@@ROWCOUNT", StringComparison.OrdinalIgnoreCase) Then
                ' changes() counts only the last INSERT, UPDATE or DELETE, whereas SQL Server's
                ' @@ROWCOUNT also gives the rows of the last SELECT and is reset by other
                ' statements.
                la.RemoveAt(i)
                la.InsertRange(i, Tokenize("changes()"))
            ElseIf la(i).IsWord("MAX") AndAlso i > 0 AndAlso la(i - 1).Text = "(" AndAlso Not llCall Then
                la(i) = New Tok("N"c, "2147483647")
            End If
        Next
        Return la
    End Function

    ''' <summary>
    ''' Every a + b becomes TSQL_PLUS(a, b), which concatenates strings and adds numbers as SQL Server does.
    ''' Operands are literals, names, variables, calls, parenthesized groups and CASE..END, joined by * / %.
    ''' </summary>
    Private Shared Function RewritePlus(paToks As List(Of Tok)) As List(Of Tok)
        Dim laUnits As New List(Of List(Of Tok))
        Dim laOut As New List(Of Tok)
        Dim i As Integer = 0

        While i < paToks.Count
            Dim loTok As Tok = paToks(i)
            Dim llName As Boolean = loTok.Kind = "Q"c OrElse (loTok.Kind = "W"c AndAlso Not gaKeywords.Contains(loTok.Text))
            Dim lnOpen As Integer = If(loTok.Text = "(", i, If(llName AndAlso i + 1 < paToks.Count AndAlso paToks(i + 1).Text = "(", i + 1, -1))
            If lnOpen >= 0 Then
                Dim lnClose As Integer = MatchClose(paToks, lnOpen)
                Dim laUnit As List(Of Tok) = paToks.GetRange(i, lnOpen - i + 1)
                laUnit.AddRange(RewritePlus(paToks.GetRange(lnOpen + 1, lnClose - lnOpen - 1)))
                laUnit.Add(paToks(lnClose))
                laUnits.Add(laUnit)
                i = lnClose + 1
            ElseIf loTok.IsWord("CASE") Then
                Dim lnEnd As Integer = i + 1
                Dim lnNest As Integer = 1
                Do
                    If paToks(lnEnd).IsWord("CASE") Then lnNest += 1
                    If paToks(lnEnd).IsWord("END") Then lnNest -= 1
                    If lnNest = 0 Then Exit Do
                    lnEnd += 1
                Loop
                Dim laUnit As New List(Of Tok) From {loTok}
                laUnit.AddRange(RewritePlus(paToks.GetRange(i + 1, lnEnd - i - 1)))
                laUnit.Add(paToks(lnEnd))
                laUnits.Add(laUnit)
                i = lnEnd + 1
            Else
                laUnits.Add(New List(Of Tok) From {loTok})
                i += 1
            End If
        End While

        i = 0
        While i < laUnits.Count
            Dim lnNext As Integer = i
            Dim laAcc As List(Of Tok) = ParseTerm(laUnits, lnNext)
            If laAcc Is Nothing Then
                laOut.AddRange(laUnits(i))
                i += 1
                Continue While
            End If
            While lnNext + 1 < laUnits.Count AndAlso laUnits(lnNext).Count = 1 AndAlso (laUnits(lnNext)(0).Text = "+" OrElse laUnits(lnNext)(0).Text = "-")
                Dim lnAfter As Integer = lnNext + 1
                Dim laTerm As List(Of Tok) = ParseTerm(laUnits, lnAfter)
                If laTerm Is Nothing Then Exit While
                If laUnits(lnNext)(0).Text = "+" Then
                    Dim laCall As New List(Of Tok) From {New Tok("W"c, "TSQL_PLUS"), P("(")}
                    laCall.AddRange(laAcc)
                    laCall.Add(P(","))
                    laCall.AddRange(laTerm)
                    laCall.Add(P(")"))
                    laAcc = laCall
                Else
                    laAcc.Add(P("-"))
                    laAcc.AddRange(laTerm)
                End If
                lnNext = lnAfter
            End While
            laOut.AddRange(laAcc)
            i = lnNext
        End While
        Return laOut
    End Function

    ''' <summary>An operand [* / % operand]... at pnPos (a leading minus included), or Nothing.</summary>
    Private Shared Function ParseTerm(paUnits As List(Of List(Of Tok)), ByRef pnPos As Integer) As List(Of Tok)
        Dim laTerm As New List(Of Tok)
        Dim lnPos As Integer = pnPos
        If paUnits(lnPos).Count = 1 AndAlso paUnits(lnPos)(0).Text = "-" AndAlso lnPos + 1 < paUnits.Count Then
            laTerm.Add(paUnits(lnPos)(0))
            lnPos += 1
        End If
        If Not IsOperand(paUnits(lnPos)) Then Return Nothing
        laTerm.AddRange(paUnits(lnPos))
        lnPos += 1
        While lnPos + 1 < paUnits.Count AndAlso paUnits(lnPos).Count = 1 AndAlso "*/%".Contains(paUnits(lnPos)(0).Text) AndAlso IsOperand(paUnits(lnPos + 1))
            laTerm.AddRange(paUnits(lnPos))
            laTerm.AddRange(paUnits(lnPos + 1))
            lnPos += 2
        End While
        pnPos = lnPos
        Return laTerm
    End Function

    Private Shared Function IsOperand(paUnit As List(Of Tok)) As Boolean
        Dim loTok As Tok = paUnit(0)
        Return paUnit.Count > 1 OrElse "SNVQ".Contains(loTok.Kind) OrElse loTok.IsWord("NULL") OrElse (loTok.Kind = "W"c AndAlso Not gaKeywords.Contains(loTok.Text))
    End Function

    ''' <summary>
    ''' CREATE TABLE in SQLite's form: #name as a TEMP table, IDENTITY on the primary key as AUTOINCREMENT,
    ''' text columns compared without regard to case (as SQL Server's usual collation), CLUSTERED dropped.
    ''' The declared T-SQL types are kept, so that reads give BIT as Boolean, DATETIME as DateTime....
    ''' </summary>
    Private Shared Function CreateTable(paToks As List(Of Tok)) As List(Of Tok)
        Dim lnClose As Integer = MatchClose(paToks, 3)
        Dim laOut As New List(Of Tok) From {paToks(0)}
        If paToks(2).Text.StartsWith("""#") Then laOut.Add(New Tok("W"c, "TEMP"))
        laOut.AddRange({paToks(1), paToks(2), P("(")})
        For Each laDef In SplitTopLevel(paToks, 4, lnClose)
            laDef.RemoveAll(Function(x) x.IsWord("CLUSTERED") OrElse x.IsWord("NONCLUSTERED"))
            Dim lnIdentity As Integer = laDef.FindIndex(Function(x) x.IsWord("IDENTITY"))
            If lnIdentity > 0 Then
                Dim lnKey As Integer = laDef.FindIndex(Function(x) x.IsWord("KEY"))
                If lnKey < 0 Then Throw New NotSupportedException("The SQL Server stand-in supports IDENTITY only on a PRIMARY KEY column.")
                laDef.Insert(lnKey + 1, New Tok("W"c, "AUTOINCREMENT"))
                ' The IDENTITY seed and increment are dropped, so IDENTITY(100, 1) starts at 1
                ' here instead of 100.
                laDef.RemoveRange(lnIdentity, If(laDef(lnIdentity + 1).Text = "(", MatchClose(laDef, lnIdentity + 1) - lnIdentity + 1, 1))
                laDef.RemoveRange(1, If(laDef(2).Text = "(", MatchClose(laDef, 2), 1))
                ' The column is declared INTEGER, so a BIGINT IDENTITY key reads back as Integer
                ' through Fill, where SqlClient gives Long.
                laDef.Insert(1, New Tok("W"c, "INTEGER"))
            ElseIf laDef.Count > 1 AndAlso gaCharTypes.Contains(laDef(1).Text) Then
                ' SQLite's NOCASE folds only ASCII letters and compares trailing spaces, so 'é'
                ' differs from 'É' and 'a' from 'a ' here, unlike SQL Server's usual
                ' case-insensitive collations. CHAR(n) values are not padded to n either.
                laDef.InsertRange(If(laDef.Count > 2 AndAlso laDef(2).Text = "(", MatchClose(laDef, 2) + 1, 2), {New Tok("W"c, "COLLATE"), New Tok("W"c, "NOCASE")})
            End If
            If laOut.Last().Text <> "(" Then laOut.Add(P(","))
            laOut.AddRange(laDef)
        Next
        laOut.Add(P(")"))
        Return RewriteCalls(laOut)
    End Function
#End Region

End Class
