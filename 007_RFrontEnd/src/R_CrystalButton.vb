' Wraps a Crystal Reports helper, CrystalClass, in a clickable button so a form designer can set
' up report output from the property grid. Each designer property keeps its own backing field and
' pushes every new value into the private _CrystalCls instance. A click gives the helper this
' button and its owning form, then calls R_GetReport. WithEvents handlers catch the helper's
' events and raise them again unchanged as the button's own public events, so form code subscribes
' to the button and not to the helper.
Imports CrystalDecisions.CrystalReports.Engine
Partial Public Class R_CrystalButton
    Inherits R_RadButton

    Private _CrystalOption As R_CrystalOption
    Private _CrystalOutput As R_eCrystalOutputOption = R_eCrystalOutputOption.View
    Private _lShowReportWithNoData As Boolean = True
    Private _cNodataMessage As String = ""
    Private _cReportTitle As String
    Private _eText As R_eText.R_TextCrystalButton = R_eText.R_TextCrystalButton.Print
    ''' <summary>
    ''' Created by the field initializer, which runs before the constructor body and before
    ''' InitializeComponent, so every property setter below can forward to it without a null check.
    ''' WithEvents is what lets the Handles clauses in the Functions region attach to its events.
    ''' </summary>
    Private WithEvents _CrystalCls As New CrystalClass
    ''' <summary>
    ''' Fields with no initializer start at False or Nothing. They reach _CrystalCls only once their
    ''' setter runs, and until then the helper keeps whatever value it holds by itself.
    ''' </summary>
    Private _ShowExportButton As Boolean
    Private _ShowPrintButton As Boolean
    Private _EnableDrillDown As Boolean
    Private _cPdfFileName As String
    Private _ShowPrinterOption As Boolean
    Private _eReportMode As R_eReportMode = R_eReportMode.NormalMode
    Private _UseAppFontName As Boolean = True

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Goes through the property rather than the field so the text also reaches _CrystalCls.
        ' The empty initializer on _cNodataMessage is replaced here for every new button.
        R_NoDataMessage = "No data to display"
    End Sub

#Region "Property"

    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Sollania FrontEnd Library")> _
    <System.ComponentModel.Description("If you choose R_CrystalOption, R_CrystalOutput will be overriden by value of R_CrystalOption")> _
    Public Property R_CrystalOption As R_CrystalOption
        Get
            Return _CrystalOption
        End Get
        Set(ByVal value As R_CrystalOption)
            ' Each setter follows the same pattern: store locally, then push to _CrystalCls. The
            ' getter and the helper stay in step as long as the helper's value is changed through
            ' this button.
            _CrystalOption = value

            _CrystalCls.R_CrystalOption = _CrystalOption
        End Set
    End Property

    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DefaultValue(1)> _
    <System.ComponentModel.Category("Sollania FrontEnd Library")> _
    <System.ComponentModel.Description("Crystal Output")> _
    Public Property R_CrystalOutput() As R_eCrystalOutputOption
        Get
            Return _CrystalOutput
        End Get
        Set(ByVal value As R_eCrystalOutputOption)
            _CrystalOutput = value

            _CrystalCls.R_CrystalOutput = _CrystalOutput
        End Set
    End Property

    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DefaultValue(True)> _
    <System.ComponentModel.Category("Sollania FrontEnd Library")> _
    <System.ComponentModel.Description("Set this to True if you want to see the report even when data count is 0")> _
    Public Property R_ShowMainReportWithNoData() As Boolean
        Get
            Return _lShowReportWithNoData
        End Get
        Set(ByVal value As Boolean)
            _lShowReportWithNoData = value

            _CrystalCls.R_ShowMainReportWithNoData = _lShowReportWithNoData
        End Set
    End Property

    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DefaultValue("No data to display")> _
    <System.ComponentModel.Category("Sollania FrontEnd Library")> _
    <System.ComponentModel.Description("This message will appear if R_ShowReportWithNoData = false and report data count = 0")> _
    Public Property R_NoDataMessage() As String
        Get
            Return _cNodataMessage
        End Get
        Set(ByVal value As String)
            _cNodataMessage = value

            _CrystalCls.R_NoDataMessage = _cNodataMessage
        End Set
    End Property

    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.Browsable(True)> _
      <System.ComponentModel.DefaultValue("R_FormBase")> _
      <System.ComponentModel.Category("Sollania FrontEnd Library")> _
      <System.ComponentModel.Description("Set title form for report")> _
      Public Property R_ReportTitle() As String
        Get
            Return _cReportTitle
        End Get
        Set(ByVal value As String)
            _cReportTitle = value

            _CrystalCls.R_ReportTitle = _cReportTitle
        End Set
    End Property
    <System.ComponentModel.Bindable(False)> _
     <System.ComponentModel.Browsable(True)> _
      <System.ComponentModel.DefaultValue(False)> _
      <System.ComponentModel.Category("Sollania FrontEnd Library")> _
      <System.ComponentModel.Description("If set to True, crystal viewer will show export button")> _
      Public Property R_ShowExportButton() As Boolean
        Get
            Return _ShowExportButton
        End Get
        Set(ByVal value As Boolean)
            _ShowExportButton = value

            _CrystalCls.R_ShowExportButton = _ShowExportButton
        End Set
    End Property
    <System.ComponentModel.Bindable(False)> _
     <System.ComponentModel.Browsable(True)> _
      <System.ComponentModel.DefaultValue(False)> _
      <System.ComponentModel.Category("Sollania FrontEnd Library")> _
      <System.ComponentModel.Description("If set to True, crystal viewer will show print button")> _
      Public Property R_ShowPrintButton() As Boolean
        Get
            Return _ShowPrintButton
        End Get
        Set(ByVal value As Boolean)
            _ShowPrintButton = value
            _CrystalCls.R_ShowPrintButton = _ShowPrintButton
        End Set
    End Property

    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DefaultValue(1)> _
    <System.ComponentModel.Category("Sollania FrontEnd Library")> _
    <System.ComponentModel.Description("Text enumeration for this button")> _
    Public Property R_Text() As R_eText.R_TextCrystalButton
        Get
            Return _eText
        End Get

        Set(ByVal value As R_eText.R_TextCrystalButton)
            _eText = value
            ' The enum member name becomes the caption, e.g. Print gives "Print". At runtime the
            ' Initialized handler may replace it with localized text.
            Text = value.ToString
        End Set
    End Property
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.Browsable(True)> _
     <System.ComponentModel.DefaultValue(False)> _
     <System.ComponentModel.Category("Sollania FrontEnd Library")> _
     <System.ComponentModel.Description("Enable drilldown on crystal viewer")> _
     Public Property R_EnableDrillDown() As Boolean
        Get
            Return _EnableDrillDown
        End Get
        Set(ByVal value As Boolean)
            _EnableDrillDown = value

            _CrystalCls.R_EnableDrillDown = _EnableDrillDown
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the property grid, so it is set from code. The value is forwarded to the helper
    ''' like the others.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
     <System.ComponentModel.DefaultValue("R_FormBase")> _
      <System.ComponentModel.Category("Sollania FrontEnd Library")> _
      <System.ComponentModel.Description("Set user id and file name for Pdf")> _
      Public Property R_UserAndFileName() As String
        Get
            Return _cPdfFileName
        End Get
        Set(ByVal value As String)
            _cPdfFileName = value

            _CrystalCls.R_UserAndFileName = _cPdfFileName
        End Set
    End Property
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DefaultValue(False)> _
     <System.ComponentModel.Category("Sollania FrontEnd Library")> _
     <System.ComponentModel.Description("Set this to True if you want to show printer option, this property only applied if R_CrystalOption is nothing and R_CrystalOutput is print")> _
     Public Property R_ShowPrinterOption() As Boolean
        Get
            Return _ShowPrinterOption
        End Get
        Set(ByVal value As Boolean)
            _ShowPrinterOption = value

            _CrystalCls.R_ShowPrinterOption = _ShowPrinterOption
        End Set
    End Property
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DefaultValue(0)> _
    <System.ComponentModel.Category("Sollania FrontEnd Library")> _
    <System.ComponentModel.Description("Set this to DisplayMode if you want to display report without getting data.")> _
   Public Property R_ReportMode() As R_eReportMode
        Get
            Return _eReportMode
        End Get

        Set(ByVal value As R_eReportMode)
            _eReportMode = value
            _CrystalCls.R_ReportMode = _eReportMode
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DefaultValue(True)> _
    <System.ComponentModel.Category("Sollania FrontEnd Library")> _
    <System.ComponentModel.Description("Set this to use R_ReportFontName on app config.")> _
   Public Property R_UseAppFontName() As Boolean
        Get
            Return _UseAppFontName
        End Get

        Set(ByVal value As Boolean)
            _UseAppFontName = value
            _CrystalCls.R_UseAppFontName = _UseAppFontName
        End Set
    End Property
