' Stand-in for the Crystal Reports runtime: the layout file (.rpt) reader and writer.
'
' A layout file of this stand-in is a UTF-8 text file, one entry a line ("Key: value"); empty lines and lines
' starting with # are skipped, any other line fails the load:
'   Title: <text>                  the report's title
'   Parameter: <name>[ = <value>]  a parameter field; "= value" is a value saved with the report
'   Table: <name>                  a database table; the Column and Row lines after it belong to it
'   Column: <name>[ <type>]        a data field of the current table (a Column before any Table opens table "Table");
'                                  type String (default), Number, Date, DateTime, Time or Boolean
'   Row: <v1><TAB><v2>...          a data row saved with the report, shown while no data is bound
'   Subreport: <name>              starts a sub-report: every line after it, up to the next Subreport line, is its own
' ExportToDisk(CrystalReport) writes the same format, with the parameter values and the bound rows as shown.
Imports System.IO
Imports CrystalDecisions.ReportAppServer.DataDefModel
Imports CrystalDecisions.Shared

Namespace CrystalDecisions.CrystalReports.Engine

    Friend Module ReportLayout

        Private ReadOnly _oTypes As New Dictionary(Of String, CrFieldValueTypeEnum)(StringComparer.OrdinalIgnoreCase) From {
            {"String", CrFieldValueTypeEnum.crFieldValueTypeStringField}, {"Number", CrFieldValueTypeEnum.crFieldValueTypeNumberField},
            {"Date", CrFieldValueTypeEnum.crFieldValueTypeDateField}, {"DateTime", CrFieldValueTypeEnum.crFieldValueTypeDateTimeField},
            {"Time", CrFieldValueTypeEnum.crFieldValueTypeTimeField}, {"Boolean", CrFieldValueTypeEnum.crFieldValueTypeBooleanField}}

        Friend Sub Read(poReport As ReportDocument, pcFileName As String)
            If Not File.Exists(pcFileName) Then Throw New LoadSaveReportException("Load report failed: file '" & pcFileName & "' not found.")
            Dim loTarget As ReportDocument = poReport
            Dim loTable As Table = Nothing
            Dim liLine As Integer = 0
            For Each lcLine As String In File.ReadAllLines(pcFileName)
                liLine += 1
                If lcLine.Trim = "" OrElse lcLine.TrimStart.StartsWith("#") Then Continue For
                Dim liColon As Integer = lcLine.IndexOf(":"c)
                Dim lcKey As String = If(liColon < 0, "", lcLine.Substring(0, liColon).Trim)
                Dim lcValue As String = If(liColon < 0, "", lcLine.Substring(liColon + 1).Trim(" "c))
                Select Case lcKey.ToLowerInvariant
                    Case "title"
                        loTarget._oTitle.Text = lcValue
                    Case "parameter"
                        Dim liEqual As Integer = lcValue.IndexOf("="c)
                        Dim loField As New ParameterField(If(liEqual < 0, lcValue, lcValue.Substring(0, liEqual)).Trim,
                                                          If(loTarget Is poReport, "", loTarget.Name))
                        If liEqual >= 0 Then loField.Value = lcValue.Substring(liEqual + 1).Trim
                        loTarget._oParameters.Add(loField)
                    Case "table"
                        loTable = New Table(lcValue)
                        loTarget.Database.Tables.Add(loTable)
                    Case "column"
                        Dim lcParts As String() = lcValue.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                        Dim leType As CrFieldValueTypeEnum = CrFieldValueTypeEnum.crFieldValueTypeStringField
                        If lcParts.Length = 0 OrElse lcParts.Length > 2 OrElse (lcParts.Length = 2 AndAlso Not _oTypes.TryGetValue(lcParts(1), leType)) Then
                            Throw New LoadSaveReportException("Load report failed: " & pcFileName & " line " & liLine & ": bad column '" & lcValue & "'.")
                        End If
                        If loTable Is Nothing Then
                            loTable = New Table("Table")
                            loTarget.Database.Tables.Add(loTable)
                        End If
                        loTable._oColumns.Add(New ReportColumn(lcParts(0), leType))
                    Case "row"
                        If loTable Is Nothing Then Throw New LoadSaveReportException("Load report failed: " & pcFileName & " line " & liLine & ": a row before any column.")
                        Dim lcValues As String() = lcValue.Split(ControlChars.Tab)
                        loTable._oSavedRows.Add(loTable._oColumns.Select(Function(c, i) If(i < lcValues.Length, lcValues(i), "")).ToArray)
                    Case "subreport"
                        loTarget = New ReportDocument With {.Name = lcValue}
                        loTarget._MarkLoaded()
                        poReport.Subreports.Add(loTarget)
                        loTable = Nothing
                    Case Else
                        Throw New LoadSaveReportException("Load report failed: " & pcFileName & " line " & liLine & ": unknown entry '" & lcLine & "'.")
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Writes the report (layout, parameter values, rows as shown) in the layout format.
        ''' </summary>
        Friend Sub Write(poReport As ReportDocument, pcFileName As String)
            Dim loLines As New List(Of String)
            For Each loReport As ReportDocument In {poReport}.Concat(poReport.Subreports)
                If loReport IsNot poReport Then loLines.Add("Subreport: " & loReport.Name)
                loLines.Add("Title: " & loReport._oTitle.Text)
                For Each loField As ParameterField In loReport._oParameters
                    loLines.Add("Parameter: " & loField.Name & If(loField.Value Is Nothing, "", " = " & _OneLine(ReportRenderer.ValueText(loField.Value))))
                Next
                For Each loTable As Table In loReport.Database.Tables
                    loLines.Add("Table: " & loTable.Name)
                    For Each loColumn As ReportColumn In loTable._oColumns
                        loLines.Add("Column: " & loColumn.Name & " " & _oTypes.First(Function(x) x.Value = loColumn.Definition.FieldValueType).Key)
                    Next
                    loLines.AddRange(loTable.GetTextRows().Select(Function(r) "Row: " & String.Join(ControlChars.Tab, r.Select(AddressOf _OneLine))))
                Next
            Next
            File.WriteAllLines(pcFileName, loLines)
        End Sub

        Private Function _OneLine(pcText As String) As String
            Return pcText.Replace(ControlChars.Tab, " ").Replace(ControlChars.Cr, " ").Replace(ControlChars.Lf, " ")
        End Function

    End Module

End Namespace
