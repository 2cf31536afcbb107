' Stand-in for the pivot export of the third-party WinForms UI library that R_FrontEnd is built on
' (namespace Telerik.WinControls.UI.Export): writes what a pivot grid shows to an XML Spreadsheet 2003 file.
Imports System.Globalization

Namespace Telerik.WinControls.UI.Export

    ''' <summary>The cell being written.</summary>
    Public Class ExcelMLCellElement
        Public Property Text As String
    End Class

    ''' <summary>Data of one cell before it is written; Text and DataType ("String", "Number") may be changed.</summary>
    Public Class ExcelPivotCellExportingEventArgs
        Inherits EventArgs

        Public Sub New(poCell As ExcelMLCellElement, piRowIndex As Integer, piColumnIndex As Integer, pcDataType As String)
            Cell = poCell
            RowIndex = piRowIndex
            ColumnIndex = piColumnIndex
            DataType = pcDataType
        End Sub

        Public ReadOnly Property Cell As ExcelMLCellElement
        Public ReadOnly Property RowIndex As Integer
        Public ReadOnly Property ColumnIndex As Integer
        Public Property DataType As String
    End Class

    ''' <summary>
    ''' Exports a pivot grid as it is shown: the header row, then the rows with their header and value cells.
    ''' With ExportVisualSettings headers and totals are bold; ShowGridLines False hides the sheet's grid.
    ''' PivotExcelCellFormatting is raised for each cell before it is written.
    ''' </summary>
    Public Class PivotExportToExcelML
        Private ReadOnly _Grid As RadPivotGrid

        Public Event PivotExcelCellFormatting As EventHandler(Of ExcelPivotCellExportingEventArgs)

        Public Sub New(poGrid As RadPivotGrid)
            _Grid = poGrid
        End Sub

        Public Property SheetName As String = "Sheet1"
        Public Property ExportVisualSettings As Boolean
        Public Property ShowGridLines As Boolean = True

        Public Sub RunExport(pcFileName As String)
            Dim ss As XNamespace = "urn:schemas-microsoft-com:office:spreadsheet"
            ' The cells come from the stub grid's hosted DataGridView, while the library's
            ' RadPivotGrid has no DataGridView, so what is exported here is that grid's text and
            ' bold rows only.
            Dim loGrid As DataGridView = _Grid.Grid
            Dim loTable As New XElement(ss + "Table")
            Dim laHeader As Object() = loGrid.Columns.Cast(Of DataGridViewColumn).Select(Function(c) CObj(c.HeaderText)).ToArray()
            loTable.Add(RowXml(ss, 0, laHeader, "h"))
            For Each loRow As DataGridViewRow In loGrid.Rows
                Dim llTotal As Boolean = loRow.DefaultCellStyle.Font IsNot Nothing AndAlso loRow.DefaultCellStyle.Font.Bold
                loTable.Add(RowXml(ss, loRow.Index + 1, loRow.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value).ToArray(), If(llTotal, "t", Nothing)))
            Next
            Dim loOptions As New XElement(XNamespace.Get("urn:schemas-microsoft-com:office:excel") + "WorksheetOptions")
            If Not ShowGridLines Then loOptions.Add(New XElement(loOptions.Name.Namespace + "DoNotDisplayGridlines"))
            Dim loStyles As New XElement(ss + "Styles")
            If ExportVisualSettings Then
                loStyles.Add(New XElement(ss + "Style", New XAttribute(ss + "ID", "h"), New XElement(ss + "Font", New XAttribute(ss + "Bold", 1)),
                                          New XElement(ss + "Interior", New XAttribute(ss + "Color", "#D9D9D9"), New XAttribute(ss + "Pattern", "Solid"))),
                             New XElement(ss + "Style", New XAttribute(ss + "ID", "t"), New XElement(ss + "Font", New XAttribute(ss + "Bold", 1))))
            End If
            Dim loBook As New XDocument(New XProcessingInstruction("mso-application", "progid=""Excel.Sheet"""),
                New XElement(ss + "Workbook", New XAttribute("xmlns", ss.NamespaceName), New XAttribute(XNamespace.Xmlns + "ss", ss.NamespaceName), loStyles,
                             New XElement(ss + "Worksheet", New XAttribute(ss + "Name", SheetName), loTable, loOptions)))
            loBook.Save(pcFileName)
        End Sub

        Private Function RowXml(ss As XNamespace, piRow As Integer, paValues As Object(), pcStyle As String) As XElement
            Dim loRow As New XElement(ss + "Row")
            For liColumn As Integer = 0 To paValues.Length - 1
                Dim loValue As Object = paValues(liColumn)
                Dim llNumber As Boolean = loValue IsNot Nothing AndAlso Type.GetTypeCode(loValue.GetType()) >= TypeCode.SByte AndAlso Type.GetTypeCode(loValue.GetType()) <= TypeCode.Decimal
                Dim loArgs As New ExcelPivotCellExportingEventArgs(New ExcelMLCellElement With {.Text = Convert.ToString(loValue, CultureInfo.InvariantCulture)},
                                                                  piRow, liColumn, If(llNumber, "Number", "String"))
                RaiseEvent PivotExcelCellFormatting(Me, loArgs)
                Dim lnNumber As Double
                Dim lcType As String = If(loArgs.DataType = "Number" AndAlso Double.TryParse(loArgs.Cell.Text, NumberStyles.Float, CultureInfo.InvariantCulture, lnNumber), "Number", "String")
                Dim loCell As New XElement(ss + "Cell", New XElement(ss + "Data", New XAttribute(ss + "Type", lcType), loArgs.Cell.Text))
                If ExportVisualSettings AndAlso pcStyle IsNot Nothing Then loCell.Add(New XAttribute(ss + "StyleID", pcStyle))
                loRow.Add(loCell)
            Next
            Return loRow
        End Function
    End Class

End Namespace
