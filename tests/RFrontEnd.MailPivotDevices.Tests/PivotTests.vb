Imports System.IO
Imports R_Common
Imports R_FrontEnd
Imports Telerik.Pivot.Core
Imports Telerik.WinControls.UI
Imports Xunit

''' <summary>
''' R_PivotButton opens R_PivotForm over the caller's list with the program's template (totals, chart,
''' exports); a template is saved through R_PivotFormSave and deleted, the dropdown (R_PivotTemplateDropDownListUC) reloaded.
''' </summary>
<Collection("UI")>
Public Class PivotTests

    ''' <summary>
    ''' The pivot binds these rows by property name: Region down, Quarter across and Amount summed,
    ''' matching the seeded template.
    ''' </summary>
    Public Class SalesRow
        Public Property Region As String
        Public Property Quarter As String
        Public Property Amount As Decimal
    End Class

    ''' <summary>
    ''' The same id is used by the seeded template and by the button's parameter, so the form finds
    ''' DEFAULT for this program.
    ''' </summary>
    Private Const C_Program As String = "SAL00100"

    ''' <summary>The program's initial ("SYSTEM") template: Region down, Quarter across, sum of Amount.</summary>
    Private Shared Sub SeedSystemTemplate()
        ' The layout comes from a throwaway RadPivotGrid saved to memory; its bytes become the
        ' template data stored for user SYSTEM under id DEFAULT.
        Dim loLayout As New MemoryStream
        Using loGrid As New RadPivotGrid
            loGrid.RowGroupDescriptions.Add(New PropertyGroupDescription With {.PropertyName = "Region"})
            loGrid.ColumnGroupDescriptions.Add(New PropertyGroupDescription With {.PropertyName = "Quarter"})
            loGrid.AggregateDescriptions.Add(New PropertyAggregateDescription With {.PropertyName = "Amount"})
            loGrid.SaveLayout(loLayout)
        End Using
        Dim loClient = R_ServiceClientWrapper.R_GetServiceClient(Of IR_PivotService, R_PivotServiceClient)(e_ServiceClientType.RegularService, "Helper/R_PivotService.svc")
        loClient.Svc_R_SavePivotTemplate(New R_PivotPar With {.CCOMPANY_ID = R_GlobalVar.CompId, .CUSER_ID = "SYSTEM", .CPROGRAM_ID = C_Program,
                                                              .CTEMPLATE_ID = "DEFAULT", .OTEMPLATE_DATA = loLayout.ToArray(), .CBY = "SYSTEM"}, "INITPIVOT")
    End Sub

    Private Shared Function NewPivotButton() As R_PivotButton
        Dim loButton As New R_PivotButton
        ' R_GetParameter supplies company, user and program, and R_GetData hands the three rows to
        ' the form.
        AddHandler loButton.R_GetParameter, Sub(ByRef poPar As R_PivotFormPar) poPar = New R_PivotFormPar With {
            .CCOMPANY_ID = R_GlobalVar.CompId, .CCURRENT_USER = R_GlobalVar.UserId, .CPROGRAM_ID = C_Program, .LCURRENT_USER_BROADCAST = True}
        AddHandler loButton.R_GetData, Sub(ByRef poData As Object) poData = New List(Of SalesRow) From {
            New SalesRow With {.Region = "North", .Quarter = "Q1", .Amount = 100},
            New SalesRow With {.Region = "North", .Quarter = "Q2", .Amount = 50},
            New SalesRow With {.Region = "South", .Quarter = "Q1", .Amount = 30}}
        Return loButton
    End Function

    ''' <summary>The newest export file with the extension.</summary>
    Private Shared Function Newest(pcExtension As String) As String
        ' Picks the export files named Pivot-* in ExportExcel and takes the newest by last write
        ' time; Last throws when none exists.
        Return New DirectoryInfo("ExportExcel").GetFiles("Pivot-*" & pcExtension).OrderBy(Function(x) x.LastWriteTimeUtc).Last().FullName
    End Function

    <Fact>
    Public Sub PivotButton_ShowsTotalsAndChart_AndExportsExcelAndPdf()
        ' Seeded before each test, so the form opens with the Region/Quarter/Amount layout.
        SeedSystemTemplate()
        Dim loButton As R_PivotButton = NewPivotButton()
        Dim laLegend As String() = Nothing
        Dim lcSheet As String = Nothing
        Dim loShown = Ui.Run(loButton, AddressOf loButton.PerformClick,
               Sub(f)
                   Dim loChart = Ui.Find(Of RadChartView)(f, "rrcvPivot")
                   ' The chart fills after the form is shown, so the test waits for its series
                   ' before reading the legend.
                   Ui.WaitFor(Function() loChart.Series.Count > 0)
                   laLegend = loChart.ChartElement.LegendElement.StackElement.Children.OfType(Of LightVisualElement).Select(Function(e) e.Text).ToArray()
                   ' The form ships both export buttons hidden (Visible = False in its designer); shown here to run the exports.
                   Ui.Find(Of RadButton)(f, "rrbExportToExcel").Visible = True
                   Ui.Find(Of RadButton)(f, "btnExportPDF").Visible = True
                   Ui.Find(Of RadButton)(f, "rrbExportToExcel").PerformClick()
                   ' The Excel export is read as XML right after the click.
                   lcSheet = File.ReadAllText(Newest(".xls"))
                   Threading.Thread.Sleep(1000)
                   Ui.Find(Of RadButton)(f, "btnExportPDF").PerformClick()
                   f.Close()
               End Sub)
        ' The legend entries are expected to be the row groups, in order.
        Assert.Equal({"North", "South"}, laLegend)
        Dim laCells As String() = XDocument.Parse(lcSheet).Descendants().Where(Function(x) x.Name.LocalName = "Data").Select(Function(x) x.Value).ToArray()
        ' Worked totals: North is 100+50=150; South has only Q1 30, so its Q2 cell is empty; the
        ' column totals are Q1 100+30=130 and Q2 50, and the grand total is 180.
        Assert.Equal({"Row Labels", "Q1", "Q2", "Grand Total", "North", "100", "50", "150", "South", "30", "", "30", "Grand Total", "130", "50", "180"}, laCells)
        ' Every PDF file begins with "%PDF".
        Assert.Equal("%PDF", File.ReadAllText(Newest(".pdf")).Substring(0, 4))
        Assert.Contains(loShown, Function(x) x.Contains("exported to PDF"))
    End Sub

    <Fact>
    Public Sub PivotForm_SavesItsLayoutAsTemplate_AndDeletesIt()
        SeedSystemTemplate()
        Dim loButton As R_PivotButton = NewPivotButton()
        Dim leSaved, leAfterDelete As TotalsPos
        Dim llSystemDeletable, llDeletable As Boolean
        Dim laLeft As String() = Nothing
        ' Answers follow modal order: the save-as dialog gets MINE, the next modal gets OK and the
        ' delete confirmation gets Yes.
        Dim loShown = Ui.Run(loButton, AddressOf loButton.PerformClick,
               Sub(f)
                   Dim loPivot = Ui.Find(Of RadPivotGrid)(f, "rrpgPivot")
                   Dim loDock = Ui.Find(Of Docking.RadDock)(f, "RadDock1")
                   loDock.ActiveWindow = Ui.Find(Of Docking.DockWindow)(f, "ToolWindowOption")
                   ' Row grand totals are switched off before saving, so the saved template
                   ' differs from DEFAULT.
                   Ui.Find(Of RadRadioButton)(f, "rrrbRGTNone").PerformClick()
                   loDock.ActiveWindow = Ui.Find(Of Docking.DockWindow)(f, "ToolWindowTemplate")
                   ' Delete is expected to be disabled while the system template is selected and
                   ' enabled once MINE is saved.
                   llSystemDeletable = Ui.Find(Of Control)(f, "rrgbDeleteTemplate").Enabled
                   Ui.Find(Of RadButton)(f, "rpuSave").PerformClick()
                   leSaved = loPivot.RowGrandTotalsPosition
                   llDeletable = Ui.Find(Of Control)(f, "rrgbDeleteTemplate").Enabled
                   ' Deleting MINE is expected to bring row grand totals back to Last and to leave
                   ' DEFAULT as the only dropdown item.
                   Ui.Find(Of RadButton)(f, "rrbDelete").PerformClick()
                   leAfterDelete = loPivot.RowGrandTotalsPosition
                   laLeft = Ui.Find(Of RadDropDownList)(f, "R_RadDropDownList1").Items.Select(Function(x) x.Text).ToArray()
                   f.Close()
               End Sub,
               Sub(f)
                   Ui.Find(Of Control)(f, "rrtbSaveAs").Text = "MINE"
                   Ui.Find(Of RadButton)(f, "rrbSaveAs").PerformClick()
               End Sub,
               Sub(f) f.DialogResult = DialogResult.OK,
               Sub(f) f.DialogResult = DialogResult.Yes)
        Assert.Contains(loShown, Function(x) x.Contains("The template has been saved."))
        Assert.Equal(TotalsPos.None, leSaved)
        Assert.False(llSystemDeletable)
        Assert.True(llDeletable)
        Assert.Equal(TotalsPos.Last, leAfterDelete)
        Assert.Equal({"DEFAULT"}, laLeft)
    End Sub

End Class
