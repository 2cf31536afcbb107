' Stand-in for the Crystal Reports runtime: renders a report and its sub-reports (title, "name: value" per parameter,
' a table per data table) as a PDF (iTextSharp), as text for the viewer, or on a printer (PrintDocument).
Imports System.Drawing.Printing
Imports System.Globalization
Imports System.IO
Imports CrystalDecisions.Shared
Imports iTextSharp.text.pdf
Imports Pdf = iTextSharp.text

Namespace CrystalDecisions.CrystalReports.Engine

    Friend Module ReportRenderer

        Friend Function ValueText(poValue As Object) As String
            Return Convert.ToString(poValue, CultureInfo.CurrentCulture)
        End Function

        Friend Sub WritePdf(poReport As ReportDocument, pcFileName As String)
            Dim loDocument As New Pdf.Document(Pdf.PageSize.A4, 36, 36, 36, 36)
            Using loStream As New FileStream(pcFileName, FileMode.Create)
                PdfWriter.GetInstance(loDocument, loStream)
                loDocument.Open()
                For Each loReport As ReportDocument In {poReport}.Concat(poReport.Subreports)
                    loDocument.Add(New Pdf.Paragraph(If(loReport._oTitle.Text = "", loReport.Name, loReport._oTitle.Text), _PdfFont(loReport._oTitle.Font)) With {.SpacingBefore = 8, .SpacingAfter = 4})
                    For Each loField As ParameterField In loReport._oParameters
                        loDocument.Add(New Pdf.Paragraph(loField.Name & ": " & ValueText(loField.Value), New Pdf.Font(Pdf.Font.HELVETICA, 9)))
                    Next
                    For Each loTable As Table In loReport.Database.Tables.Where(Function(x) x._oColumns.Count > 0)
                        Dim loPdfTable As New PdfPTable(loTable._oColumns.Count) With {.WidthPercentage = 100, .HeaderRows = 1, .SpacingBefore = 6}
                        For Each loColumn As ReportColumn In loTable._oColumns
                            loPdfTable.AddCell(New Pdf.Phrase(loColumn.Heading.Text, _PdfFont(loColumn.Heading.Font)))
                        Next
                        For Each loRow As String() In loTable.GetTextRows()
                            For liColumn As Integer = 0 To loRow.Length - 1
                                loPdfTable.AddCell(New Pdf.Phrase(loRow(liColumn), _PdfFont(loTable._oColumns(liColumn).Field.Font)))
                            Next
                        Next
                        loDocument.Add(loPdfTable)
                    Next
                Next
                loDocument.Close()
            End Using
        End Sub

        ''' <summary>
        ''' The report as text: a "=== name ===" line starts each sub-report and a "[table]" line each table.
        ''' </summary>
        Friend Function ToText(poReport As ReportDocument) As String
            Dim loText As New Text.StringBuilder
            For Each loReport As ReportDocument In {poReport}.Concat(poReport.Subreports)
                If loReport IsNot poReport Then loText.AppendLine().AppendLine("=== " & loReport.Name & " ===")
                loText.AppendLine(loReport._oTitle.Text)
                For Each loField As ParameterField In loReport._oParameters
                    loText.AppendLine(loField.Name & ": " & ValueText(loField.Value))
                Next
                For Each loTable As Table In loReport.Database.Tables.Where(Function(x) x._oColumns.Count > 0)
                    loText.AppendLine().AppendLine("[" & loTable.Name & "]")
                    loText.AppendLine(String.Join(" | ", loTable._oColumns.Select(Function(c) c.Heading.Text)))
                    For Each loRow As String() In loTable.GetTextRows()
                        loText.AppendLine(String.Join(" | ", loRow))
                    Next
                Next
            Next
            Return loText.ToString
        End Function

        ''' <summary>
        ''' Prints the report's text, page by page within the margins; a SomePages range prints only those pages.
        ''' </summary>
        Friend Sub Print(poReport As ReportDocument, poPrinterSettings As PrinterSettings, poPageSettings As PageSettings)
            Dim lcLines As String() = ToText(poReport).Replace(vbCr, "").Split(ControlChars.Lf)
            Dim llSomePages As Boolean = poPrinterSettings.PrintRange = PrintRange.SomePages
            Dim liLine As Integer = 0
            Dim liPage As Integer = 0
            Using loDocument As New PrintDocument With {.PrinterSettings = poPrinterSettings, .DefaultPageSettings = poPageSettings, .DocumentName = poReport.Name},
                  loFont As New Font(FontFamily.GenericMonospace, 9)
                AddHandler loDocument.PrintPage,
                    Sub(sender As Object, e As PrintPageEventArgs)
                        Dim lnLineHeight As Single = loFont.GetHeight(e.Graphics)
                        Dim liPerPage As Integer = Math.Max(1, CInt(Math.Floor(e.MarginBounds.Height / lnLineHeight)))
                        If liPage = 0 AndAlso llSomePages Then
                            liPage = poPrinterSettings.FromPage - 1
                            liLine = liPage * liPerPage
                        End If
                        liPage += 1
                        For liRow As Integer = 0 To liPerPage - 1
                            If liLine >= lcLines.Length Then Exit For
                            e.Graphics.DrawString(lcLines(liLine), loFont, Brushes.Black, e.MarginBounds.Left, e.MarginBounds.Top + liRow * lnLineHeight)
                            liLine += 1
                        Next
                        e.HasMorePages = liLine < lcLines.Length AndAlso Not (llSomePages AndAlso liPage >= poPrinterSettings.ToPage)
                    End Sub
                loDocument.Print()
            End Using
        End Sub

        ''' <summary>
        ''' Only the size and style of the given font are kept and the family is always Helvetica,
        ''' whereas Crystal Reports exports with the fonts set in the report.
        ''' </summary>
        Private Function _PdfFont(poFont As Font) As Pdf.Font
            Return New Pdf.Font(Pdf.Font.HELVETICA, poFont.SizeInPoints, CInt(poFont.Style))
        End Function

    End Module

End Namespace