#End Region
#Region "Events"
    ''' <summary>
    ''' Each event here mirrors a helper event with the same signature and is raised from the
    ''' matching handler in the Functions region.
    ''' </summary>
    Public Event R_Prepare(ByRef plCancel As Boolean, ByVal poErrorList As R_Common.R_Exception)
    ''' <summary>
    ''' ByRef so a subscriber can assign the ReportDocument instance. The assignment flows back to
    ''' _CrystalCls through the handler's own ByRef parameter.
    ''' </summary>
    Public Event R_InstantiateReport(ByRef poReportDoc As ReportDocument)
    Public Event R_SetParameter(ByRef poReportDocument As ReportDocument)
    Public Event R_SetSubReportParameter(ByRef poMainReportDocument As ReportDocument, ByVal pcSubReportName As String)

    ''' <summary>
    ''' poData is ByRef and typed Object, so the subscriber assigns whatever data the report should
    ''' use, and it travels back to the helper the same way.
    ''' </summary>
    Public Event R_GetData(ByRef poData As Object)
    Public Event R_GetSubReportData(ByRef poData As Object, ByVal pcSubReportName As String)
    ''' <summary>
    ''' Lets a subscriber overwrite the output option the helper passed in before the helper carries
    ''' on.
    ''' </summary>
    Public Event R_SetOutputOption(ByRef peCrystalOutputOption As R_eCrystalOutputOption)
    Public Event R_SetLanguageData(ByRef poLanguageData As Object)
    Public Event R_SetSubReportLanguageData(ByRef poSubLanguageData As Object, pcSubReportName As String)
    Public Event R_PrintDialogResult(poResult As DialogResult)
