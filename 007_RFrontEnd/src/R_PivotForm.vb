' Lets a user explore a data set in a Telerik pivot grid with a linked chart, save its layout as
' named templates through a WCF pivot service, and export the grid to Excel or PDF. Other code
' passes rows in through fSetDataToPivot and context through R_Init_From_Master, which reads
' company, user, program and any current template into the form's fields and then picks the
' template to show. The load, save, update and delete handlers all share goPivotPar as the current
' template and gcCurrentUser as the owner check, so each one reloads the layout and re-derives
' which buttons are enabled. Option Compare Text makes every string "=" here case-insensitive,
' including the "SYSTEM" owner test and the "Number" data type test.
Option Compare Text
Imports Telerik.WinControls
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.UI.Docking
Imports Telerik.Pivot.Core
Imports Telerik.WinControls.UI.Export
Imports Telerik.Charting
Imports System.Reflection
Imports System.ServiceModel
Imports System.IO
Imports R_Common
Imports System.Configuration


Public Class R_PivotForm : Inherits R_FormBase
    ''' <summary>
    ''' One provider instance lives for the whole form, so each call to fSetDataToPivot only swaps
    ''' its ItemsSource.
    ''' </summary>
    Dim goDataSourceProvider As New LocalDataSourceProvider()
    ''' <summary>
    ''' Company, user and program context copied from R_PivotFormPar in R_Init_From_Master, stored
    ''' trimmed; it is reused for every template lookup and save.
    ''' </summary>
    Dim gcCompanyId As String = ""
    Dim gcCurrentUser As String = ""
    Dim gcProgramId As String = ""
    ''' <summary>
    ''' Whether this user may publish templates to others; it drives whether the broadcast checkbox
    ''' is enabled.
    ''' </summary>
    Dim glCurrentUserBroadcast As Boolean = False
    ''' <summary>
    ''' True when the "R_InitPivot" app setting is "INITIALIZE"; templates are then saved under the
    ''' user "SYSTEM" and template loading is switched off.
    ''' </summary>
    Dim glInitPivot As Boolean = False

    ''' <summary>
    ''' The template now shown in the grid. It is Nothing until a template is chosen, and Update and
    ''' Delete read its key, so they expect it to be set.
    ''' </summary>
    Dim goPivotPar As R_Common.R_PivotPar

    Private Const C_ServiceName As String = "Helper/R_PivotService.svc"
    ''' <summary>
    ''' Pointing the pivot grid at the provider again after changing ItemsSource makes the grid pick
    ''' up the new rows.
    ''' </summary>
    Friend Sub fSetDataToPivot(poData As Object)

        goDataSourceProvider.ItemsSource = poData
        rrpgPivot.DataProvider = goDataSourceProvider
    End Sub


    ''' <summary>
    ''' Returns the exported file's full path without its ".xls" extension, or an empty string if
    ''' anything failed; the error has already been shown by then. Callers treat an empty result as
    ''' failure, and the PDF handler appends ".xls" and ".pdf" to the returned value.
    ''' </summary>
    Private Function _ExportToExcel() As String
        Dim loEx As New R_Exception
        Dim lcResult As String = String.Empty

        Try
            ' The folder sits under the process's current working directory, not the executable's
            ' folder, and is created on first use.
            Dim path As String = System.IO.Directory.GetCurrentDirectory & "\ExportExcel"
            If Not IO.Directory.Exists(path) Then
                IO.Directory.CreateDirectory(path)
            End If
            Dim exporter As New PivotExportToExcelML(rrpgPivot)
            ' Each cell passes through Exporter_PivotExcelCellFormatting during RunExport, which
            ' can change its text and its Excel data type.
            AddHandler exporter.PivotExcelCellFormatting, AddressOf Exporter_PivotExcelCellFormatting

            ' The name has one-second resolution, as in "Pivot-yyyyMMdd-HHmmss.xls", so two
            ' exports within the same second target the same file.
            Dim lcFileName As String = System.IO.Directory.GetCurrentDirectory & "\ExportExcel\Pivot-" & Now.ToString("yyyyMMdd-HHmmss").Trim & ".xls"

            exporter.SheetName = "Exported From Pivot"
            exporter.ExportVisualSettings = True
            exporter.ShowGridLines = True
            exporter.RunExport(lcFileName)

            ' The path is rebuilt from the current directory and the bare file name, which gives
            ' the same folder and name as lcFileName but without ".xls".
            lcResult = System.IO.Directory.GetCurrentDirectory & "\ExportExcel\" & System.IO.Path.GetFileNameWithoutExtension(lcFileName)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            R_DisplayException(loEx)
        End If

        Return lcResult
    End Function


    Private Function GetResources(pcResID As String) As String
        ' Looks up a localized message by resource id from the "R_FrontEnd_msgrsc" resources,
        ' using the given class type to locate them.
        Return R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), pcResID, Nothing, "R_FrontEnd_msgrsc")
    End Function

    Sub New()

        ' The pivot localization provider is a static setting, so it is set before
        ' InitializeComponent builds the pivot grid and its labels.
        Telerik.WinControls.Localization.LocalizationProvider(Of PivotGridLocalizationProvider).CurrentProvider = New R_RadPivotLocalization()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        ' Column and row-header best fit runs after the base load, once the grid has been created
        ' and any initial data bound.
        MyBase.OnLoad(e)

        ' Refresh all Columns with the appropriate best fit size
        ' This is only needed after the control has been initialized with data initially and it is done automatically
        Me.rrpgPivot.PivotGridElement.BestFitHelper.BestFitColumns()

        ' Do similar for the row headers
        Me.rrpgPivot.PivotGridElement.BestFitHelper.BestFitRowHeaders()
    End Sub

#Region "Template Local Method"
    ''' <summary>
    ''' Runs when the save pop-up closes. On OK, poPopUpEntityResult is the template just saved, and
    ''' it becomes the selected and displayed template. In init mode nothing happens, because
    ''' template loading is disabled there.
    ''' </summary>
    Private Sub rpuSave_R_After_Open_Form(poPopUpResult As System.Windows.Forms.DialogResult, poPopUpEntityResult As Object) Handles rpuSave.R_After_Open_Form
        Dim loEx As New R_Exception

        Dim loResult As R_PivotPar
        Dim loSysPar As R_PivotPar
        Dim loMaintainSvc As R_PivotServiceClient = R_ServiceClientWrapper.R_GetServiceClient(Of IR_PivotService, R_PivotServiceClient)(e_ServiceClientType.RegularService, C_ServiceName)

        Try
            If poPopUpResult = DialogResult.OK Then
                If Not glInitPivot Then
                    rrgbLoadTemplate.Enabled = True
                    rrgbUpdateTemplate.Enabled = False
                    rrgbDeleteTemplate.Enabled = False

                    loSysPar = CType(poPopUpEntityResult, R_PivotPar)

                    ' The drop-down is refilled from the saved template's company, user and
                    ' program, so the new template is listed before it is selected.
                    R_PivotTemplateDropDownListUC1.R_LoadPivotTemplate(loSysPar)
                    loResult = R_PivotTemplateDropDownListUC1.R_GetCurrentData()
                    ' An empty drop-down right after a save is treated as an error (EFC014) rather
                    ' than leaving the form without a current template.
                    If loResult IsNot Nothing Then

                        goPivotPar = loSysPar
                        R_PivotTemplateDropDownListUC1.R_SetCurrentData(goPivotPar)

                        ' The layout is fetched back from the service instead of reusing the local
                        ' bytes, so the grid shows exactly what was stored.
                        Dim loData As R_PivotPar = loMaintainSvc.Svc_R_LoadPivotTemplate(goPivotPar)
                        rrpgPivot.LoadLayout(New MemoryStream(loData.OTEMPLATE_DATA))
                        ' Update and Delete are enabled only when the template owner is non-blank,
                        ' is not "SYSTEM", and equals the current user. For example, owner "USR01"
                        ' with current user "usr01" enables both, because of Option Compare Text,
                        ' while owner "SYSTEM" always disables both. CUSER_ID must not be Nothing,
                        ' because Trim is called on it.
                        If Not (Not String.IsNullOrEmpty(goPivotPar.CUSER_ID.Trim) AndAlso Not goPivotPar.CUSER_ID = "SYSTEM") OrElse Not goPivotPar.CUSER_ID = gcCurrentUser Then
                            rrgbUpdateTemplate.Enabled = False
                            rrgbDeleteTemplate.Enabled = False
                        Else
                            rrgbUpdateTemplate.Enabled = True
                            rrgbDeleteTemplate.Enabled = True
                        End If

                        rrccbBroadcast.Checked = goPivotPar.LTEMPLATE_BROADCAST

                    Else
                        Throw New Exception(R_ExternalException.R_GetClassError("EFC014", "", "", "").ErrDescp)
                    End If
                End If
            End If

        Catch ex As FaultException(Of R_Common.R_ServiceExceptions)
            ' A typed service fault carries its own list of exceptions, and these are merged so
            ' that each one is shown. Other faults and errors are added as single entries.
            loEx.ErrorList.AddRange(ex.Detail.Exceptions)
        Catch ex As FaultException
            loEx.Add(ex)
        Catch ex As Exception
            loEx.Add(ex)
        Finally
            ' A faulted WCF channel cannot be closed cleanly, so it is aborted; otherwise it is
            ' closed normally.
            If loMaintainSvc.State = CommunicationState.Faulted Then loMaintainSvc.Abort() Else loMaintainSvc.Close()
        End Try

        If loEx.Haserror Then
            R_DisplayException(loEx)
        End If
    End Sub


    ''' <summary>
    ''' Prepares the save pop-up by passing it the user context and the grid's current layout,
    ''' serialized into bytes. No template id is set here. The owner and CBY are gcCurrentUser,
    ''' which is "SYSTEM" in init mode.
    ''' </summary>
    Private Sub rpuSave_R_Before_Open_Form(ByRef poTargetForm As R_FormBase, ByRef poParameter As Object) Handles rpuSave.R_Before_Open_Form
        poParameter = New R_PivotFormPar
        With DirectCast(poParameter, R_PivotFormPar)
            .CCOMPANY_ID = gcCompanyId
            .CCURRENT_USER = gcCurrentUser
            .CPROGRAM_ID = gcProgramId
            .LCURRENT_USER_BROADCAST = glCurrentUserBroadcast
            Dim ms As New MemoryStream()
            ' SaveLayout writes the whole pivot configuration into the stream, and ToArray below
            ' turns it into the byte payload the service stores.
            rrpgPivot.SaveLayout(ms)
            Dim loData As New R_PivotPar
            loData.CCOMPANY_ID = gcCompanyId
            loData.CUSER_ID = gcCurrentUser
            loData.CPROGRAM_ID = gcProgramId
            loData.LTEMPLATE_BROADCAST = rrccbBroadcast.Checked
            loData.OTEMPLATE_DATA = ms.ToArray
            loData.CBY = gcCurrentUser

            .OPIVOT_PAR = loData
        End With
        ' The pop-up target is returned through the ByRef parameter, and the caller opens that
        ' form.
        poTargetForm = New R_PivotFormSave
    End Sub

    Private Sub rrbExportToExcel_Click(sender As Object, e As EventArgs) Handles rrbExportToExcel.Click
        ' The completion message appears only when the export returned a path; on failure the
        ' error was already shown inside _ExportToExcel.
        If Not String.IsNullOrEmpty(_ExportToExcel()) Then
            R_RadMessageBox.Show(GetResources("_ExportExcelCompleted"))
        End If
    End Sub

    ''' <summary>
    ''' Builds a PDF by exporting to .xls, converting it with Excel automation, and then deleting
    ''' the .xls so that only the PDF is left in the ExportExcel folder.
    ''' </summary>
    Private Sub btnExportPDF_Click(sender As Object, e As EventArgs) Handles btnExportPDF.Click
        Dim loEx As New R_Exception
        Dim xlAp As Microsoft.Office.Interop.Excel.Application = Nothing
        Try
            ' Excel is started before the export runs, so the Finally block quits it even when the
            ' export fails or exits early.
            xlAp = New Microsoft.Office.Interop.Excel.Application()
            Dim xlWb As Microsoft.Office.Interop.Excel.Workbook

            xlAp.ScreenUpdating = False
            Dim lcFileName As String = _ExportToExcel()
            If String.IsNullOrEmpty(lcFileName) Then
                ' Exit Try skips the conversion but still runs Finally, so Excel is always quit.
                Exit Try
            End If
            xlWb = xlAp.Workbooks.Open(lcFileName + ".xls", False, False)
            ' Writes the PDF next to the .xls with standard quality, document properties included,
            ' print areas ignored, all pages, and without opening the result.
            xlWb.ExportAsFixedFormat(Microsoft.Office.Interop.Excel.XlFixedFormatType.xlTypePDF, lcFileName + ".pdf", Microsoft.Office.Interop.Excel.XlFixedFormatQuality.xlQualityStandard, True, True, Type.Missing, Type.Missing, False)
            ' Closing with False discards changes, so the temporary workbook is never written
            ' back.
            xlWb.Close(False)

            If System.IO.File.Exists(lcFileName + ".xls") Then
                System.IO.File.Delete(lcFileName + ".xls")
            End If

            R_RadMessageBox.Show(GetResources("_ExportPdfCompleted"))
        Catch ex As Exception
            loEx.Add(ex)
        Finally
            If xlAp IsNot Nothing Then
                xlAp.Quit()
            End If
        End Try
        If loEx.Haserror Then
            R_DisplayException(loEx)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Fires after each chart data refresh. When the series type is anything other than Bar, every
    ''' series is stacked. Each series is cast to CartesianSeries, which fails for other series
    ''' kinds.
    ''' </summary>
    Private Sub ChartDataProvider_UpdateCompleted(ByVal sender As Object, ByVal e As EventArgs)
        If Me.rrpgPivot.ChartDataProvider.GeneratedSeriesType <> GeneratedSeriesType.Bar Then
            For Each s In rrcvPivot.Series
                Dim series = CType(s, CartesianSeries)
                series.CombineMode = ChartSeriesCombineMode.Stack
            Next
        End If
    End Sub
    ''' <summary>
    ''' Runs once with the caller's context. It sets up the dock windows and init mode, picks the
    ''' starting template in one of three cases, builds the chart from the pivot, and then syncs the
    ''' option radio buttons with the grid.
    ''' </summary>
    Private Sub R_PivotForm_R_Init_From_Master(ByVal poParameter As Object) Handles Me.R_Init_From_Master

        Dim loEx As New R_Exception


        Dim loMaintainSvc As R_PivotServiceClient = R_ServiceClientWrapper.R_GetServiceClient(Of IR_PivotService, R_PivotServiceClient)(e_ServiceClientType.RegularService, C_ServiceName)

        Try
            Dim loSysPar As R_PivotPar
            With RadDock1
                ' Not on the enum flag is a bitwise complement, so every dock state except
                ' auto-hide stays allowed for each tool window.
                .DockWindows!ToolWindowFieldList.AllowedDockState = Not AllowedDockState.AutoHide
                .DockWindows!ToolWindowOption.AllowedDockState = Not AllowedDockState.AutoHide
                .DockWindows!ToolWindowTemplate.AllowedDockState = Not AllowedDockState.AutoHide
                .DockWindows!ToolWindowChart.AllowedDockState = Not AllowedDockState.AutoHide
                .DockWindows!ToolWindowLayout.AllowedDockState = Not AllowedDockState.AutoHide
            End With

            Try
                ' A missing "R_InitPivot" setting returns Nothing, and its Trim throws, which the
                ' Catch turns into False. The match is case-insensitive, so "initialize" also
                ' turns init mode on.
                glInitPivot = IIf(System.Configuration.ConfigurationManager.AppSettings("R_InitPivot").Trim = "INITIALIZE", True, False)
            Catch ex As Exception
                glInitPivot = False
            End Try

            If poParameter Is Nothing Then
                Throw New Exception(R_ExternalException.R_GetClassError("EFC015", "", "", "").ErrDescp)
            End If

            With DirectCast(poParameter, R_PivotFormPar)
                gcCompanyId = .CCOMPANY_ID.ToString.Trim
                gcCurrentUser = .CCURRENT_USER.ToString.Trim
                gcProgramId = .CPROGRAM_ID.ToString.Trim
                glCurrentUserBroadcast = .LCURRENT_USER_BROADCAST
                goPivotPar = .OPIVOT_PAR
            End With

            ' In init mode every template saved here is owned by "SYSTEM" and broadcast, and the
            ' Load, Update and Delete groups stay disabled.
            If glInitPivot Then
                'set current user from init pivot for all templating functionality
                gcCurrentUser = "SYSTEM"
                glCurrentUserBroadcast = True

                rrgbLoadTemplate.Enabled = False
                rrgbUpdateTemplate.Enabled = False
                rrgbDeleteTemplate.Enabled = False
            Else
                'assign broadcast side
                rrccbBroadcast.Enabled = glCurrentUserBroadcast

                ' Three cases follow: an existing template without an id, one with an id, and no
                ' template at all. Each one ends with goPivotPar set and the buttons matching
                ' ownership, or with EFC014 if the drop-down is empty.
                If goPivotPar IsNot Nothing Then 'from clicking pivot button popup which current program already initiated pivot
                    'check the state the pivot
                    If Not (Not String.IsNullOrEmpty(goPivotPar.CUSER_ID.Trim) AndAlso Not goPivotPar.CUSER_ID = "SYSTEM") OrElse Not goPivotPar.CUSER_ID = gcCurrentUser Then
                        rrgbUpdateTemplate.Enabled = False
                        rrgbDeleteTemplate.Enabled = False
                    Else
                        rrgbUpdateTemplate.Enabled = True
                        rrgbDeleteTemplate.Enabled = True
                    End If

                    ' A blank template id means the caller has no stored template, so the first
                    ' available template for this user and program is chosen and its layout is
                    ' loaded at once.
                    If String.IsNullOrEmpty(goPivotPar.CTEMPLATE_ID.Trim) Then
                        'the pivot from that program has no template id
                        rrgbLoadTemplate.Enabled = True
                        rrgbUpdateTemplate.Enabled = False
                        rrgbDeleteTemplate.Enabled = False

                        'load the template drop down
                        Dim loData As New R_PivotPar()

                        loData.CCOMPANY_ID = gcCompanyId
                        loData.CUSER_ID = gcCurrentUser
                        loData.CPROGRAM_ID = gcProgramId

                        R_PivotTemplateDropDownListUC1.R_LoadPivotTemplate(loData)

                        Dim loResult As R_PivotPar = R_PivotTemplateDropDownListUC1.R_GetCurrentData()
                        If loResult IsNot Nothing Then
                            goPivotPar = loResult

                            Dim loPivotParam As R_PivotPar = loMaintainSvc.Svc_R_LoadPivotTemplate(goPivotPar)
                            Dim loMemData As New MemoryStream(loPivotParam.OTEMPLATE_DATA)
                            rrpgPivot.LoadLayout(loMemData)
                            If Not (Not String.IsNullOrEmpty(goPivotPar.CUSER_ID.Trim) AndAlso Not goPivotPar.CUSER_ID = "SYSTEM") OrElse Not goPivotPar.CUSER_ID = gcCurrentUser Then
                                rrgbUpdateTemplate.Enabled = False
                                rrgbDeleteTemplate.Enabled = False
                            Else
                                rrgbUpdateTemplate.Enabled = True
                                rrgbDeleteTemplate.Enabled = True
                            End If

                            rrccbBroadcast.Checked = goPivotPar.LTEMPLATE_BROADCAST

                        Else
                            Throw New Exception(R_ExternalException.R_GetClassError("EFC014", "", "", "").ErrDescp)
                        End If
                    Else

                        ' A known template id keeps goPivotPar as it is. The drop-down is filled
                        ' from that template's company and program and then pointed at it, and its
                        ' layout is loaded in the chart setup below.
                        Dim loData As New R_PivotPar()

                        loData.CCOMPANY_ID = goPivotPar.CCOMPANY_ID.ToString.Trim
                        loData.CUSER_ID = gcCurrentUser
                        loData.CPROGRAM_ID = goPivotPar.CPROGRAM_ID.ToString.Trim

                        R_PivotTemplateDropDownListUC1.R_LoadPivotTemplate(loData)
                        Dim loResult As R_PivotPar = R_PivotTemplateDropDownListUC1.R_GetCurrentData()
                        If loResult IsNot Nothing Then
                            R_PivotTemplateDropDownListUC1.R_SetCurrentData(goPivotPar)

                            If Not (Not String.IsNullOrEmpty(goPivotPar.CUSER_ID.Trim) AndAlso Not goPivotPar.CUSER_ID = "SYSTEM") OrElse Not goPivotPar.CUSER_ID = gcCurrentUser Then
                                rrgbUpdateTemplate.Enabled = False
                                rrgbDeleteTemplate.Enabled = False
                            Else
                                rrgbUpdateTemplate.Enabled = True
                                rrgbDeleteTemplate.Enabled = True
                            End If

                            rrccbBroadcast.Checked = goPivotPar.LTEMPLATE_BROADCAST
                        Else
                            Throw New Exception(R_ExternalException.R_GetClassError("EFC014", "", "", "").ErrDescp)
                        End If
                    End If
                Else
                    'the pivot from that program never activated before
                    rrgbLoadTemplate.Enabled = True
                    rrgbUpdateTemplate.Enabled = False
                    rrgbDeleteTemplate.Enabled = False

                    'load the template drop down
                    Dim loData As New R_PivotPar()

                    loData.CCOMPANY_ID = gcCompanyId
                    loData.CUSER_ID = gcCurrentUser
                    loData.CPROGRAM_ID = gcProgramId

                    R_PivotTemplateDropDownListUC1.R_LoadPivotTemplate(loData)
                    Dim loResult As R_PivotPar = R_PivotTemplateDropDownListUC1.R_GetCurrentData()
                    If loResult IsNot Nothing Then
                        ' The chosen template's layout is not loaded here; the goPivotPar check in
                        ' the chart setup below loads it.
                        goPivotPar = loResult

                        If Not (Not String.IsNullOrEmpty(goPivotPar.CUSER_ID.Trim) AndAlso Not goPivotPar.CUSER_ID = "SYSTEM") OrElse Not goPivotPar.CUSER_ID = gcCurrentUser Then
                            rrgbUpdateTemplate.Enabled = False
                            rrgbDeleteTemplate.Enabled = False
                        Else
                            rrgbUpdateTemplate.Enabled = True
                            rrgbDeleteTemplate.Enabled = True
                        End If

                        rrccbBroadcast.Checked = goPivotPar.LTEMPLATE_BROADCAST
                    Else

                        loEx.Add(R_ExternalException.R_GetClassError("EFC014", "", "", ""))
                    End If

                End If

            End If

            ' The linear value axis is marked as the second axis and added after the categorical
            ' axis, so index 0 below refers to the categorical axis.
            Dim axisy As LinearAxis = New LinearAxis()
            axisy.AxisType = AxisType.Second

            Dim defCategoryPlotAxis As CategoricalAxis = New CategoricalAxis()
            defCategoryPlotAxis.LabelFitMode = Telerik.Charting.AxisLabelFitMode.MultiLine
            rrcvPivot.Area.Axes.Add(defCategoryPlotAxis)
            rrcvPivot.Area.Axes.Add(axisy)


            ' The chart takes its data from the pivot without subtotals or grand totals, as bars
            ' with one series per row group, from the whole grid rather than the selection.
            ' Updates are delayed by a DelayAmount of 500 so that quick pivot changes produce
            ' fewer refreshes.
            With rrpgPivot.ChartDataProvider
                .IncludeColumnSubTotals = False
                .IncludeRowSubTotals = False
                .IncludeColumnGrandTotals = False
                .IncludeRowGrandTotals = False
                .GeneratedSeriesType = GeneratedSeriesType.Bar
                .SeriesAxis = Telerik.Pivot.Core.PivotAxis.Rows
                .SelectionOnly = False
                .DelayUpdate = True
                .DelayAmount = 500

                AddHandler .UpdateCompleted, AddressOf ChartDataProvider_UpdateCompleted
            End With

            Dim categoryDef As CategoricalAxis = TryCast(rrcvPivot.Axes(0), CategoricalAxis)

            If categoryDef IsNot Nothing Then

                ' GeneratedSeriesType was set to Bar just above, so at this point categories are
                ' always plotted between ticks.
                If rrpgPivot.ChartDataProvider.GeneratedSeriesType = GeneratedSeriesType.Bar Then
                    categoryDef.PlotMode = AxisPlotMode.BetweenTicks
                Else
                    categoryDef.PlotMode = AxisPlotMode.OnTicksPadded
                End If

            End If

            With rrcvPivot
                ' Whatever template the branches above settled on is fetched from the service and
                ' applied to the grid before the chart is bound.
                If goPivotPar IsNot Nothing Then
                    Dim loPivotParam As R_PivotPar = loMaintainSvc.Svc_R_LoadPivotTemplate(goPivotPar)
                    rrpgPivot.LoadLayout(New MemoryStream(loPivotParam.OTEMPLATE_DATA))
                End If

                ' Clearing the data source first makes the assignment to the pivot a real change,
                ' so the chart rebinds.
                .DataSource = Nothing
                .DataSource = rrpgPivot
                .R_LegendPosition = LegendPosition.Right
                .R_LegendTextAlignment = Drawing.ContentAlignment.TopCenter
            End With

            'set the initial state for option tab
            If rrpgPivot.RowGrandTotalsPosition = TotalsPos.First Then
                rrrbRGTFirst.ToggleState = Enumerations.ToggleState.On
            ElseIf rrpgPivot.RowGrandTotalsPosition = TotalsPos.Last Then
                rrrbRGTLast.ToggleState = Enumerations.ToggleState.On
            Else
                rrrbRGTNone.ToggleState = Enumerations.ToggleState.On
            End If

            If rrpgPivot.RowsSubTotalsPosition = TotalsPos.First Then
                rrrbRSTFirst.ToggleState = Enumerations.ToggleState.On
            ElseIf rrpgPivot.RowsSubTotalsPosition = TotalsPos.Last Then
                rrrbRSTLast.ToggleState = Enumerations.ToggleState.On
            Else
                rrrbRSTNone.ToggleState = Enumerations.ToggleState.On
            End If

            If rrpgPivot.ColumnGrandTotalsPosition = TotalsPos.First Then
                rrrbCGTFirst.ToggleState = Enumerations.ToggleState.On
            ElseIf rrpgPivot.ColumnGrandTotalsPosition = TotalsPos.Last Then
                rrrbCGTLast.ToggleState = Enumerations.ToggleState.On
            Else
                rrrbCGTNone.ToggleState = Enumerations.ToggleState.On
            End If

            If rrpgPivot.ColumnsSubTotalsPosition = TotalsPos.First Then
                rrrbCSTFirst.ToggleState = Enumerations.ToggleState.On
            ElseIf rrpgPivot.ColumnsSubTotalsPosition = TotalsPos.Last Then
                rrrbCSTLast.ToggleState = Enumerations.ToggleState.On
            Else
                rrrbCSTNone.ToggleState = Enumerations.ToggleState.On
            End If

            If rrpgPivot.RowHeadersLayout = PivotLayout.Tabular Then
                rbRowTabular.ToggleState = Enumerations.ToggleState.On
            Else
                rbRowCompact.ToggleState = Enumerations.ToggleState.On
            End If

            If rrpgPivot.ColumnHeadersLayout = PivotLayout.Tabular Then
                rbColumnTabular.ToggleState = Enumerations.ToggleState.On
            Else
                rbColumnCompact.ToggleState = Enumerations.ToggleState.On
            End If

        Catch ex As FaultException(Of R_Common.R_ServiceExceptions)
            loEx.ErrorList.AddRange(ex.Detail.Exceptions)
        Catch ex As FaultException
            loEx.Add(ex)
        Catch ex As Exception
            loEx.Add(ex)
        Finally
            loMaintainSvc.Close()
        End Try

        If loEx.Haserror Then
            R_DisplayException(loEx)
        End If
    End Sub


#Region " Pivot Export Event Handler"
    ''' <summary>
    ''' Called for every exported cell. Numeric text that starts with "0" is exported as a string,
    ''' so "00123" keeps its leading zeros instead of becoming 123. Cells in row-header columns are
    ''' then offered to the owning R_PivotButton, which can change their Excel type.
    ''' </summary>
    Private Sub Exporter_PivotExcelCellFormatting(ByVal sender As Object, ByVal e As ExcelPivotCellExportingEventArgs)
        Dim loEx As New R_Exception
        Try
            If e.DataType = "Number" Then
                ' An empty cell text marked "Number" makes Substring throw; the error is caught
                ' below and shown, and export goes on with later cells.
                If e.Cell.Text.Substring(0, 1) = "0" Then
                    e.DataType = "String"
                End If
                Dim lcValue As String = e.Cell.Text
                If Not String.IsNullOrWhiteSpace(lcValue) Then
                    lcValue = lcValue.Trim
                    e.Cell.Text = lcValue
                End If
            End If
            ' Row-header columns come first in the export, so their column index maps to a row
            ' group. With 2 row groups, columns 0 and 1 are sent to the button and column 2 is
            ' not.
            If rrpgPivot.RowGroupDescriptions.Count > e.ColumnIndex Then
                ' The Excel type name is parsed case-insensitively into R_ePivotDataType, and the
                ' button's choice is converted back to its string value.
                Dim loEnum As R_ePivotDataType = DirectCast(System.Enum.Parse(GetType(R_ePivotDataType), e.DataType, True), R_ePivotDataType)
                Dim loEx1 As New R_ExcelPivotCellExportingArgs(rrpgPivot.RowGroupDescriptions(e.ColumnIndex).DisplayName, e.ColumnIndex, loEnum)
                CType(R_ActionButton, R_PivotButton).OnPivotExcelCellFormatting(sender, loEx1)
                e.DataType = R_StringEnum.GetStringValue(loEx1.R_DataType)
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            R_DisplayException(loEx)
        End If
    End Sub


