' Stand-in for Microsoft.Office.Interop.Excel: an "Excel" that opens XML spreadsheets (SpreadsheetML 2003, as the
' pivot grid's ExcelML export writes them) and exports their cells as a PDF table per worksheet (iTextSharp).
Imports System.IO
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Public Enum XlFixedFormatType
    xlTypePDF = 0
    xlTypeXPS = 1
End Enum

Public Enum XlFixedFormatQuality
    xlQualityStandard = 0
    xlQualityMinimum = 1
End Enum

''' <summary>
''' The spreadsheet program.
''' </summary>
Public Class Application
    ''' <summary>
    ''' Stored but read nowhere in this stub, whereas in Excel False stops the window from redrawing
    ''' while code runs.
    ''' </summary>
    Public Property ScreenUpdating As Boolean = True
    Public ReadOnly Property Workbooks As New Workbooks

    ''' <summary>
    ''' Closes every open workbook without saving.
    ''' </summary>
    Public Sub Quit()
        For Each loWorkbook As Workbook In Workbooks._oOpen.ToList
            loWorkbook.Close(False)
        Next
    End Sub
End Class

''' <summary>
''' The open workbooks.
''' </summary>
Public Class Workbooks
    Friend ReadOnly _oOpen As New List(Of Workbook)

    ''' <summary>
    ''' Opens an XML spreadsheet file; any other file fails to open.
    ''' </summary>
    Public Function Open(Filename As String, Optional UpdateLinks As Object = Nothing, Optional [ReadOnly] As Object = Nothing) As Workbook
        ' UpdateLinks and ReadOnly are ignored here, and a file that cannot be opened raises an
        ' IOException, where Excel interop reports a COMException.
        Dim loWorkbook As New Workbook(Me, Filename)
        _oOpen.Add(loWorkbook)
        Return loWorkbook
    End Function
End Class