#End Region

#Region "Functions"
    ''' <summary>
    ''' Both references are set before R_GetReport so the helper has them when it runs. DirectCast
    ''' throws InvalidCastException if the hosting form is not an R_FormBase, and gives Nothing when
    ''' the button is not on any form.
    ''' </summary>
    Private Sub R_CrystalButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Click

        _CrystalCls._oButton = Me
        _CrystalCls.R_ReportForm = DirectCast(FindForm(), R_FormBase)
        _CrystalCls.R_GetReport()

    End Sub

    ''' <summary>
    ''' Each handler passes its arguments on unchanged. Because ByRef parameters are passed ByRef
    ''' again to RaiseEvent, a value a subscriber writes, such as setting llCancel to True, lands in
    ''' the variable _CrystalCls passed in.
    ''' </summary>
    Private Sub _Prepare(ByRef llCancel As Boolean, ByVal loException As R_Common.R_Exception) Handles _CrystalCls.R_Prepare
        RaiseEvent R_Prepare(llCancel, loException)
    End Sub

    Private Sub _InstantiateReport(ByRef poReportDoc As ReportDocument) Handles _CrystalCls.R_InstantiateReport
        RaiseEvent R_InstantiateReport(poReportDoc)
    End Sub

    Private Sub _GetDataForReport(ByRef poData As Object) Handles _CrystalCls.R_GetData
        RaiseEvent R_GetData(poData)
    End Sub

    ''' <summary>
    ''' pcSubReportName is handed through so one subscriber can tell which subreport the requested
    ''' data is for.
    ''' </summary>
    Private Sub _GetDataForSubReport(ByRef poData As Object, pcSubReportName As String) Handles _CrystalCls.R_GetSubReportData
        RaiseEvent R_GetSubReportData(poData, pcSubReportName)
    End Sub

    Private Sub _SetParameterForSubReport(ByRef poMainReportDocument As ReportDocument, pcSubReportName As String) Handles _CrystalCls.R_SetSubReportParameter
        RaiseEvent R_SetSubReportParameter(poMainReportDocument, pcSubReportName)
    End Sub

    Private Sub _SetCrystalOutputOption(ByRef peCrystalOutputOption As R_eCrystalOutputOption) Handles _CrystalCls.R_SetOutputOption
        RaiseEvent R_SetOutputOption(peCrystalOutputOption)
    End Sub

    Private Sub _SetParameterForReport(ByRef loReportDocument As ReportDocument) Handles _CrystalCls.R_SetParameter
        RaiseEvent R_SetParameter(loReportDocument)
    End Sub

    Private Sub _SetLanguageData(ByRef poData As Object) Handles _CrystalCls.R_SetLanguageData
        RaiseEvent R_SetLanguageData(poData)
    End Sub

    Private Sub _R_SetSubReportLanguageData(ByRef poSubLanguageData As Object, pcSubReportName As String) Handles _CrystalCls.R_SetSubReportLanguageData
        RaiseEvent R_SetSubReportLanguageData(poSubLanguageData, pcSubReportName)
    End Sub

    ''' <summary>
    ''' poResult is passed by value, so unlike the ByRef events above, a subscriber cannot change
    ''' what the helper sees.
    ''' </summary>
    Private Sub _R_SetPrintDialogResult(poResult As DialogResult) Handles _CrystalCls.R_PrintDialogResult
        RaiseEvent R_PrintDialogResult(poResult)
    End Sub

    ''' <summary>
    ''' Skipped in the designer so the design surface keeps the plain enum caption. Only the Print
    ''' value is localized, looked up by the "Print" key in R_FrontEnd_msgrsc; any other R_Text
    ''' keeps its enum name as set by the R_Text setter.
    ''' </summary>
    Private Sub R_CrystalButton_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        If Me.DesignMode = False Then
            If R_Text = R_eText.R_TextCrystalButton.Print Then
                Text = R_Common.R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), "Print", Nothing, "R_FrontEnd_msgrsc")
            End If
        End If
    End Sub
#End Region
End Class