#End Region
#Region "Template Event Handler"
    ''' <summary>
    ''' Overwrites the current template ("EDIT") with the grid's present layout and broadcast flag.
    ''' It uses goPivotPar's template id under the current user, so a template must already be
    ''' selected and owned by this user.
    ''' </summary>
    Private Sub rrbUpdate_Click(sender As Object, e As EventArgs) Handles rrbUpdate.Click
        Dim loEx As New R_Exception

        Dim loParam As R_PivotPar
        Dim loMaintainSvc As R_PivotServiceClient = R_ServiceClientWrapper.R_GetServiceClient(Of IR_PivotService, R_PivotServiceClient)(e_ServiceClientType.RegularService, C_ServiceName)

        Try
            'call method to save all layout to stream to create files
            Dim ms As New MemoryStream()
            rrpgPivot.SaveLayout(ms)

            loParam = New R_PivotPar
            With loParam
                'assign from local variable
                .CCOMPANY_ID = gcCompanyId
                .CUSER_ID = gcCurrentUser
                .CPROGRAM_ID = gcProgramId
                'assign from data
                .CTEMPLATE_ID = goPivotPar.CTEMPLATE_ID.ToString.Trim
                .LTEMPLATE_BROADCAST = rrccbBroadcast.Checked
                .OTEMPLATE_DATA = ms.ToArray
                .CBY = gcCurrentUser

            End With

            loMaintainSvc.Svc_R_SavePivotTemplate(loParam, "EDIT")
            ' The drop-down's cached entry gets the new broadcast flag, so a later load or
            ' ownership check sees the saved value without another query.
            R_PivotTemplateDropDownListUC1._UpdateCurrentData(rrccbBroadcast.Checked)
            R_RadMessageBox.Show(GetResources("_TemplateUpdated"), "Info", MessageBoxButtons.OK)

        Catch ex As FaultException(Of R_Common.R_ServiceExceptions)
            loEx.ErrorList.AddRange(ex.Detail.Exceptions)
        Catch ex As FaultException
            loEx.Add(ex)
        Catch ex As Exception
            loEx.Add(ex)
        Finally
            If loMaintainSvc.State = CommunicationState.Faulted Then loMaintainSvc.Abort() Else loMaintainSvc.Close()
        End Try

        If loEx.Haserror Then
            R_DisplayException(loEx)
        End If
    End Sub

    ''' <summary>
    ''' After confirmation, deletes the current template using its stored owner and key. It then
    ''' falls back to the first remaining template for this user and program and loads its layout,
    ''' or raises EFC014 if none is left.
    ''' </summary>
    Private Sub rrbDelete_Click(sender As Object, e As EventArgs) Handles rrbDelete.Click
        Dim loEx As New R_Exception
        Dim loParam As R_PivotPar

        Dim loMaintainSvc As R_PivotServiceClient = R_ServiceClientWrapper.R_GetServiceClient(Of IR_PivotService, R_PivotServiceClient)(e_ServiceClientType.RegularService, C_ServiceName)

        Try
            If R_RadMessageBox.Show(GetResources("DelConf"), GetResources("DelHeader"), MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
                ' Exit Try on "No" still runs Finally, so the service client is closed without any
                ' call being made.
                Exit Try
            End If

            loParam = New R_PivotPar
            With loParam
                .CCOMPANY_ID = goPivotPar.CCOMPANY_ID.ToString.Trim
                .CUSER_ID = goPivotPar.CUSER_ID.ToString.Trim
                .CPROGRAM_ID = goPivotPar.CPROGRAM_ID.ToString.Trim
                .CTEMPLATE_ID = goPivotPar.CTEMPLATE_ID.ToString.Trim

            End With

            loMaintainSvc.Svc_R_DeletePivotTemplate(loParam)

            'After deleting, set up to default state
            rrgbLoadTemplate.Enabled = True
            rrgbUpdateTemplate.Enabled = False
            rrgbDeleteTemplate.Enabled = False


            'load the template drop down
            Dim loData As New R_PivotPar()

            loData.CCOMPANY_ID = gcCompanyId
            loData.CUSER_ID = gcCurrentUser
            loData.CPROGRAM_ID = gcProgramId


            R_PivotTemplateDropDownListUC1.R_LoadPivotTemplate(loData)
            Dim loResult As R_PivotPar = R_PivotTemplateDropDownListUC1.R_GetCurrentData()
            If loResult IsNot Nothing Then
                goPivotPar = loResult

                Dim loPivotParam As R_PivotPar = loMaintainSvc.Svc_R_LoadPivotTemplate(goPivotPar)
                Dim loMemData As New MemoryStream(loPivotParam.OTEMPLATE_DATA)
                rrpgPivot.LoadLayout(loMemData)
                If Not (Not String.IsNullOrEmpty(goPivotPar.CUSER_ID.Trim) AndAlso Not goPivotPar.CUSER_ID = "SYSTEM") OrElse Not goPivotPar.CUSER_ID = gcCurrentUser Then
                    rrgbUpdateTemplate.Enabled = False
                    rrgbDeleteTemplate.Enabled = False
                Else
                    rrgbUpdateTemplate.Enabled = True
                    rrgbDeleteTemplate.Enabled = True
                End If

                rrccbBroadcast.Checked = goPivotPar.LTEMPLATE_BROADCAST

            Else
                Throw New Exception(R_ExternalException.R_GetClassError("EFC014", "", "", "").ErrDescp)
            End If

        Catch ex As FaultException(Of R_Common.R_ServiceExceptions)
            loEx.ErrorList.AddRange(ex.Detail.Exceptions)
        Catch ex As FaultException
            loEx.Add(ex)
        Catch ex As Exception
            loEx.Add(ex)
        Finally
            If loMaintainSvc.State = CommunicationState.Faulted Then loMaintainSvc.Abort() Else loMaintainSvc.Close()
        End Try

        If loEx.Haserror Then
            R_DisplayException(loEx)
        End If
    End Sub

    ''' <summary>
    ''' Loads the template selected in the drop-down into the grid. goPivotPar changes only after
    ''' LoadLayout succeeds, so a failed fetch leaves the previous template current.
    ''' </summary>
    Private Sub rrbLoad_Click(sender As Object, e As EventArgs) Handles rrbLoad.Click
        Dim loEx As New R_Exception
        Dim loResult As R_PivotPar

        Dim loMaintainSvc As R_PivotServiceClient = R_ServiceClientWrapper.R_GetServiceClient(Of IR_PivotService, R_PivotServiceClient)(e_ServiceClientType.RegularService, C_ServiceName)

        Try
            loResult = R_PivotTemplateDropDownListUC1.R_GetCurrentData()

            'Call load template
            Dim loPivotParam As R_PivotPar = loMaintainSvc.Svc_R_LoadPivotTemplate(loResult)

            Dim loMemData As New MemoryStream(loPivotParam.OTEMPLATE_DATA)
            rrpgPivot.LoadLayout(loMemData)

            goPivotPar = loResult
            If Not (Not String.IsNullOrEmpty(goPivotPar.CUSER_ID.Trim) AndAlso Not goPivotPar.CUSER_ID = "SYSTEM") OrElse Not goPivotPar.CUSER_ID = gcCurrentUser Then
                rrgbUpdateTemplate.Enabled = False
                rrgbDeleteTemplate.Enabled = False
            Else
                rrgbUpdateTemplate.Enabled = True
                rrgbDeleteTemplate.Enabled = True
            End If

            rrccbBroadcast.Checked = goPivotPar.LTEMPLATE_BROADCAST

        Catch ex As FaultException(Of R_Common.R_ServiceExceptions)
            loEx.ErrorList.AddRange(ex.Detail.Exceptions)
        Catch ex As FaultException
            loEx.Add(ex)
        Catch ex As Exception
            loEx.Add(ex)
        Finally
            If loMaintainSvc.State = CommunicationState.Faulted Then loMaintainSvc.Abort() Else loMaintainSvc.Close()
        End Try

        If loEx.Haserror Then
            R_DisplayException(loEx)
        End If
    End Sub
#End Region

#Region "Option Event Handler"

    'ColumnGrandTotalPosition
    Private Sub ColumnGrandTotalFirst_ToggleStateChanged(sender As Object, args As StateChangedEventArgs) Handles rrrbCGTFirst.ToggleStateChanged
        ' Radio buttons also raise this event when switched Off, so only the On state writes a
        ' position; each group therefore sets its property once per change.
        If args.ToggleState = Enumerations.ToggleState.On Then
            rrpgPivot.ColumnGrandTotalsPosition = TotalsPos.First
        End If
    End Sub

    Private Sub ColumnGrandTotalLast_ToggleStateChanged(sender As Object, args As StateChangedEventArgs) Handles rrrbCGTLast.ToggleStateChanged
        If args.ToggleState = Enumerations.ToggleState.On Then
            rrpgPivot.ColumnGrandTotalsPosition = TotalsPos.Last
        End If
    End Sub

    Private Sub ColumnGrandTotalNone_ToggleStateChanged(sender As Object, args As StateChangedEventArgs) Handles rrrbCGTNone.ToggleStateChanged
        If args.ToggleState = Enumerations.ToggleState.On Then
            rrpgPivot.ColumnGrandTotalsPosition = TotalsPos.None
        End If
    End Sub

    'ColumnSubTotalPosition
    Private Sub ColumnSubTotalFirst_ToggleStateChanged(sender As Object, args As StateChangedEventArgs) Handles rrrbCSTFirst.ToggleStateChanged
        If args.ToggleState = Enumerations.ToggleState.On Then
            rrpgPivot.ColumnsSubTotalsPosition = TotalsPos.First
        End If
    End Sub

    Private Sub ColumnSubTotalLast_ToggleStateChanged(sender As Object, args As StateChangedEventArgs) Handles rrrbCSTLast.ToggleStateChanged
        If args.ToggleState = Enumerations.ToggleState.On Then
            rrpgPivot.ColumnsSubTotalsPosition = TotalsPos.Last
        End If
    End Sub

    Private Sub ColumnSubTotalNone_ToggleStateChanged(sender As Object, args As StateChangedEventArgs) Handles rrrbCSTNone.ToggleStateChanged
        If args.ToggleState = Enumerations.ToggleState.On Then

            rrpgPivot.ColumnsSubTotalsPosition = TotalsPos.None
        End If
    End Sub

    'RowGrandTotalPosition
    Private Sub RowGrandTotalFirst_ToggleStateChanged(sender As Object, args As StateChangedEventArgs) Handles rrrbRGTFirst.ToggleStateChanged
        If args.ToggleState = Enumerations.ToggleState.On Then
            rrpgPivot.RowGrandTotalsPosition = TotalsPos.First
        End If
    End Sub

    Private Sub RowGrandTotalLast_ToggleStateChanged(sender As Object, args As StateChangedEventArgs) Handles rrrbRGTLast.ToggleStateChanged
        If args.ToggleState = Enumerations.ToggleState.On Then
            rrpgPivot.RowGrandTotalsPosition = TotalsPos.Last
        End If
    End Sub

    Private Sub RowGrandTotalNone_ToggleStateChanged(sender As Object, args As StateChangedEventArgs) Handles rrrbRGTNone.ToggleStateChanged
        If args.ToggleState = Enumerations.ToggleState.On Then

            rrpgPivot.RowGrandTotalsPosition = TotalsPos.None
        End If
    End Sub

    'RowSubTotalPosition
    Private Sub RowSubTotalFirst_ToggleStateChanged(sender As Object, args As StateChangedEventArgs) Handles rrrbRSTFirst.ToggleStateChanged
        If args.ToggleState = Enumerations.ToggleState.On Then

            rrpgPivot.RowsSubTotalsPosition = TotalsPos.First
        End If
    End Sub

    Private Sub RowSubTotalLast_ToggleStateChanged(sender As Object, args As StateChangedEventArgs) Handles rrrbRSTLast.ToggleStateChanged
        If args.ToggleState = Enumerations.ToggleState.On Then

            rrpgPivot.RowsSubTotalsPosition = TotalsPos.Last
        End If
    End Sub

    Private Sub RowSubTotalNone_ToggleStateChanged(sender As Object, args As StateChangedEventArgs) Handles rrrbRSTNone.ToggleStateChanged
        If args.ToggleState = Enumerations.ToggleState.On Then

            rrpgPivot.RowsSubTotalsPosition = TotalsPos.None
        End If
    End Sub

    Private Sub cbSelection_CheckStateChanged(sender As Object, e As EventArgs) Handles cbSelection.CheckStateChanged
        ' When checked, the chart plots only the selected pivot cells instead of the whole grid.
        rrpgPivot.ChartDataProvider.SelectionOnly = cbSelection.Checked
    End Sub
#End Region

#Region "Layout Event Handler"

    Private Sub rbRowTabular_ToggleStateChanged(sender As Object, args As StateChangedEventArgs) Handles rbRowTabular.ToggleStateChanged
        ' As with the totals options, only the button switched On changes the header layout.
        If args.ToggleState = Enumerations.ToggleState.On Then
            rrpgPivot.RowHeadersLayout = PivotLayout.Tabular
        End If
    End Sub

    Private Sub rbRowCompact_ToggleStateChanged(sender As Object, args As StateChangedEventArgs) Handles rbRowCompact.ToggleStateChanged
        If args.ToggleState = Enumerations.ToggleState.On Then

            rrpgPivot.RowHeadersLayout = PivotLayout.Compact
        End If
    End Sub

    Private Sub rbColumnTabular_ToggleStateChanged(sender As Object, args As StateChangedEventArgs) Handles rbColumnTabular.ToggleStateChanged
        If args.ToggleState = Enumerations.ToggleState.On Then
            rrpgPivot.ColumnHeadersLayout = PivotLayout.Tabular
        End If
    End Sub

    Private Sub rbColumnCompact_ToggleStateChanged(sender As Object, args As StateChangedEventArgs) Handles rbColumnCompact.ToggleStateChanged
        If args.ToggleState = Enumerations.ToggleState.On Then

            rrpgPivot.ColumnHeadersLayout = PivotLayout.Compact
        End If
    End Sub

#End Region

#Region " Form Closing "

    ''' <summary>
    ''' Detaches the chart from the pivot, disposes each series and then the chart itself. Any error
    ''' is swallowed so that closing the form is never blocked.
    ''' </summary>
    Private Sub R_PivotForm_R_FormClosing(ByRef e As Object) Handles Me.R_FormClosing
        Try
            rrcvPivot.DataSource = Nothing
            For Each series In rrcvPivot.Series
                series.DataSource = Nothing
                series.Dispose()
            Next
            rrcvPivot.Series.Clear()

            If rrcvPivot.IsDisposed = False Then
                rrcvPivot.Dispose()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub R_PivotForm_R_FormClosed(e As DockWindowEventArgs, poOwnerForm As R_FormBase) Handles Me.R_FormClosed

    End Sub
#End Region

    ''' <summary>
    ''' Gives other code in the assembly read and write access to the owner form kept in _OwnerForm.
    ''' </summary>
    Friend Property R_OwnerForm As R_FrontEnd.R_FormBase
        Get
            Return _OwnerForm
        End Get
        Set(value As R_FrontEnd.R_FormBase)
            _OwnerForm = value
        End Set
    End Property
    ''' <summary>
    ''' Stays Nothing until R_OwnerForm is set.
    ''' </summary>
    Private _OwnerForm As R_FormBase = Nothing
End Class
