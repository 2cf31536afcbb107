' Wraps a Crystal output-option control (R_CrystalOption1) and a Crystal report button
' (R_CrystalButton1) in one control. The public properties hold no state of their own except the
' text enumeration; each one reads or writes the matching property on one of the two inner
' controls. Every report event raised by the inner button is raised again here with the same
' arguments. Because the arguments are ByRef, a value a subscriber assigns travels back to the
' button. The constructor runs InitializeComponent first, then syncs the button caption and sets
' the option control's captions.
Imports System.ComponentModel
Imports R_FrontEnd.R_eText

Public Class R_CrystalOptionButton
    ''' <summary>
    ''' Local copy of the text enumeration, returned by R_Text. It starts at Print so that it
    ''' matches the DefaultValue attribute on R_Text.
    ''' </summary>
    Dim _eText As R_TextCrystalButton = R_TextCrystalButton.Print

    ''' <summary>
    ''' Has no backing field, so reads and writes always reflect the option control's current value
    ''' rather than a cached one.
    ''' </summary>
    <Bindable(False), Browsable(True), DefaultValue(R_eCrystalOutputOption.Print), Category("Sollania FrontEnd Library"), _
     Description("Crystal Output Option")> _
    Public Property R_OutputOption() As R_eCrystalOutputOption
        Get
            Return R_CrystalOption1.R_OutputOption
        End Get
        Set(ByVal value As R_eCrystalOutputOption)
            R_CrystalOption1.R_OutputOption = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only and hidden from the property grid; the printer name always comes from the option
    ''' control.
    ''' </summary>
    <Bindable(False), Browsable(False), Category("Sollania FrontEnd Library"), _
     Description("Printer name that will be use to print")> _
    Public ReadOnly Property R_PrinterName() As String
        Get
            Return R_CrystalOption1.R_PrinterName
        End Get
    End Property

    ''' <summary>
    ''' DefaultValue only tells the designer when to serialize or reset the property; the starting
    ''' value at run time is whatever the inner button holds.
    ''' </summary>
    <Bindable(False), Browsable(True), DefaultValue(True), Category("Sollania FrontEnd Library"), _
    Description("Set this to True if you want to see the report even when data count is 0")> _
    Public Property R_ShowMainReportWithNoData() As Boolean
        Get
            Return R_CrystalButton1.R_ShowMainReportWithNoData
        End Get
        Set(ByVal value As Boolean)
            R_CrystalButton1.R_ShowMainReportWithNoData = value
        End Set
    End Property

    <Bindable(False), Browsable(True), DefaultValue("No data to display"), Category("Sollania FrontEnd Library"), _
    Description("This message will appear if R_ShowReportWithNoData = false and report data count = 0")> _
    Public Property R_NoDataMessage() As String
        Get
            Return R_CrystalButton1.R_NoDataMessage
        End Get
        Set(ByVal value As String)
            R_CrystalButton1.R_NoDataMessage = value
        End Set
    End Property

    ''' <summary>
    ''' Forwarded to the inner button like the other report settings; nothing is stored here.
    ''' </summary>
    <Bindable(False), Browsable(True), DefaultValue("R_FormBase"), Category("Sollania FrontEnd Library"), _
     Description("Set title form for report")> _
    Public Property R_ReportTitle() As String
        Get
            Return R_CrystalButton1.R_ReportTitle
        End Get
        Set(ByVal value As String)
            R_CrystalButton1.R_ReportTitle = value
        End Set
    End Property

    <Bindable(False), Browsable(True), DefaultValue(False), Category("Sollania FrontEnd Library"), _
    Description("If set to True, crystal viewer will show export button")> _
    Public Property R_ShowExportButton() As Boolean
        Get
            Return R_CrystalButton1.R_ShowExportButton
        End Get
        Set(ByVal value As Boolean)
            R_CrystalButton1.R_ShowExportButton = value
        End Set
    End Property

    <Bindable(False), Browsable(True), DefaultValue(False), Category("Sollania FrontEnd Library"), _
    Description("If set to True, crystal viewer will show print button")> _
    Public Property R_ShowPrintButton() As Boolean
        Get
            Return R_CrystalButton1.R_ShowPrintButton
        End Get
        Set(ByVal value As Boolean)
            R_CrystalButton1.R_ShowPrintButton = value
        End Set
    End Property

    ''' <summary>
    ''' The only property backed by this control's own field; the getter returns _eText, not the
    ''' button's value.
    ''' </summary>
    <Bindable(False), Browsable(True), DefaultValue(R_TextCrystalButton.Print), Category("Sollania FrontEnd Library"), _
    Description("Text enumeration for this button")> _
    Public Property R_Text() As R_TextCrystalButton
        Get
            Return _eText
        End Get
        Set(ByVal value As R_TextCrystalButton)
            _eText = value
            ' The inner button receives the text enumeration and shows its own caption for it.
            R_CrystalButton1.R_Text = value
        End Set
    End Property

    ''' <summary>
    ''' Forwarded unchanged; the meaning of DisplayMode is handled by the inner button.
    ''' </summary>
    <Browsable(True), DefaultValue(R_eReportMode.NormalMode), Category("Sollania FrontEnd Library"), _
    Description("Set this to DisplayMode if you want to display report without getting data.")> _
    Public Property R_ReportMode() As R_eReportMode
        Get
            Return R_CrystalButton1.R_ReportMode
        End Get
        Set(ByVal value As R_eReportMode)
            R_CrystalButton1.R_ReportMode = value
        End Set
    End Property

    <Browsable(True), DefaultValue(True), Category("Sollania FrontEnd Library"), Description("Set this to use R_ReportFontName on app config.")>
    Public Property R_UseAppFontName() As Boolean
        Get
            Return R_CrystalButton1.R_UseAppFontName
        End Get
        Set(ByVal value As Boolean)
            R_CrystalButton1.R_UseAppFontName = value
        End Set
    End Property

    ''' <summary>
    ''' These events match the inner button's event signatures one for one, so each bridge handler
    ''' below can pass its arguments straight through.
    ''' </summary>
    Public Event R_Prepare(ByRef plCancel As Boolean, ByVal poErrorList As R_Common.R_Exception)
    Public Event R_InstantiateReport(ByRef poTargetReport As CrystalDecisions.CrystalReports.Engine.ReportDocument)
    Public Event R_SetParameter(ByRef poReport As CrystalDecisions.CrystalReports.Engine.ReportDocument)
    Public Event R_SetSubReportParameter(ByRef poMainReport As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal pcSubReportName As String)
    Public Event R_GetData(ByRef poData As Object)
    Public Event R_GetSubReportData(ByRef poData As Object, ByVal pcSubReportName As String)
    Public Event R_SetOutputOption(ByRef peCrystalOutputOption As R_eCrystalOutputOption)
    Public Event R_SetLanguageData(ByRef poLanguageData As Object)
    Public Event R_SetSubReportLanguageData(ByRef poSubLanguageData As Object, ByVal pcSubReportName As String)

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' A property setter does not run during construction, so the initial Print value is pushed
        ' to the button here so that both controls agree from the start.
        R_CrystalButton1.R_Text = R_Text

        Dim loObject As R_CrystalOption = R_CrystalOption1

        ' These captions are set after InitializeComponent, so they replace whatever the designer
        ' gave the option control's inner controls.
        loObject._GroupboxCrystalOption.Text = "Output To"
        loObject._RadioButtonScreen.Text = "Screen"
        loObject._RadioButtonPrinter.Text = "Printer"
        loObject._ButtonProperties.Text = "Properties"
    End Sub

    'Bridge event
    Private Sub _CrystalCls_R_GetData(ByRef poData As Object) Handles R_CrystalButton1.R_GetData
        ' poData is passed ByRef, so data a subscriber assigns ends up in the button's variable.
        ' If nothing subscribes, RaiseEvent does nothing and poData stays as the button passed it.
        RaiseEvent R_GetData(poData)
    End Sub

    Private Sub _CrystalCls_R_GetSubReportData(ByRef poData As Object, ByVal pcSubReportName As String) _
        Handles R_CrystalButton1.R_GetSubReportData
        ' The subreport name is passed through, so one subscriber can return different data for
        ' each subreport.
        RaiseEvent R_GetSubReportData(poData, pcSubReportName)
    End Sub

    Private Sub _CrystalCls_R_InstantiateReport(ByRef poTargetReport As CrystalDecisions.CrystalReports.Engine.ReportDocument) _
        Handles R_CrystalButton1.R_InstantiateReport
        ' A report document the subscriber assigns to poTargetReport is returned to the button by
        ' reference.
        RaiseEvent R_InstantiateReport(poTargetReport)
    End Sub

    Private Sub _CrystalCls_R_Prepare(ByRef plCancel As Boolean, ByVal poErrorList As R_Common.R_Exception) Handles R_CrystalButton1.R_Prepare
        ' If a subscriber sets plCancel to True, that value reaches the button's variable, because
        ' the bridge passes it by reference.
        RaiseEvent R_Prepare(plCancel, poErrorList)
    End Sub

    Private Sub _CrystalCls_R_SetLanguageData(ByRef poLanguageData As Object) Handles R_CrystalButton1.R_SetLanguageData
        ' Language data assigned by the subscriber flows back to the button in the same way.
        RaiseEvent R_SetLanguageData(poLanguageData)
    End Sub

    Private Sub _CrystalCls_R_SetOutputOption(ByRef peCrystalOutputOption As R_eCrystalOutputOption) Handles R_CrystalButton1.R_SetOutputOption
        ' A subscriber may change the output option for this run; the changed value goes back to
        ' the button.
        RaiseEvent R_SetOutputOption(peCrystalOutputOption)
    End Sub

    Private Sub _CrystalCls_R_SetParameter(ByRef poReport As CrystalDecisions.CrystalReports.Engine.ReportDocument) _
        Handles R_CrystalButton1.R_SetParameter
        ' The subscriber receives the report document by reference and can set its parameters or
        ' replace it.
        RaiseEvent R_SetParameter(poReport)
    End Sub

    Private Sub _CrystalCls_R_SetSubReportLanguageData(ByRef poSubLanguageData As Object, ByVal pcSubReportName As String) _
        Handles R_CrystalButton1.R_SetSubReportLanguageData
        ' The subreport name lets one handler supply language data for each subreport separately.
        RaiseEvent R_SetSubReportLanguageData(poSubLanguageData, pcSubReportName)
    End Sub

    Private Sub _CrystalCls_R_SetSubReportParameter(ByRef poMainReport As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal pcSubReportName As String) _
        Handles R_CrystalButton1.R_SetSubReportParameter
        ' Receives the main report and a subreport name; the subscriber chooses which subreport's
        ' parameters to set.
        RaiseEvent R_SetSubReportParameter(poMainReport, pcSubReportName)
    End Sub
End Class