''' <summary>
''' An open workbook: its worksheets as rows of (column, text, merged columns) cells.
''' </summary>
Public Class Workbook

#Region "Variable"
    Private ReadOnly _oWorkbooks As Workbooks
    Private ReadOnly _oSheets As New List(Of KeyValuePair(Of String, List(Of List(Of Tuple(Of Integer, String, Integer)))))
#End Region

    Friend Sub New(poWorkbooks As Workbooks, pcFileName As String)
        Dim loSs As XNamespace = "urn:schemas-microsoft-com:office:spreadsheet"
        Dim loXml As XDocument
        Try
            loXml = XDocument.Load(pcFileName)
        Catch ex As Exception When TypeOf ex Is System.Xml.XmlException OrElse TypeOf ex Is IOException
            Throw New IOException("Excel cannot open the file '" & pcFileName & "': it is not an XML spreadsheet or cannot be read.", ex)
        End Try
        If loXml.Root.Name <> loSs + "Workbook" Then Throw New IOException("Excel cannot open the file '" & pcFileName & "': it is not an XML spreadsheet.")
        _oWorkbooks = poWorkbooks
        FullName = Path.GetFullPath(pcFileName)
        For Each loSheet As XElement In loXml.Root.Elements(loSs + "Worksheet")
            Dim loRows As New List(Of List(Of Tuple(Of Integer, String, Integer)))
            For Each loRow As XElement In loSheet.Elements(loSs + "Table").Elements(loSs + "Row")
                ' ss:Index (1-based) skips empty rows and cells.
                Dim liRow As Integer = If(CType(loRow.Attribute(loSs + "Index"), Integer?), loRows.Count + 1)
                While loRows.Count < liRow
                    loRows.Add(New List(Of Tuple(Of Integer, String, Integer)))
                End While
                Dim liColumn As Integer = 1
                For Each loCell As XElement In loRow.Elements(loSs + "Cell")
                    liColumn = If(CType(loCell.Attribute(loSs + "Index"), Integer?), liColumn)
                    Dim liSpan As Integer = 1 + If(CType(loCell.Attribute(loSs + "MergeAcross"), Integer?), 0)
                    loRows(liRow - 1).Add(Tuple.Create(liColumn, If(CStr(loCell.Element(loSs + "Data")), ""), liSpan))
                    liColumn += liSpan
                Next
            Next
            _oSheets.Add(New KeyValuePair(Of String, List(Of List(Of Tuple(Of Integer, String, Integer))))(CStr(loSheet.Attribute(loSs + "Name")), loRows))
        Next
    End Sub

    Public ReadOnly Property FullName As String

    ''' <summary>
    ''' Writes the worksheets to a PDF file: per worksheet its name and a table of its cells (merged cells span their
    ''' columns). Without Filename the workbook's path with ".pdf" is used. Only xlTypePDF is supported.
    ''' </summary>
    Public Sub ExportAsFixedFormat(Type As XlFixedFormatType, Optional Filename As Object = Nothing, Optional Quality As Object = Nothing,
                                   Optional IncludeDocProperties As Object = Nothing, Optional IgnorePrintAreas As Object = Nothing,
                                   Optional From As Object = Nothing, Optional [To] As Object = Nothing,
                                   Optional OpenAfterPublish As Object = Nothing, Optional FixedFormatExtClassPtr As Object = Nothing)
        ' Quality, IgnorePrintAreas, From, To and OpenAfterPublish are ignored in this stub, so
        ' every worksheet is written and the PDF is never opened afterwards, whereas Excel honours
        ' these arguments and can also export XPS.
        If Type <> XlFixedFormatType.xlTypePDF Then Throw New NotSupportedException("Only xlTypePDF is supported.")
        Dim lcTarget As String = If(TypeOf Filename Is String, CStr(Filename), Path.ChangeExtension(FullName, ".pdf"))
        Dim loDocument As New Document(PageSize.A4.Rotate(), 28, 28, 28, 28)
        Using loStream As New FileStream(lcTarget, FileMode.Create)
            PdfWriter.GetInstance(loDocument, loStream)
            If TypeOf IncludeDocProperties Is Boolean AndAlso CBool(IncludeDocProperties) Then loDocument.AddTitle(Path.GetFileNameWithoutExtension(FullName))
            loDocument.Open()
            Dim loCellFont As New Font(Font.HELVETICA, 8)
            For Each loSheet In _oSheets
                loDocument.Add(New Paragraph(loSheet.Key, New Font(Font.HELVETICA, 11, Font.BOLD)) With {.SpacingAfter = 6})
                Dim liColumns As Integer = loSheet.Value.SelectMany(Function(r) r).Select(Function(c) c.Item1 + c.Item3 - 1).DefaultIfEmpty(0).Max
                If liColumns = 0 Then Continue For
                Dim loTable As New PdfPTable(liColumns) With {.WidthPercentage = 100}
                For Each loRow As List(Of Tuple(Of Integer, String, Integer)) In loSheet.Value
                    Dim liColumn As Integer = 1
                    For Each loCell As Tuple(Of Integer, String, Integer) In loRow
                        For liEmpty As Integer = liColumn To loCell.Item1 - 1
                            loTable.AddCell(New Phrase("", loCellFont))
                        Next
                        loTable.AddCell(New PdfPCell(New Phrase(loCell.Item2, loCellFont)) With {.Colspan = loCell.Item3})
                        liColumn = loCell.Item1 + loCell.Item3
                    Next
                    For liEmpty As Integer = liColumn To liColumns
                        loTable.AddCell(New Phrase("", loCellFont))
                    Next
                Next
                loDocument.Add(loTable)
            Next
            If _oSheets.Count = 0 Then loDocument.Add(New Paragraph(Path.GetFileName(FullName)))
            loDocument.Close()
        End Using
    End Sub

    Public Sub Close(Optional SaveChanges As Object = Nothing)
        ' SaveChanges is ignored and nothing is written back, whereas Excel saves the workbook
        ' when it is True.
        _oWorkbooks._oOpen.Remove(Me)
    End Sub

End Class
