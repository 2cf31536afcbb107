' Stand-in for the document program R_XpertDocConsole.exe that R_FrontEnd's R_XpertDoc runs. It takes a text template,
' an XML recordset (ADO's adPersistXML format), a command and the result path, and writes the merged document.
Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' Usage: R_XpertDocConsole.exe "template" "data.xml" "command" "result". The only command is "merge": the template
''' text is written once per record, each «FIELD» replaced by that record's value. Output holding "Error" tells the
''' caller the run failed.
''' </summary>
Module Program

    Function Main(pcArgs As String()) As Integer
        Try
            If pcArgs.Length <> 4 Then Throw New ArgumentException("expected 4 arguments: template, data, command, result")
            If Not String.Equals(pcArgs(2).Trim, "merge", StringComparison.OrdinalIgnoreCase) Then
                Throw New ArgumentException("unknown command '" & pcArgs(2) & "'")
            End If
            Dim lcTemplate As String = File.ReadAllText(pcArgs(0))
            Dim loRows As List(Of Dictionary(Of String, String)) = ReadRecordset(pcArgs(1))
            Dim loDocument As New Text.StringBuilder
            For Each loRow As Dictionary(Of String, String) In loRows
                loDocument.AppendLine(Regex.Replace(lcTemplate, "«([^»]+)»",
                    Function(poMatch As Match)
                        Dim lcValue As String = Nothing
                        If Not loRow.TryGetValue(poMatch.Groups(1).Value.Trim, lcValue) Then
                            Throw New KeyNotFoundException("field «" & poMatch.Groups(1).Value & "» is not in the data")
                        End If
                        Return lcValue
                    End Function))
            Next
            File.WriteAllText(pcArgs(3), loDocument.ToString)
            Console.WriteLine("Merged " & loRows.Count & " record(s) into " & pcArgs(3))
            Return 0
        Catch ex As Exception
            Console.WriteLine("Error: " & ex.Message)
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Reads the rows of an XML recordset: field names from the schema, values from the z:row attributes (a missing
    ''' attribute is a null value, merged as empty text).
    ''' </summary>
    Private Function ReadRecordset(pcPath As String) As List(Of Dictionary(Of String, String))
        Dim loS As XNamespace = "uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882"
        Dim loRs As XNamespace = "urn:schemas-microsoft-com:rowset"
        Dim loZ As XNamespace = "#RowsetSchema"
        Dim loXml As XDocument = XDocument.Load(pcPath)
        Dim loFields = loXml.Descendants(loS + "AttributeType").Select(
            Function(x) New With {.Attribute = CStr(x.Attribute("name")), .Name = If(CStr(x.Attribute(loRs + "name")), CStr(x.Attribute("name")))}).ToList
        Dim loRows As New List(Of Dictionary(Of String, String))
        For Each loRow As XElement In loXml.Descendants(loZ + "row")
            loRows.Add(loFields.ToDictionary(Function(f) f.Name, Function(f) If(CStr(loRow.Attribute(f.Attribute)), ""), StringComparer.OrdinalIgnoreCase))
        Next
        Return loRows
    End Function

End Module
