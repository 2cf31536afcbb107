<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class R_PivotForm
    Inherits R_FormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim CartesianArea1 As Telerik.WinControls.UI.CartesianArea = New Telerik.WinControls.UI.CartesianArea()
        Me.RadDock1 = New Telerik.WinControls.UI.Docking.RadDock()
        Me.ToolWindowFieldList = New Telerik.WinControls.UI.Docking.ToolWindow()
        Me.RadPivotFieldList1 = New Telerik.WinControls.UI.RadPivotFieldList()
        Me.rrpgPivot = New Telerik.WinControls.UI.RadPivotGrid()
        Me.ToolTabStrip1 = New Telerik.WinControls.UI.Docking.ToolTabStrip()
        Me.ToolWindowChart = New Telerik.WinControls.UI.Docking.ToolWindow()
        Me.rrcvPivot = New R_FrontEnd.R_RadChartView(Me.components)
        Me.RadSplitContainer1 = New Telerik.WinControls.UI.RadSplitContainer()
        Me.DocumentContainer1 = New Telerik.WinControls.UI.Docking.DocumentContainer()
        Me.DocumentTabStrip1 = New Telerik.WinControls.UI.Docking.DocumentTabStrip()
        Me.DocumentWindow1 = New Telerik.WinControls.UI.Docking.DocumentWindow()
        Me.btnExportPDF = New R_FrontEnd.R_RadButton(Me.components)
        Me.rrbExportToExcel = New R_FrontEnd.R_RadButton(Me.components)
        Me.ToolTabStrip5 = New Telerik.WinControls.UI.Docking.ToolTabStrip()
        Me.ToolWindowTemplate = New Telerik.WinControls.UI.Docking.ToolWindow()
        Me.rrgbUpdateTemplate = New R_FrontEnd.R_RadGroupBox(Me.components)
        Me.rrbUpdate = New R_FrontEnd.R_RadButton(Me.components)
        Me.rrccbBroadcast = New R_FrontEnd.R_RadCheckBox(Me.components)
        Me.rrgbLoadTemplate = New R_FrontEnd.R_RadGroupBox(Me.components)
        Me.R_PivotTemplateDropDownListUC1 = New R_FrontEnd.R_PivotTemplateDropDownListUC()
        Me.rrbLoad = New R_FrontEnd.R_RadButton(Me.components)
        Me.rrgbDeleteTemplate = New R_FrontEnd.R_RadGroupBox(Me.components)
        Me.rrbDelete = New R_FrontEnd.R_RadButton(Me.components)
        Me.rrgbSaveTemplate = New R_FrontEnd.R_RadGroupBox(Me.components)
        Me.rpuSave = New R_FrontEnd.R_PopUp(Me.components)
        Me.ToolWindowOption = New Telerik.WinControls.UI.Docking.ToolWindow()
        Me.cbSelection = New R_FrontEnd.R_RadCheckBox(Me.components)
        Me.R_RadGroupBox4 = New R_FrontEnd.R_RadGroupBox(Me.components)
        Me.rrrbCSTNone = New R_FrontEnd.R_RadRadioButton(Me.components)
        Me.rrrbCSTLast = New R_FrontEnd.R_RadRadioButton(Me.components)
        Me.rrrbCSTFirst = New R_FrontEnd.R_RadRadioButton(Me.components)
        Me.R_RadGroupBox3 = New R_FrontEnd.R_RadGroupBox(Me.components)
        Me.rrrbCGTNone = New R_FrontEnd.R_RadRadioButton(Me.components)
        Me.rrrbCGTLast = New R_FrontEnd.R_RadRadioButton(Me.components)
        Me.rrrbCGTFirst = New R_FrontEnd.R_RadRadioButton(Me.components)
        Me.R_RadGroupBox2 = New R_FrontEnd.R_RadGroupBox(Me.components)
        Me.rrrbRSTNone = New R_FrontEnd.R_RadRadioButton(Me.components)
        Me.rrrbRSTLast = New R_FrontEnd.R_RadRadioButton(Me.components)
        Me.rrrbRSTFirst = New R_FrontEnd.R_RadRadioButton(Me.components)
        Me.R_RadGroupBox1 = New R_FrontEnd.R_RadGroupBox(Me.components)
        Me.rrrbRGTNone = New R_FrontEnd.R_RadRadioButton(Me.components)
        Me.rrrbRGTLast = New R_FrontEnd.R_RadRadioButton(Me.components)
        Me.rrrbRGTFirst = New R_FrontEnd.R_RadRadioButton(Me.components)
        Me.ToolWindowLayout = New Telerik.WinControls.UI.Docking.ToolWindow()
        Me.R_RadGroupBox6 = New R_FrontEnd.R_RadGroupBox(Me.components)
        Me.rbColumnCompact = New R_FrontEnd.R_RadRadioButton(Me.components)
        Me.rbColumnTabular = New R_FrontEnd.R_RadRadioButton(Me.components)
        Me.R_RadGroupBox5 = New R_FrontEnd.R_RadGroupBox(Me.components)
        Me.rbRowCompact = New R_FrontEnd.R_RadRadioButton(Me.components)
        Me.rbRowTabular = New R_FrontEnd.R_RadRadioButton(Me.components)
        Me.BSPivot = New System.Windows.Forms.BindingSource(Me.components)
        Me.ToolTabStrip4 = New Telerik.WinControls.UI.Docking.ToolTabStrip()
        Me.ToolTabStrip2 = New Telerik.WinControls.UI.Docking.ToolTabStrip()
        Me.BSPivotTemplateList = New System.Windows.Forms.BindingSource(Me.components)
        Me.ToolTabStrip3 = New Telerik.WinControls.UI.Docking.ToolTabStrip()
        CType(Me.RadDock1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RadDock1.SuspendLayout()
        Me.ToolWindowFieldList.SuspendLayout()
        CType(Me.rrpgPivot, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ToolTabStrip1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolTabStrip1.SuspendLayout()
        Me.ToolWindowChart.SuspendLayout()
        CType(Me.rrcvPivot, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RadSplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RadSplitContainer1.SuspendLayout()
        CType(Me.DocumentContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DocumentContainer1.SuspendLayout()
        CType(Me.DocumentTabStrip1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DocumentTabStrip1.SuspendLayout()
        Me.DocumentWindow1.SuspendLayout()
        CType(Me.btnExportPDF, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rrbExportToExcel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ToolTabStrip5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolTabStrip5.SuspendLayout()
        Me.ToolWindowTemplate.SuspendLayout()
        CType(Me.rrgbUpdateTemplate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.rrgbUpdateTemplate.SuspendLayout()
        CType(Me.rrbUpdate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rrccbBroadcast, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rrgbLoadTemplate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.rrgbLoadTemplate.SuspendLayout()
        CType(Me.rrbLoad, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rrgbDeleteTemplate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.rrgbDeleteTemplate.SuspendLayout()
        CType(Me.rrbDelete, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rrgbSaveTemplate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.rrgbSaveTemplate.SuspendLayout()
        CType(Me.rpuSave, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolWindowOption.SuspendLayout()
        CType(Me.cbSelection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.R_RadGroupBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.R_RadGroupBox4.SuspendLayout()
        CType(Me.rrrbCSTNone, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rrrbCSTLast, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rrrbCSTFirst, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.R_RadGroupBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.R_RadGroupBox3.SuspendLayout()
        CType(Me.rrrbCGTNone, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rrrbCGTLast, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rrrbCGTFirst, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.R_RadGroupBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.R_RadGroupBox2.SuspendLayout()
        CType(Me.rrrbRSTNone, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rrrbRSTLast, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rrrbRSTFirst, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.R_RadGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.R_RadGroupBox1.SuspendLayout()
        CType(Me.rrrbRGTNone, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rrrbRGTLast, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rrrbRGTFirst, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolWindowLayout.SuspendLayout()
        CType(Me.R_RadGroupBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.R_RadGroupBox6.SuspendLayout()
        CType(Me.rbColumnCompact, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rbColumnTabular, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.R_RadGroupBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.R_RadGroupBox5.SuspendLayout()
        CType(Me.rbRowCompact, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rbRowTabular, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BSPivot, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ToolTabStrip4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ToolTabStrip2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BSPivotTemplateList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ToolTabStrip3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RadDock1
        '
        Me.RadDock1.ActiveWindow = Me.ToolWindowChart
        Me.RadDock1.CausesValidation = False
        Me.RadDock1.Controls.Add(Me.ToolTabStrip1)
        Me.RadDock1.Controls.Add(Me.RadSplitContainer1)
        Me.RadDock1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RadDock1.DocumentTabsVisible = False
        Me.RadDock1.IsCleanUpTarget = True
        Me.RadDock1.Location = New System.Drawing.Point(0, 0)
        Me.RadDock1.MainDocumentContainer = Me.DocumentContainer1
        Me.RadDock1.Name = "RadDock1"
        Me.RadDock1.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.RadDock1.RootElement.MinSize = New System.Drawing.Size(0, 0)
        Me.RadDock1.Size = New System.Drawing.Size(1143, 679)
        Me.RadDock1.TabIndex = 0
        Me.RadDock1.TabStop = False
        Me.RadDock1.Text = "RadDock1"
        Me.RadDock1.ToolTabsAlignment = Telerik.WinControls.UI.TabStripAlignment.Right
        '
        'ToolWindowFieldList
        '
        Me.ToolWindowFieldList.Caption = Nothing
        Me.ToolWindowFieldList.Controls.Add(Me.RadPivotFieldList1)
        Me.ToolWindowFieldList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ToolWindowFieldList.Location = New System.Drawing.Point(1, 24)
        Me.ToolWindowFieldList.Name = "ToolWindowFieldList"
        Me.ToolWindowFieldList.PreviousDockState = Telerik.WinControls.UI.Docking.DockState.Docked
        Me.ToolWindowFieldList.Size = New System.Drawing.Size(239, 435)
        Me.ToolWindowFieldList.Text = "Field List"
        '
        'RadPivotFieldList1
        '
        Me.RadPivotFieldList1.AssociatedPivotGrid = Me.rrpgPivot
        Me.RadPivotFieldList1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RadPivotFieldList1.Location = New System.Drawing.Point(0, 0)
        Me.RadPivotFieldList1.MinimumSize = New System.Drawing.Size(225, 305)
        Me.RadPivotFieldList1.Name = "RadPivotFieldList1"
        Me.RadPivotFieldList1.Size = New System.Drawing.Size(239, 435)
        Me.RadPivotFieldList1.TabIndex = 0
        '
        'rrpgPivot
        '
        Me.rrpgPivot.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rrpgPivot.Location = New System.Drawing.Point(3, 3)
        Me.rrpgPivot.Name = "rrpgPivot"
        Me.rrpgPivot.Size = New System.Drawing.Size(846, 415)
        Me.rrpgPivot.TabIndex = 2
        Me.rrpgPivot.Text = "RadPivotGrid1"
        '
        'ToolTabStrip1
        '
        Me.ToolTabStrip1.CanUpdateChildIndex = True
        Me.ToolTabStrip1.CausesValidation = False
        Me.ToolTabStrip1.Controls.Add(Me.ToolWindowChart)
        Me.ToolTabStrip1.Location = New System.Drawing.Point(5, 5)
        Me.ToolTabStrip1.Name = "ToolTabStrip1"
        Me.ToolTabStrip1.RootElement.MinSize = New System.Drawing.Size(0, 0)
        Me.ToolTabStrip1.SelectedIndex = 0
        Me.ToolTabStrip1.Size = New System.Drawing.Size(1133, 204)
        Me.ToolTabStrip1.SizeInfo.AbsoluteSize = New System.Drawing.Size(200, 204)
        Me.ToolTabStrip1.SizeInfo.SplitterCorrection = New System.Drawing.Size(0, 4)
        Me.ToolTabStrip1.TabIndex = 1
        Me.ToolTabStrip1.TabStop = False
        Me.ToolTabStrip1.TabStripAlignment = Telerik.WinControls.UI.TabStripAlignment.Right
        '
        'ToolWindowChart
        '
        Me.ToolWindowChart.Caption = Nothing
        Me.ToolWindowChart.Controls.Add(Me.rrcvPivot)
        Me.ToolWindowChart.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ToolWindowChart.Location = New System.Drawing.Point(1, 24)
        Me.ToolWindowChart.Name = "ToolWindowChart"
        Me.ToolWindowChart.PreviousDockState = Telerik.WinControls.UI.Docking.DockState.Docked
        Me.ToolWindowChart.Size = New System.Drawing.Size(1131, 178)
        Me.ToolWindowChart.Text = "To view visualization please choose pivot data below"
        '
        'rrcvPivot
        '
        Me.rrcvPivot.AreaDesign = CartesianArea1
        Me.rrcvPivot.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rrcvPivot.LegendTitle = "Legend"
        Me.rrcvPivot.Location = New System.Drawing.Point(0, 0)
        Me.rrcvPivot.Name = "rrcvPivot"
        Me.rrcvPivot.RootElement.UseDefaultDisabledPaint = False
        Me.rrcvPivot.Size = New System.Drawing.Size(1131, 178)
        Me.rrcvPivot.TabIndex = 0
        Me.rrcvPivot.Text = "RadChartView1"
        '
        'RadSplitContainer1
        '
        Me.RadSplitContainer1.Controls.Add(Me.DocumentContainer1)
        Me.RadSplitContainer1.Controls.Add(Me.ToolTabStrip5)
        Me.RadSplitContainer1.IsCleanUpTarget = True
        Me.RadSplitContainer1.Location = New System.Drawing.Point(5, 213)
        Me.RadSplitContainer1.Name = "RadSplitContainer1"
        Me.RadSplitContainer1.Padding = New System.Windows.Forms.Padding(5)
        Me.RadSplitContainer1.RootElement.MinSize = New System.Drawing.Size(0, 0)
        Me.RadSplitContainer1.Size = New System.Drawing.Size(1133, 461)
        Me.RadSplitContainer1.SizeInfo.AbsoluteSize = New System.Drawing.Size(200, 346)
        Me.RadSplitContainer1.SizeInfo.SplitterCorrection = New System.Drawing.Size(0, -4)
        Me.RadSplitContainer1.TabIndex = 0
        Me.RadSplitContainer1.TabStop = False
        '
        'DocumentContainer1
        '
        Me.DocumentContainer1.CausesValidation = False
        Me.DocumentContainer1.Controls.Add(Me.DocumentTabStrip1)
        Me.DocumentContainer1.Name = "DocumentContainer1"
        Me.DocumentContainer1.RootElement.MinSize = New System.Drawing.Size(0, 0)
        Me.DocumentContainer1.SizeInfo.AbsoluteSize = New System.Drawing.Size(863, 200)
        Me.DocumentContainer1.SizeInfo.SizeMode = Telerik.WinControls.UI.Docking.SplitPanelSizeMode.Fill
        Me.DocumentContainer1.SizeInfo.SplitterCorrection = New System.Drawing.Size(-65, 0)
        '
        'DocumentTabStrip1
        '
        Me.DocumentTabStrip1.CanUpdateChildIndex = True
        Me.DocumentTabStrip1.CausesValidation = False
        Me.DocumentTabStrip1.Controls.Add(Me.DocumentWindow1)
        Me.DocumentTabStrip1.Location = New System.Drawing.Point(0, 0)
        Me.DocumentTabStrip1.Name = "DocumentTabStrip1"
        Me.DocumentTabStrip1.RootElement.MinSize = New System.Drawing.Size(0, 0)
        Me.DocumentTabStrip1.SelectedIndex = 0
        Me.DocumentTabStrip1.Size = New System.Drawing.Size(864, 461)
        Me.DocumentTabStrip1.TabIndex = 0
        Me.DocumentTabStrip1.TabStop = False
        Me.DocumentTabStrip1.TabStripVisible = False
        '
        'DocumentWindow1
        '
        Me.DocumentWindow1.Controls.Add(Me.btnExportPDF)
        Me.DocumentWindow1.Controls.Add(Me.rrpgPivot)
        Me.DocumentWindow1.Controls.Add(Me.rrbExportToExcel)
        Me.DocumentWindow1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.DocumentWindow1.Location = New System.Drawing.Point(6, 6)
        Me.DocumentWindow1.Name = "DocumentWindow1"
        Me.DocumentWindow1.PreviousDockState = Telerik.WinControls.UI.Docking.DockState.TabbedDocument
        Me.DocumentWindow1.Size = New System.Drawing.Size(852, 449)
        Me.DocumentWindow1.Text = "documentWindow1"
        '
        'btnExportPDF
        '
        Me.btnExportPDF.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExportPDF.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnExportPDF.Location = New System.Drawing.Point(623, 424)
        Me.btnExportPDF.Name = "btnExportPDF"
        Me.btnExportPDF.R_ConductorGridSource = Nothing
        Me.btnExportPDF.R_ConductorSource = Nothing
        Me.btnExportPDF.R_DescriptionId = Nothing
        Me.btnExportPDF.R_ResourceId = Nothing
        Me.btnExportPDF.Size = New System.Drawing.Size(110, 24)
        Me.btnExportPDF.TabIndex = 3
        Me.btnExportPDF.Text = "Export To PDF"
        Me.btnExportPDF.Visible = False
        '
        'rrbExportToExcel
        '
        Me.rrbExportToExcel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rrbExportToExcel.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Bold)
        Me.rrbExportToExcel.Location = New System.Drawing.Point(739, 424)
        Me.rrbExportToExcel.Name = "rrbExportToExcel"
        Me.rrbExportToExcel.R_ConductorGridSource = Nothing
        Me.rrbExportToExcel.R_ConductorSource = Nothing
        Me.rrbExportToExcel.R_DescriptionId = Nothing
        Me.rrbExportToExcel.R_ResourceId = "ExportToExcel"
        Me.rrbExportToExcel.Size = New System.Drawing.Size(110, 24)
        Me.rrbExportToExcel.TabIndex = 1
        Me.rrbExportToExcel.Text = "Export To Excel"
        Me.rrbExportToExcel.Visible = False
        '
        'ToolTabStrip5
        '
        Me.ToolTabStrip5.CanUpdateChildIndex = True
        Me.ToolTabStrip5.Controls.Add(Me.ToolWindowFieldList)
        Me.ToolTabStrip5.Controls.Add(Me.ToolWindowTemplate)
        Me.ToolTabStrip5.Controls.Add(Me.ToolWindowOption)
        Me.ToolTabStrip5.Controls.Add(Me.ToolWindowLayout)
        Me.ToolTabStrip5.Location = New System.Drawing.Point(868, 0)
        Me.ToolTabStrip5.Name = "ToolTabStrip5"
        Me.ToolTabStrip5.RootElement.MinSize = New System.Drawing.Size(0, 0)
        Me.ToolTabStrip5.SelectedIndex = 0
        Me.ToolTabStrip5.Size = New System.Drawing.Size(265, 461)
        Me.ToolTabStrip5.SizeInfo.AbsoluteSize = New System.Drawing.Size(265, 200)
        Me.ToolTabStrip5.SizeInfo.SplitterCorrection = New System.Drawing.Size(65, 0)
        Me.ToolTabStrip5.TabIndex = 3
        Me.ToolTabStrip5.TabStop = False
        Me.ToolTabStrip5.TabStripAlignment = Telerik.WinControls.UI.TabStripAlignment.Right
        '
        'ToolWindowTemplate
        '
        Me.ToolWindowTemplate.Caption = Nothing
        Me.ToolWindowTemplate.Controls.Add(Me.rrgbUpdateTemplate)
        Me.ToolWindowTemplate.Controls.Add(Me.rrgbLoadTemplate)
        Me.ToolWindowTemplate.Controls.Add(Me.rrgbDeleteTemplate)
        Me.ToolWindowTemplate.Controls.Add(Me.rrgbSaveTemplate)
        Me.ToolWindowTemplate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ToolWindowTemplate.Location = New System.Drawing.Point(1, 24)
        Me.ToolWindowTemplate.Name = "ToolWindowTemplate"
        Me.ToolWindowTemplate.PreviousDockState = Telerik.WinControls.UI.Docking.DockState.Docked
        Me.ToolWindowTemplate.Size = New System.Drawing.Size(239, 435)
        Me.ToolWindowTemplate.Text = "Template"
        '
        'rrgbUpdateTemplate
        '
        Me.rrgbUpdateTemplate.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me.rrgbUpdateTemplate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rrgbUpdateTemplate.Controls.Add(Me.rrbUpdate)
        Me.rrgbUpdateTemplate.Controls.Add(Me.rrccbBroadcast)
        Me.rrgbUpdateTemplate.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.rrgbUpdateTemplate.HeaderText = "Update Template"
        Me.rrgbUpdateTemplate.Location = New System.Drawing.Point(2, 88)
        Me.rrgbUpdateTemplate.Name = "rrgbUpdateTemplate"
        Me.rrgbUpdateTemplate.R_ConductorGridSource = Nothing
        Me.rrgbUpdateTemplate.R_ConductorSource = Nothing
        Me.rrgbUpdateTemplate.R_FontType = R_FontTypeEnumeration.eFontType.Reguler
        Me.rrgbUpdateTemplate.R_ResourceId = "UpdateTemplate"
        Me.rrgbUpdateTemplate.Size = New System.Drawing.Size(209, 76)
        Me.rrgbUpdateTemplate.TabIndex = 0
        Me.rrgbUpdateTemplate.Text = "Update Template"
        '
        'rrbUpdate
        '
        Me.rrbUpdate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rrbUpdate.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Bold)
        Me.rrbUpdate.Location = New System.Drawing.Point(5, 45)
        Me.rrbUpdate.Name = "rrbUpdate"
        Me.rrbUpdate.R_ConductorGridSource = Nothing
        Me.rrbUpdate.R_ConductorSource = Nothing
        Me.rrbUpdate.R_DescriptionId = Nothing
        Me.rrbUpdate.R_ResourceId = "Update"
        Me.rrbUpdate.Size = New System.Drawing.Size(199, 24)
        Me.rrbUpdate.TabIndex = 2
        Me.rrbUpdate.Text = "Update"
        '
        'rrccbBroadcast
        '
        Me.rrccbBroadcast.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.rrccbBroadcast.Location = New System.Drawing.Point(5, 21)
        Me.rrccbBroadcast.Name = "rrccbBroadcast"
        Me.rrccbBroadcast.R_ConductorGridSource = Nothing
        Me.rrccbBroadcast.R_ConductorSource = Nothing
        Me.rrccbBroadcast.R_ResourceId = "BroadcastTemplate"
        Me.rrccbBroadcast.Size = New System.Drawing.Size(121, 18)
        Me.rrccbBroadcast.TabIndex = 0
        Me.rrccbBroadcast.Text = "Broadcast Template"
        '
        'rrgbLoadTemplate
        '
        Me.rrgbLoadTemplate.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me.rrgbLoadTemplate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rrgbLoadTemplate.Controls.Add(Me.R_PivotTemplateDropDownListUC1)
        Me.rrgbLoadTemplate.Controls.Add(Me.rrbLoad)
        Me.rrgbLoadTemplate.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.rrgbLoadTemplate.HeaderText = "Load Template"
        Me.rrgbLoadTemplate.Location = New System.Drawing.Point(3, 3)
        Me.rrgbLoadTemplate.Name = "rrgbLoadTemplate"
        Me.rrgbLoadTemplate.R_ConductorGridSource = Nothing
        Me.rrgbLoadTemplate.R_ConductorSource = Nothing
        Me.rrgbLoadTemplate.R_FontType = R_FontTypeEnumeration.eFontType.Reguler
        Me.rrgbLoadTemplate.R_ResourceId = "LoadTemplate"
        Me.rrgbLoadTemplate.Size = New System.Drawing.Size(209, 79)
        Me.rrgbLoadTemplate.TabIndex = 1
        Me.rrgbLoadTemplate.Text = "Load Template"
        '
        'R_PivotTemplateDropDownListUC1
        '
        Me.R_PivotTemplateDropDownListUC1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.R_PivotTemplateDropDownListUC1.Location = New System.Drawing.Point(5, 16)
        Me.R_PivotTemplateDropDownListUC1.Name = "R_PivotTemplateDropDownListUC1"
        Me.R_PivotTemplateDropDownListUC1.Size = New System.Drawing.Size(199, 25)
        Me.R_PivotTemplateDropDownListUC1.TabIndex = 2
        '
        'rrbLoad
        '
        Me.rrbLoad.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rrbLoad.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Bold)
        Me.rrbLoad.Location = New System.Drawing.Point(5, 47)
        Me.rrbLoad.Name = "rrbLoad"
        Me.rrbLoad.R_ConductorGridSource = Nothing
        Me.rrbLoad.R_ConductorSource = Nothing
        Me.rrbLoad.R_DescriptionId = Nothing
        Me.rrbLoad.R_ResourceId = "Load"
        Me.rrbLoad.Size = New System.Drawing.Size(199, 24)
        Me.rrbLoad.TabIndex = 1
        Me.rrbLoad.Text = "Load"
        '
        'rrgbDeleteTemplate
        '
        Me.rrgbDeleteTemplate.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me.rrgbDeleteTemplate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rrgbDeleteTemplate.Controls.Add(Me.rrbDelete)
        Me.rrgbDeleteTemplate.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.rrgbDeleteTemplate.HeaderText = "Delete Template"
        Me.rrgbDeleteTemplate.Location = New System.Drawing.Point(3, 229)
        Me.rrgbDeleteTemplate.Name = "rrgbDeleteTemplate"
        Me.rrgbDeleteTemplate.R_ConductorGridSource = Nothing
        Me.rrgbDeleteTemplate.R_ConductorSource = Nothing
        Me.rrgbDeleteTemplate.R_FontType = R_FontTypeEnumeration.eFontType.Reguler
        Me.rrgbDeleteTemplate.R_ResourceId = "DeleteTemplate"
        Me.rrgbDeleteTemplate.Size = New System.Drawing.Size(209, 52)
        Me.rrgbDeleteTemplate.TabIndex = 1
        Me.rrgbDeleteTemplate.Text = "Delete Template"
        '
        'rrbDelete
        '
        Me.rrbDelete.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rrbDelete.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Bold)
        Me.rrbDelete.Location = New System.Drawing.Point(5, 21)
        Me.rrbDelete.Name = "rrbDelete"
        Me.rrbDelete.R_ConductorGridSource = Nothing
        Me.rrbDelete.R_ConductorSource = Nothing
        Me.rrbDelete.R_DescriptionId = Nothing
        Me.rrbDelete.R_ResourceId = "Delete"
        Me.rrbDelete.Size = New System.Drawing.Size(199, 24)
        Me.rrbDelete.TabIndex = 2
        Me.rrbDelete.Text = "Delete"
        '
        'rrgbSaveTemplate
        '
        Me.rrgbSaveTemplate.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me.rrgbSaveTemplate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rrgbSaveTemplate.Controls.Add(Me.rpuSave)
        Me.rrgbSaveTemplate.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.rrgbSaveTemplate.HeaderText = "Save Template"
        Me.rrgbSaveTemplate.Location = New System.Drawing.Point(3, 170)
        Me.rrgbSaveTemplate.Name = "rrgbSaveTemplate"
        Me.rrgbSaveTemplate.R_ConductorGridSource = Nothing
        Me.rrgbSaveTemplate.R_ConductorSource = Nothing
        Me.rrgbSaveTemplate.R_FontType = R_FontTypeEnumeration.eFontType.Reguler
        Me.rrgbSaveTemplate.R_ResourceId = "SaveTemplate"
        Me.rrgbSaveTemplate.Size = New System.Drawing.Size(209, 53)
        Me.rrgbSaveTemplate.TabIndex = 1
        Me.rrgbSaveTemplate.Text = "Save Template"
        '
        'rpuSave
        '
        Me.rpuSave.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Bold)
        Me.rpuSave.Location = New System.Drawing.Point(5, 21)
        Me.rpuSave.Name = "rpuSave"
        Me.rpuSave.R_ConductorGridSource = Nothing
        Me.rpuSave.R_ConductorSource = Nothing
        Me.rpuSave.R_DescriptionId = Nothing
        Me.rpuSave.R_ResourceId = "Save"
        Me.rpuSave.R_Title = Nothing
        Me.rpuSave.Size = New System.Drawing.Size(198, 24)
        Me.rpuSave.TabIndex = 0
        Me.rpuSave.Text = "Save As"
        '
        'ToolWindowOption
        '
        Me.ToolWindowOption.Caption = Nothing
        Me.ToolWindowOption.Controls.Add(Me.cbSelection)
        Me.ToolWindowOption.Controls.Add(Me.R_RadGroupBox4)
        Me.ToolWindowOption.Controls.Add(Me.R_RadGroupBox3)
        Me.ToolWindowOption.Controls.Add(Me.R_RadGroupBox2)
        Me.ToolWindowOption.Controls.Add(Me.R_RadGroupBox1)
        Me.ToolWindowOption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ToolWindowOption.Location = New System.Drawing.Point(1, 24)
        Me.ToolWindowOption.Name = "ToolWindowOption"
        Me.ToolWindowOption.PreviousDockState = Telerik.WinControls.UI.Docking.DockState.AutoHide
        Me.ToolWindowOption.Size = New System.Drawing.Size(239, 435)
        Me.ToolWindowOption.Text = "Option"
        '
        'cbSelection
        '
        Me.cbSelection.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.cbSelection.Location = New System.Drawing.Point(8, 395)
        Me.cbSelection.Name = "cbSelection"
        Me.cbSelection.R_ConductorGridSource = Nothing
        Me.cbSelection.R_ConductorSource = Nothing
        Me.cbSelection.R_ResourceId = "SelectionOnly"
        Me.cbSelection.Size = New System.Drawing.Size(92, 18)
        Me.cbSelection.TabIndex = 4
        Me.cbSelection.Text = "Selection Only"
        '
        'R_RadGroupBox4
        '
        Me.R_RadGroupBox4.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me.R_RadGroupBox4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.R_RadGroupBox4.Controls.Add(Me.rrrbCSTNone)
        Me.R_RadGroupBox4.Controls.Add(Me.rrrbCSTLast)
        Me.R_RadGroupBox4.Controls.Add(Me.rrrbCSTFirst)
        Me.R_RadGroupBox4.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.R_RadGroupBox4.HeaderText = "Column SubTotal Position"
        Me.R_RadGroupBox4.Location = New System.Drawing.Point(2, 297)
        Me.R_RadGroupBox4.Name = "R_RadGroupBox4"
        Me.R_RadGroupBox4.R_ConductorGridSource = Nothing
        Me.R_RadGroupBox4.R_ConductorSource = Nothing
        Me.R_RadGroupBox4.R_FontType = R_FontTypeEnumeration.eFontType.Reguler
        Me.R_RadGroupBox4.R_ResourceId = "ColumnSubTotalPosition"
        Me.R_RadGroupBox4.Size = New System.Drawing.Size(161, 92)
        Me.R_RadGroupBox4.TabIndex = 2
        Me.R_RadGroupBox4.Text = "Column SubTotal Position"
        '
        'rrrbCSTNone
        '
        Me.rrrbCSTNone.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.rrrbCSTNone.Location = New System.Drawing.Point(5, 69)
        Me.rrrbCSTNone.Name = "rrrbCSTNone"
        Me.rrrbCSTNone.R_ConductorGridSource = Nothing
        Me.rrrbCSTNone.R_ConductorSource = Nothing
        Me.rrrbCSTNone.R_ResourceId = "None"
        Me.rrrbCSTNone.Size = New System.Drawing.Size(48, 18)
        Me.rrrbCSTNone.TabIndex = 1
        Me.rrrbCSTNone.Text = "None"
        '
        'rrrbCSTLast
        '
        Me.rrrbCSTLast.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.rrrbCSTLast.Location = New System.Drawing.Point(5, 45)
        Me.rrrbCSTLast.Name = "rrrbCSTLast"
        Me.rrrbCSTLast.R_ConductorGridSource = Nothing
        Me.rrrbCSTLast.R_ConductorSource = Nothing
        Me.rrrbCSTLast.R_ResourceId = "Last"
        Me.rrrbCSTLast.Size = New System.Drawing.Size(41, 18)
        Me.rrrbCSTLast.TabIndex = 1
        Me.rrrbCSTLast.Text = "Last"
        '
        'rrrbCSTFirst
        '
        Me.rrrbCSTFirst.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.rrrbCSTFirst.Location = New System.Drawing.Point(5, 21)
        Me.rrrbCSTFirst.Name = "rrrbCSTFirst"
        Me.rrrbCSTFirst.R_ConductorGridSource = Nothing
        Me.rrrbCSTFirst.R_ConductorSource = Nothing
        Me.rrrbCSTFirst.R_ResourceId = "First"
        Me.rrrbCSTFirst.Size = New System.Drawing.Size(42, 18)
        Me.rrrbCSTFirst.TabIndex = 0
        Me.rrrbCSTFirst.Text = "First"
        '
        'R_RadGroupBox3
        '
        Me.R_RadGroupBox3.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me.R_RadGroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.R_RadGroupBox3.Controls.Add(Me.rrrbCGTNone)
        Me.R_RadGroupBox3.Controls.Add(Me.rrrbCGTLast)
        Me.R_RadGroupBox3.Controls.Add(Me.rrrbCGTFirst)
        Me.R_RadGroupBox3.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.R_RadGroupBox3.HeaderText = "Column GrandTotal Position"
        Me.R_RadGroupBox3.Location = New System.Drawing.Point(3, 199)
        Me.R_RadGroupBox3.Name = "R_RadGroupBox3"
        Me.R_RadGroupBox3.R_ConductorGridSource = Nothing
        Me.R_RadGroupBox3.R_ConductorSource = Nothing
        Me.R_RadGroupBox3.R_FontType = R_FontTypeEnumeration.eFontType.Reguler
        Me.R_RadGroupBox3.R_ResourceId = "ColumnGrandTotalPosition"
        Me.R_RadGroupBox3.Size = New System.Drawing.Size(161, 92)
        Me.R_RadGroupBox3.TabIndex = 2
        Me.R_RadGroupBox3.Text = "Column GrandTotal Position"
        '
        'rrrbCGTNone
        '
        Me.rrrbCGTNone.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.rrrbCGTNone.Location = New System.Drawing.Point(5, 69)
        Me.rrrbCGTNone.Name = "rrrbCGTNone"
        Me.rrrbCGTNone.R_ConductorGridSource = Nothing
        Me.rrrbCGTNone.R_ConductorSource = Nothing
        Me.rrrbCGTNone.R_ResourceId = "None"
        Me.rrrbCGTNone.Size = New System.Drawing.Size(48, 18)
        Me.rrrbCGTNone.TabIndex = 1
        Me.rrrbCGTNone.Text = "None"
        '
        'rrrbCGTLast
        '
        Me.rrrbCGTLast.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.rrrbCGTLast.Location = New System.Drawing.Point(5, 45)
        Me.rrrbCGTLast.Name = "rrrbCGTLast"
        Me.rrrbCGTLast.R_ConductorGridSource = Nothing
        Me.rrrbCGTLast.R_ConductorSource = Nothing
        Me.rrrbCGTLast.R_ResourceId = "Last"
        Me.rrrbCGTLast.Size = New System.Drawing.Size(41, 18)
        Me.rrrbCGTLast.TabIndex = 1
        Me.rrrbCGTLast.Text = "Last"
        '
        'rrrbCGTFirst
        '
        Me.rrrbCGTFirst.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.rrrbCGTFirst.Location = New System.Drawing.Point(5, 21)
        Me.rrrbCGTFirst.Name = "rrrbCGTFirst"
        Me.rrrbCGTFirst.R_ConductorGridSource = Nothing
        Me.rrrbCGTFirst.R_ConductorSource = Nothing
        Me.rrrbCGTFirst.R_ResourceId = "First"
        Me.rrrbCGTFirst.Size = New System.Drawing.Size(42, 18)
        Me.rrrbCGTFirst.TabIndex = 0
        Me.rrrbCGTFirst.Text = "First"
        '
        'R_RadGroupBox2
        '
        Me.R_RadGroupBox2.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me.R_RadGroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.R_RadGroupBox2.Controls.Add(Me.rrrbRSTNone)
        Me.R_RadGroupBox2.Controls.Add(Me.rrrbRSTLast)
        Me.R_RadGroupBox2.Controls.Add(Me.rrrbRSTFirst)
        Me.R_RadGroupBox2.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.R_RadGroupBox2.HeaderText = "Rows SubTotal Position"
        Me.R_RadGroupBox2.Location = New System.Drawing.Point(3, 101)
        Me.R_RadGroupBox2.Name = "R_RadGroupBox2"
        Me.R_RadGroupBox2.R_ConductorGridSource = Nothing
        Me.R_RadGroupBox2.R_ConductorSource = Nothing
        Me.R_RadGroupBox2.R_FontType = R_FontTypeEnumeration.eFontType.Reguler
        Me.R_RadGroupBox2.R_ResourceId = "RowsSubTotalPosition"
        Me.R_RadGroupBox2.Size = New System.Drawing.Size(161, 92)
        Me.R_RadGroupBox2.TabIndex = 2
        Me.R_RadGroupBox2.Text = "Rows SubTotal Position"
        '
        'rrrbRSTNone
        '
        Me.rrrbRSTNone.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.rrrbRSTNone.Location = New System.Drawing.Point(5, 69)
        Me.rrrbRSTNone.Name = "rrrbRSTNone"
        Me.rrrbRSTNone.R_ConductorGridSource = Nothing
        Me.rrrbRSTNone.R_ConductorSource = Nothing
        Me.rrrbRSTNone.R_ResourceId = "None"
        Me.rrrbRSTNone.Size = New System.Drawing.Size(48, 18)
        Me.rrrbRSTNone.TabIndex = 1
        Me.rrrbRSTNone.Text = "None"
        '
        'rrrbRSTLast
        '
        Me.rrrbRSTLast.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.rrrbRSTLast.Location = New System.Drawing.Point(5, 45)
        Me.rrrbRSTLast.Name = "rrrbRSTLast"
        Me.rrrbRSTLast.R_ConductorGridSource = Nothing
        Me.rrrbRSTLast.R_ConductorSource = Nothing
        Me.rrrbRSTLast.R_ResourceId = "Last"
        Me.rrrbRSTLast.Size = New System.Drawing.Size(41, 18)
        Me.rrrbRSTLast.TabIndex = 1
        Me.rrrbRSTLast.Text = "Last"
        '
        'rrrbRSTFirst
        '
        Me.rrrbRSTFirst.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.rrrbRSTFirst.Location = New System.Drawing.Point(5, 21)
        Me.rrrbRSTFirst.Name = "rrrbRSTFirst"
        Me.rrrbRSTFirst.R_ConductorGridSource = Nothing
        Me.rrrbRSTFirst.R_ConductorSource = Nothing
        Me.rrrbRSTFirst.R_ResourceId = "First"
        Me.rrrbRSTFirst.Size = New System.Drawing.Size(42, 18)
        Me.rrrbRSTFirst.TabIndex = 0
        Me.rrrbRSTFirst.Text = "First"
        '
        'R_RadGroupBox1
        '
        Me.R_RadGroupBox1.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me.R_RadGroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.R_RadGroupBox1.Controls.Add(Me.rrrbRGTNone)
        Me.R_RadGroupBox1.Controls.Add(Me.rrrbRGTLast)
        Me.R_RadGroupBox1.Controls.Add(Me.rrrbRGTFirst)
        Me.R_RadGroupBox1.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.R_RadGroupBox1.HeaderText = "Rows GrandTotal Position"
        Me.R_RadGroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.R_RadGroupBox1.Name = "R_RadGroupBox1"
        Me.R_RadGroupBox1.R_ConductorGridSource = Nothing
        Me.R_RadGroupBox1.R_ConductorSource = Nothing
        Me.R_RadGroupBox1.R_FontType = R_FontTypeEnumeration.eFontType.Reguler
        Me.R_RadGroupBox1.R_ResourceId = "RowsGrandTotalPosition"
        Me.R_RadGroupBox1.Size = New System.Drawing.Size(161, 92)
        Me.R_RadGroupBox1.TabIndex = 0
        Me.R_RadGroupBox1.Text = "Rows GrandTotal Position"
        '
        'rrrbRGTNone
        '
        Me.rrrbRGTNone.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.rrrbRGTNone.Location = New System.Drawing.Point(5, 69)
        Me.rrrbRGTNone.Name = "rrrbRGTNone"
        Me.rrrbRGTNone.R_ConductorGridSource = Nothing
        Me.rrrbRGTNone.R_ConductorSource = Nothing
        Me.rrrbRGTNone.R_ResourceId = "None"
        Me.rrrbRGTNone.Size = New System.Drawing.Size(48, 18)
        Me.rrrbRGTNone.TabIndex = 1
        Me.rrrbRGTNone.TabStop = False
        Me.rrrbRGTNone.Text = "None"
        '
        'rrrbRGTLast
        '
        Me.rrrbRGTLast.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.rrrbRGTLast.Location = New System.Drawing.Point(5, 45)
        Me.rrrbRGTLast.Name = "rrrbRGTLast"
        Me.rrrbRGTLast.R_ConductorGridSource = Nothing
        Me.rrrbRGTLast.R_ConductorSource = Nothing
        Me.rrrbRGTLast.R_ResourceId = "Last"
        Me.rrrbRGTLast.Size = New System.Drawing.Size(41, 18)
        Me.rrrbRGTLast.TabIndex = 1
        Me.rrrbRGTLast.TabStop = False
        Me.rrrbRGTLast.Text = "Last"
        '
        'rrrbRGTFirst
        '
        Me.rrrbRGTFirst.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.rrrbRGTFirst.Location = New System.Drawing.Point(5, 21)
        Me.rrrbRGTFirst.Name = "rrrbRGTFirst"
        Me.rrrbRGTFirst.R_ConductorGridSource = Nothing
        Me.rrrbRGTFirst.R_ConductorSource = Nothing
        Me.rrrbRGTFirst.R_ResourceId = "First"
        Me.rrrbRGTFirst.Size = New System.Drawing.Size(42, 18)
        Me.rrrbRGTFirst.TabIndex = 0
        Me.rrrbRGTFirst.TabStop = False
        Me.rrrbRGTFirst.Text = "First"
        '
        'ToolWindowLayout
        '
        Me.ToolWindowLayout.Caption = Nothing
        Me.ToolWindowLayout.Controls.Add(Me.R_RadGroupBox6)
        Me.ToolWindowLayout.Controls.Add(Me.R_RadGroupBox5)
        Me.ToolWindowLayout.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolWindowLayout.Location = New System.Drawing.Point(1, 24)
        Me.ToolWindowLayout.Name = "ToolWindowLayout"
        Me.ToolWindowLayout.PreviousDockState = Telerik.WinControls.UI.Docking.DockState.Docked
        Me.ToolWindowLayout.Size = New System.Drawing.Size(239, 435)
        Me.ToolWindowLayout.Text = "Layout"
        '
        'R_RadGroupBox6
        '
        Me.R_RadGroupBox6.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me.R_RadGroupBox6.Controls.Add(Me.rbColumnCompact)
        Me.R_RadGroupBox6.Controls.Add(Me.rbColumnTabular)
        Me.R_RadGroupBox6.HeaderText = "Column Header Layout"
        Me.R_RadGroupBox6.Location = New System.Drawing.Point(3, 81)
        Me.R_RadGroupBox6.Name = "R_RadGroupBox6"
        Me.R_RadGroupBox6.R_ConductorGridSource = Nothing
        Me.R_RadGroupBox6.R_ConductorSource = Nothing
        Me.R_RadGroupBox6.R_FontType = R_FontTypeEnumeration.eFontType.Reguler
        Me.R_RadGroupBox6.R_ResourceId = Nothing
        Me.R_RadGroupBox6.Size = New System.Drawing.Size(209, 72)
        Me.R_RadGroupBox6.TabIndex = 1
        Me.R_RadGroupBox6.Text = "Column Header Layout"
        '
        'rbColumnCompact
        '
        Me.rbColumnCompact.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.rbColumnCompact.Location = New System.Drawing.Point(5, 45)
        Me.rbColumnCompact.Name = "rbColumnCompact"
        Me.rbColumnCompact.R_ConductorGridSource = Nothing
        Me.rbColumnCompact.R_ConductorSource = Nothing
        Me.rbColumnCompact.R_ResourceId = Nothing
        Me.rbColumnCompact.Size = New System.Drawing.Size(65, 18)
        Me.rbColumnCompact.TabIndex = 1
        Me.rbColumnCompact.Text = "Compact"
        '
        'rbColumnTabular
        '
        Me.rbColumnTabular.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.rbColumnTabular.Location = New System.Drawing.Point(5, 21)
        Me.rbColumnTabular.Name = "rbColumnTabular"
        Me.rbColumnTabular.R_ConductorGridSource = Nothing
        Me.rbColumnTabular.R_ConductorSource = Nothing
        Me.rbColumnTabular.R_ResourceId = Nothing
        Me.rbColumnTabular.Size = New System.Drawing.Size(58, 18)
        Me.rbColumnTabular.TabIndex = 0
        Me.rbColumnTabular.Text = "Tabular"
        '
        'R_RadGroupBox5
        '
        Me.R_RadGroupBox5.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me.R_RadGroupBox5.Controls.Add(Me.rbRowCompact)
        Me.R_RadGroupBox5.Controls.Add(Me.rbRowTabular)
        Me.R_RadGroupBox5.HeaderText = " Row Header Layout"
        Me.R_RadGroupBox5.Location = New System.Drawing.Point(3, 3)
        Me.R_RadGroupBox5.Name = "R_RadGroupBox5"
        Me.R_RadGroupBox5.R_ConductorGridSource = Nothing
        Me.R_RadGroupBox5.R_ConductorSource = Nothing
        Me.R_RadGroupBox5.R_FontType = R_FontTypeEnumeration.eFontType.Reguler
        Me.R_RadGroupBox5.R_ResourceId = Nothing
        Me.R_RadGroupBox5.Size = New System.Drawing.Size(209, 72)
        Me.R_RadGroupBox5.TabIndex = 0
        Me.R_RadGroupBox5.Text = " Row Header Layout"
        '
        'rbRowCompact
        '
        Me.rbRowCompact.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.rbRowCompact.Location = New System.Drawing.Point(5, 45)
        Me.rbRowCompact.Name = "rbRowCompact"
        Me.rbRowCompact.R_ConductorGridSource = Nothing
        Me.rbRowCompact.R_ConductorSource = Nothing
        Me.rbRowCompact.R_ResourceId = Nothing
        Me.rbRowCompact.Size = New System.Drawing.Size(65, 18)
        Me.rbRowCompact.TabIndex = 1
        Me.rbRowCompact.Text = "Compact"
        '
        'rbRowTabular
        '
        Me.rbRowTabular.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.rbRowTabular.Location = New System.Drawing.Point(5, 21)
        Me.rbRowTabular.Name = "rbRowTabular"
        Me.rbRowTabular.R_ConductorGridSource = Nothing
        Me.rbRowTabular.R_ConductorSource = Nothing
        Me.rbRowTabular.R_ResourceId = Nothing
        Me.rbRowTabular.Size = New System.Drawing.Size(58, 18)
        Me.rbRowTabular.TabIndex = 0
        Me.rbRowTabular.Text = "Tabular"
        '
        'BSPivot
        '
        '
        'ToolTabStrip4
        '
        Me.ToolTabStrip4.CanUpdateChildIndex = True
        Me.ToolTabStrip4.Location = New System.Drawing.Point(0, 0)
        Me.ToolTabStrip4.Name = "ToolTabStrip4"
        Me.ToolTabStrip4.RootElement.MinSize = New System.Drawing.Size(25, 25)
        Me.ToolTabStrip4.SelectedIndex = 0
        Me.ToolTabStrip4.Size = New System.Drawing.Size(200, 200)
        Me.ToolTabStrip4.TabIndex = 0
        Me.ToolTabStrip4.TabStop = False
        '
        'ToolTabStrip2
        '
        Me.ToolTabStrip2.CanUpdateChildIndex = True
        Me.ToolTabStrip2.Location = New System.Drawing.Point(0, 0)
        Me.ToolTabStrip2.Name = "ToolTabStrip2"
        Me.ToolTabStrip2.RootElement.MinSize = New System.Drawing.Size(25, 25)
        Me.ToolTabStrip2.SelectedIndex = 0
        Me.ToolTabStrip2.Size = New System.Drawing.Size(200, 200)
        Me.ToolTabStrip2.TabIndex = 0
        Me.ToolTabStrip2.TabStop = False
        '
        'BSPivotTemplateList
        '
        '
        'ToolTabStrip3
        '
        Me.ToolTabStrip3.CanUpdateChildIndex = True
        Me.ToolTabStrip3.Location = New System.Drawing.Point(0, 0)
        Me.ToolTabStrip3.Name = "ToolTabStrip3"
        Me.ToolTabStrip3.RootElement.MinSize = New System.Drawing.Size(25, 25)
        Me.ToolTabStrip3.SelectedIndex = 0
        Me.ToolTabStrip3.Size = New System.Drawing.Size(200, 200)
        Me.ToolTabStrip3.TabIndex = 0
        Me.ToolTabStrip3.TabStop = False
        Me.ToolTabStrip3.TabStripAlignment = Telerik.WinControls.UI.TabStripAlignment.Right
        '
        'R_PivotForm
        '
        Me.ClientSize = New System.Drawing.Size(1143, 679)
        Me.Controls.Add(Me.RadDock1)
        Me.MinimizeBox = False
        Me.Name = "R_PivotForm"
        Me.RootElement.ApplyShapeToControl = True
        Me.Text = "Report Pivot"
        CType(Me.RadDock1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RadDock1.ResumeLayout(False)
        Me.ToolWindowFieldList.ResumeLayout(False)
        CType(Me.rrpgPivot, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ToolTabStrip1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolTabStrip1.ResumeLayout(False)
        Me.ToolWindowChart.ResumeLayout(False)
        CType(Me.rrcvPivot, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RadSplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RadSplitContainer1.ResumeLayout(False)
        CType(Me.DocumentContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DocumentContainer1.ResumeLayout(False)
        CType(Me.DocumentTabStrip1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DocumentTabStrip1.ResumeLayout(False)
        Me.DocumentWindow1.ResumeLayout(False)
        CType(Me.btnExportPDF, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rrbExportToExcel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ToolTabStrip5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolTabStrip5.ResumeLayout(False)
        Me.ToolWindowTemplate.ResumeLayout(False)
        CType(Me.rrgbUpdateTemplate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.rrgbUpdateTemplate.ResumeLayout(False)
        Me.rrgbUpdateTemplate.PerformLayout()
        CType(Me.rrbUpdate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rrccbBroadcast, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rrgbLoadTemplate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.rrgbLoadTemplate.ResumeLayout(False)
        CType(Me.rrbLoad, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rrgbDeleteTemplate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.rrgbDeleteTemplate.ResumeLayout(False)
        CType(Me.rrbDelete, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rrgbSaveTemplate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.rrgbSaveTemplate.ResumeLayout(False)
        CType(Me.rpuSave, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolWindowOption.ResumeLayout(False)
        Me.ToolWindowOption.PerformLayout()
        CType(Me.cbSelection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.R_RadGroupBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.R_RadGroupBox4.ResumeLayout(False)
        Me.R_RadGroupBox4.PerformLayout()
        CType(Me.rrrbCSTNone, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rrrbCSTLast, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rrrbCSTFirst, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.R_RadGroupBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.R_RadGroupBox3.ResumeLayout(False)
        Me.R_RadGroupBox3.PerformLayout()
        CType(Me.rrrbCGTNone, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rrrbCGTLast, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rrrbCGTFirst, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.R_RadGroupBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.R_RadGroupBox2.ResumeLayout(False)
        Me.R_RadGroupBox2.PerformLayout()
        CType(Me.rrrbRSTNone, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rrrbRSTLast, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rrrbRSTFirst, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.R_RadGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.R_RadGroupBox1.ResumeLayout(False)
        Me.R_RadGroupBox1.PerformLayout()
        CType(Me.rrrbRGTNone, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rrrbRGTLast, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rrrbRGTFirst, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolWindowLayout.ResumeLayout(False)
        CType(Me.R_RadGroupBox6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.R_RadGroupBox6.ResumeLayout(False)
        Me.R_RadGroupBox6.PerformLayout()
        CType(Me.rbColumnCompact, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rbColumnTabular, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.R_RadGroupBox5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.R_RadGroupBox5.ResumeLayout(False)
        Me.R_RadGroupBox5.PerformLayout()
        CType(Me.rbRowCompact, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rbRowTabular, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BSPivot, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ToolTabStrip4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ToolTabStrip2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BSPivotTemplateList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ToolTabStrip3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents RadDock1 As Telerik.WinControls.UI.Docking.RadDock
    Friend WithEvents ToolWindowFieldList As Telerik.WinControls.UI.Docking.ToolWindow
    Friend WithEvents DocumentContainer1 As Telerik.WinControls.UI.Docking.DocumentContainer
    Friend WithEvents DocumentTabStrip1 As Telerik.WinControls.UI.Docking.DocumentTabStrip
    Friend WithEvents DocumentWindow1 As Telerik.WinControls.UI.Docking.DocumentWindow
    Friend WithEvents ToolWindowOption As Telerik.WinControls.UI.Docking.ToolWindow
    Friend WithEvents ToolWindowTemplate As Telerik.WinControls.UI.Docking.ToolWindow
    Friend WithEvents ToolTabStrip4 As Telerik.WinControls.UI.Docking.ToolTabStrip
    Friend WithEvents ToolTabStrip2 As Telerik.WinControls.UI.Docking.ToolTabStrip
    Friend WithEvents BSPivot As System.Windows.Forms.BindingSource
    Friend WithEvents R_RadGroupBox4 As R_FrontEnd.R_RadGroupBox
    Friend WithEvents rrrbCSTNone As R_FrontEnd.R_RadRadioButton
    Friend WithEvents rrrbCSTLast As R_FrontEnd.R_RadRadioButton
    Friend WithEvents rrrbCSTFirst As R_FrontEnd.R_RadRadioButton
    Friend WithEvents R_RadGroupBox3 As R_FrontEnd.R_RadGroupBox
    Friend WithEvents rrrbCGTNone As R_FrontEnd.R_RadRadioButton
    Friend WithEvents rrrbCGTLast As R_FrontEnd.R_RadRadioButton
    Friend WithEvents rrrbCGTFirst As R_FrontEnd.R_RadRadioButton
    Friend WithEvents R_RadGroupBox2 As R_FrontEnd.R_RadGroupBox
    Friend WithEvents rrrbRSTNone As R_FrontEnd.R_RadRadioButton
    Friend WithEvents rrrbRSTLast As R_FrontEnd.R_RadRadioButton
    Friend WithEvents rrrbRSTFirst As R_FrontEnd.R_RadRadioButton
    Friend WithEvents R_RadGroupBox1 As R_FrontEnd.R_RadGroupBox
    Friend WithEvents rrrbRGTNone As R_FrontEnd.R_RadRadioButton
    Friend WithEvents rrrbRGTLast As R_FrontEnd.R_RadRadioButton
    Friend WithEvents rrrbRGTFirst As R_FrontEnd.R_RadRadioButton
    Friend WithEvents rrgbUpdateTemplate As R_FrontEnd.R_RadGroupBox
    Friend WithEvents rrbUpdate As R_FrontEnd.R_RadButton
    Friend WithEvents rrccbBroadcast As R_FrontEnd.R_RadCheckBox
    Friend WithEvents rrgbLoadTemplate As R_FrontEnd.R_RadGroupBox
    Friend WithEvents rrbLoad As R_FrontEnd.R_RadButton
    Friend WithEvents rrgbDeleteTemplate As R_FrontEnd.R_RadGroupBox
    Friend WithEvents rrbDelete As R_FrontEnd.R_RadButton
    Friend WithEvents rrgbSaveTemplate As R_FrontEnd.R_RadGroupBox
    Friend WithEvents rrbExportToExcel As R_FrontEnd.R_RadButton
    Friend WithEvents rpuSave As R_FrontEnd.R_PopUp
    Friend WithEvents BSPivotTemplateList As System.Windows.Forms.BindingSource
    Friend WithEvents R_PivotTemplateDropDownListUC1 As R_FrontEnd.R_PivotTemplateDropDownListUC
    Friend WithEvents ToolTabStrip1 As Telerik.WinControls.UI.Docking.ToolTabStrip
    Friend WithEvents ToolWindowChart As Telerik.WinControls.UI.Docking.ToolWindow
    Friend WithEvents RadSplitContainer1 As Telerik.WinControls.UI.RadSplitContainer
    Friend WithEvents ToolTabStrip5 As Telerik.WinControls.UI.Docking.ToolTabStrip
    Friend WithEvents rrcvPivot As R_FrontEnd.R_RadChartView
    Friend WithEvents rrpgPivot As Telerik.WinControls.UI.RadPivotGrid
    Friend WithEvents RadPivotFieldList1 As Telerik.WinControls.UI.RadPivotFieldList
    Friend WithEvents cbSelection As R_FrontEnd.R_RadCheckBox
    Friend WithEvents ToolWindowLayout As Telerik.WinControls.UI.Docking.ToolWindow
    Friend WithEvents ToolTabStrip3 As Telerik.WinControls.UI.Docking.ToolTabStrip
    Friend WithEvents R_RadGroupBox5 As R_FrontEnd.R_RadGroupBox
    Friend WithEvents rbRowCompact As R_FrontEnd.R_RadRadioButton
    Friend WithEvents rbRowTabular As R_FrontEnd.R_RadRadioButton
    Friend WithEvents R_RadGroupBox6 As R_FrontEnd.R_RadGroupBox
    Friend WithEvents rbColumnCompact As R_FrontEnd.R_RadRadioButton
    Friend WithEvents rbColumnTabular As R_FrontEnd.R_RadRadioButton
    Friend WithEvents btnExportPDF As R_FrontEnd.R_RadButton
End Class
