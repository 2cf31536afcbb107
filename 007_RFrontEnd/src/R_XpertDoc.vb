Option Compare Text

Imports System.Data.SqlClient
Imports System.Reflection.Assembly
Imports ADODB
Imports System.IO
Imports System.Diagnostics

Public Class R_XpertDoc

    Public Shared Sub R_GenerateDocument(pcWorkingDirectory As String, pcTemplateFile As String, poDataTable As DataTable,
                                         pcXDCommand As String, pcResultFile As String)

        Dim loException As New R_Common.R_Exception
        Dim loR_Recordset As Recordset = Nothing
        Dim lcXMLFilePath As String = ""

        Dim loProcess As Process = Nothing
        Dim loProcessInfo As New ProcessStartInfo

        Try
            ' The XML goes beside the result file under the same base name, e.g.
            ' "C:\out\Report.docx" gives "C:\out\Report.xml".
            lcXMLFilePath = Path.Combine(Path.GetDirectoryName(pcResultFile),
                                              Path.GetFileNameWithoutExtension(pcResultFile).Trim + ".xml")
            ' A leftover file from an earlier run is removed first, because ADO's Save will not
            ' overwrite an existing file.
            If File.Exists(lcXMLFilePath) Then
                File.Delete(lcXMLFilePath)
            End If

            loR_Recordset = ConvertToRecordset(poDataTable)
            loR_Recordset.Save(lcXMLFilePath, PersistFormatEnum.adPersistXML)

            ' The arguments are, in order: template, XML path, command and result file. Each value
            ' is wrapped in double quotes unless it already contains one, so paths with spaces
            ' stay as a single argument.
            Dim lcArgument As String = CType(IIf(pcTemplateFile.Contains(Chr(34)),
                                                  pcTemplateFile.Trim,
                                                  String.Format(" ""{0}""", pcTemplateFile.Trim)), String)
            lcArgument += String.Format(" ""{0}""", lcXMLFilePath.Trim)
            lcArgument += " " + IIf(pcXDCommand.Contains(Chr(34)),
                                    pcXDCommand.Trim,
                                    String.Format("""{0}""", pcXDCommand.Trim))
            lcArgument += " " + IIf(pcResultFile.Contains(Chr(34)),
                                    pcResultFile.Trim,
                                    String.Format("""{0}""", pcResultFile.Trim))

            loProcess = New Process
            loProcessInfo = New ProcessStartInfo
            loProcessInfo.UseShellExecute = False
            loProcessInfo.CreateNoWindow = True
            loProcessInfo.WorkingDirectory = pcWorkingDirectory
            loProcessInfo.FileName = Path.Combine(pcWorkingDirectory, "R_XpertDocConsole.exe")
            loProcessInfo.Arguments = lcArgument
            ' Standard output is redirected so the tool's messages can be inspected below.
            loProcessInfo.RedirectStandardOutput = True
            loProcess.StartInfo = loProcessInfo

            loProcess.Start()

            Dim lcOutput As String
            ' The output is read to the end before WaitForExit, so the child cannot block on a
            ' full output buffer while this call waits for it to exit.
            lcOutput = loProcess.StandardOutput.ReadToEnd()
            loProcess.WaitForExit()

            ' Failure is judged only from the text. Any output containing "error" in any casing
            ' becomes the exception message, and the exit code is not checked.
            If lcOutput.ToLower().Contains("error") Then
                Throw New Exception(lcOutput)
            End If

        Catch ex As Exception
            ' The exception is held rather than rethrown, so the Finally cleanup always runs
            ' before the error is raised at the end of the method.
            loException.Add(ex)
        Finally
            If loR_Recordset IsNot Nothing Then
                ' State 1 is adStateOpen, so only an open recordset is closed.
                If loR_Recordset.State = 1 Then
                    loR_Recordset.Close()
                    loR_Recordset = Nothing
                End If
            End If
            If loProcessInfo IsNot Nothing Then
                loProcessInfo = Nothing
            End If
            If loProcess IsNot Nothing Then
                loProcess.Dispose()
                loProcess = Nothing
            End If

            ' The temporary XML is removed whether or not generation succeeded. A failed delete is
            ' ignored so that it cannot hide the real error.
            If File.Exists(lcXMLFilePath) Then
                Try
                    File.Delete(lcXMLFilePath)
                Catch ex As Exception

                End Try
            End If
        End Try

        loException.ThrowExceptionIfErrors()
    End Sub

    ''' <summary>
    ''' Builds a disconnected client-side recordset. Fields are appended before Open in column
    ''' order, so the field at each index matches the DataTable column at that index when rows are
    ''' copied.
    ''' </summary>
    Private Shared Function ConvertToRecordset(inTable As DataTable) As Recordset
        Dim result As New Recordset()
        result.CursorLocation = CursorLocationEnum.adUseClient

        Dim resultFields As ADODB.Fields = result.Fields
        Dim inColumns As System.Data.DataColumnCollection = inTable.Columns

        For Each inColumn As System.Data.DataColumn In inColumns
            resultFields.Append(inColumn.ColumnName,
                TranslateType(inColumn.DataType),
                inColumn.MaxLength,
                If(inColumn.AllowDBNull,
                    FieldAttributeEnum.adFldIsNullable,
                    FieldAttributeEnum.adFldUnspecified),
                Nothing)
        Next

        ' Opening with Missing for both source and connection creates an in-memory recordset from
        ' the appended fields.
        result.Open(System.Reflection.Missing.Value,
                    System.Reflection.Missing.Value,
                    CursorTypeEnum.adOpenStatic,
                    LockTypeEnum.adLockOptimistic, 0)

        For Each inRow As System.Data.DataRow In inTable.Rows
            result.AddNew(System.Reflection.Missing.Value,
                          System.Reflection.Missing.Value)
            For columnIndex As Integer = 0 To inColumns.Count - 1
                resultFields(columnIndex).Value = inRow(columnIndex)
            Next
        Next

        Return result
    End Function

    ''' <summary>
    ''' Matches the column's full type name, e.g. "System.Int32" becomes adInteger. Decimal maps to
    ''' adCurrency, and any unlisted type such as String or Guid falls through to adVarChar.
    ''' </summary>
    Private Shared Function TranslateType(columnType As Type) As DataTypeEnum
        Dim result = columnType.UnderlyingSystemType.ToString()
        If result = "System.Boolean" Then
            Return DataTypeEnum.adBoolean
        ElseIf result = "System.Byte" Then
            Return DataTypeEnum.adUnsignedTinyInt
        ElseIf result = "System.Char" Then
            Return DataTypeEnum.adChar
        ElseIf result = "System.DateTime" Then
            Return DataTypeEnum.adDate
        ElseIf result = "System.Decimal" Then
            Return DataTypeEnum.adCurrency
        ElseIf result = "System.Double" Then
            Return DataTypeEnum.adDouble
        ElseIf result = "System.Int16" Then
            Return DataTypeEnum.adSmallInt
        ElseIf result = "System.Int32" Then
            Return DataTypeEnum.adInteger
        ElseIf result = "System.Int64" Then
            Return DataTypeEnum.adBigInt
        ElseIf result = "System.SByte" Then
            Return DataTypeEnum.adTinyInt
        ElseIf result = "System.Single" Then
            Return DataTypeEnum.adSingle
        ElseIf result = "System.UInt16" Then
            Return DataTypeEnum.adUnsignedSmallInt
        ElseIf result = "System.UInt32" Then
            Return DataTypeEnum.adUnsignedInt
        ElseIf result = "System.UInt64" Then
            Return DataTypeEnum.adUnsignedBigInt
        Else
            Return DataTypeEnum.adVarChar
        End If
    End Function
End Class
