' Stand-in for the Crystal Reports runtime, namespace CrystalDecisions.Windows.Forms: the report viewer control, which
' shows the report's text (as printed) with a group tree of its tables and sub-reports, and export and print buttons.
Imports System.Drawing.Printing
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Namespace CrystalDecisions.Windows.Forms

    ''' <summary>
    ''' The viewer's group tree.
    ''' </summary>
    Public Class TotallerTreeView
        Inherits TreeView
    End Class

    Public Class CrystalReportViewer
        Inherits UserControl

#Region "Variable"
        Private ReadOnly _oToolStrip As New ToolStrip With {.Dock = DockStyle.Top}
        Private ReadOnly _oTree As New TotallerTreeView With {.Dock = DockStyle.Left, .Width = 180}
        Private ReadOnly _oPage As New TextBox With {.Multiline = True, .ReadOnly = True, .WordWrap = False, .ScrollBars = ScrollBars.Both,
                                                     .Dock = DockStyle.Fill, .Font = New Font(FontFamily.GenericMonospace, 9)}
        Private ReadOnly _oExport, _oPrint, _oGroupTree As ToolStripItem
        Private _oReportSource As Object
#End Region

        Public Sub New()
            Controls.Add(_oPage)
            Controls.Add(_oTree)
            Controls.Add(_oToolStrip)
            _oExport = _oToolStrip.Items.Add("Export", Nothing, AddressOf _Export)
            _oPrint = _oToolStrip.Items.Add("Print", Nothing, AddressOf _Print)
            _oGroupTree = _oToolStrip.Items.Add("Group Tree", Nothing, Sub() _oTree.Visible = Not _oTree.Visible)
            AddHandler _oTree.AfterSelect,
                Sub(sender As Object, e As TreeViewEventArgs)
                    _oPage.Select(Math.Max(0, _oPage.Text.IndexOf(CStr(e.Node.Tag))), 0)
                    _oPage.ScrollToCaret()
                End Sub
        End Sub

#Region "Property"
        Public Property ShowExportButton As Boolean
            Get
                Return _oExport.Available
            End Get
            Set(value As Boolean)
                _oExport.Available = value
            End Set
        End Property

        Public Property ShowPrintButton As Boolean
            Get
                Return _oPrint.Available
            End Get
            Set(value As Boolean)
                _oPrint.Available = value
            End Set
        End Property

        Public Property ShowGroupTreeButton As Boolean
            Get
                Return _oGroupTree.Available
            End Get
            Set(value As Boolean)
                _oGroupTree.Available = value
            End Set
        End Property

        ''' <summary>
        ''' The viewer has no refresh, copy, parameter panel or drill-down; these settings are kept only.
        ''' </summary>
        Public Property ShowRefreshButton As Boolean
        Public Property ShowCopyButton As Boolean
        Public Property ShowParameterPanelButton As Boolean
        Public Property EnableDrillDown As Boolean
        Public Property EnableRefresh As Boolean
        Public Property ReuseParameterValuesOnRefresh As Boolean
        Public Property ActiveViewIndex As Integer

        ''' <summary>
        ''' The ReportDocument shown.
        ''' </summary>
        Public Property ReportSource As Object
            Get
                Return _oReportSource
            End Get
            Set(value As Object)
                _oReportSource = value
                Dim loReport As ReportDocument = TryCast(value, ReportDocument)
                ' Any value other than a ReportDocument, such as a report file path, gives an
                ' empty page in this stub, whereas the Crystal Reports viewer also loads and shows
                ' a report from a file path set as ReportSource.
                _oPage.Text = If(loReport Is Nothing, "", ReportRenderer.ToText(loReport))
                _oPage.Select(0, 0)
                _oTree.Nodes.Clear()
                For Each lcLine As String In _oPage.Lines.Where(Function(x) x.StartsWith("[") OrElse x.StartsWith("=== "))
                    _oTree.Nodes.Add(New TreeNode(lcLine.Trim("["c, "]"c, "="c, " "c)) With {.Tag = lcLine})
                Next
            End Set
        End Property
#End Region

#Region "Method"
        Private Sub _Export()
            ' Only PDF and the report's own format are offered here, unlike the Crystal Reports
            ' viewer's export dialog, which also lists formats such as Word, Excel and rich text.
            Using loDialog As New SaveFileDialog With {.Filter = "PDF (*.pdf)|*.pdf|Report (*.rpt)|*.rpt"}
                If loDialog.ShowDialog(Me) = DialogResult.OK Then
                    DirectCast(_oReportSource, ReportDocument).ExportToDisk(If(loDialog.FilterIndex = 2, ExportFormatType.CrystalReport, ExportFormatType.PortableDocFormat), loDialog.FileName)
                End If
            End Using
        End Sub

        Private Sub _Print()
            Using loDialog As New PrintDialog With {.PrinterSettings = New PrinterSettings, .AllowSomePages = True}
                If loDialog.ShowDialog(Me) = DialogResult.OK Then
                    DirectCast(_oReportSource, ReportDocument).PrintToPrinter(loDialog.PrinterSettings, loDialog.PrinterSettings.DefaultPageSettings, False)
                End If
            End Using
        End Sub
#End Region

    End Class

End Namespace
