' Builds a Crystal Reports document through a chain of events raised to the host and sends it to a
' viewer form, a printer, a PDF file or an .rpt file. R_GetReport drives each run: R_Prepare may
' cancel it, the locale is set, R_InstantiateReport supplies the document, then the main,
' subreport and language data events fill its tables before the output branch is chosen. All
' helpers read the same private fields behind the properties, and _SettingReportFormat rewrites
' date, time and number field formats from the current thread culture before output. Errors from
' every stage are collected in an R_Exception and either shown on the parent form or thrown.
Imports R_Common
Imports R_FrontEnd.R_FrontEndGlobal
Imports R_FrontEnd.R_GlobalVar
Imports R_FrontEndResources
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports Telerik.WinControls.UI

''' <summary>
''' One instance describes a report run. Its settings are plain fields read each time R_GetReport is
''' called, so they can be changed between calls. Handlers attached to the events below are called
''' synchronously, in the order R_GetReport raises them.
''' </summary>
Public Class CrystalClass

#Region "Delegate Method & Event"
    '1 Melakukan prepare sebelum melakukan cetak (main)
    '2 Membuat nama report position, name dari report
    '3 Melakukan instantiate
    '4 Melakukan pengambilan data utama untuk field di masing2 report (main)
    '5 Melakukan set parameter 
    '6 Melakukan pengambilan data sub report untuk field di masing2 report
    '7 Melakukan cetak
    '8 Menentukan aksi untuk properti Crystal


    Public Delegate Sub R_PrepareEventHandler(ByRef plCancel As Boolean, poErrorList As R_Common.R_Exception)
    ''' <summary>
    ''' The handler receives the document that R_GetReport has already created and set to a locale.
    ''' It normally loads a report definition into it, and it may replace the document through
    ''' ByRef. Leaving it Nothing makes R_GetReport stop with class error EFC012.
    ''' </summary>
    Public Delegate Sub R_InstantiateReportEventHandler(ByRef poReportDoc As ReportDocument)
    ''' <summary>
    ''' The handler assigns the main report data through ByRef. The object is used late-bound:
    ''' R_GetReport reads its Count and passes it to SetDataSource, so it must expose Count. A
    ''' Nothing result ends the run with the no-data message.
    ''' </summary>
    Public Delegate Sub R_GetDataEventHandler(ByRef poData As Object)
    ''' <summary>
    ''' Raised once for each subreport that has at least one table, with that subreport's name. The
    ''' object the handler assigns becomes the data source of the subreport's first table.
    ''' </summary>
    Public Delegate Sub R_GetSubReportDataEventHandler(ByRef poData As Object, pcSubReportName As String)
    ''' <summary>
    ''' Raised with the main document just before View or Print output, and inside the PDF and .rpt
    ''' exports when data rows exist. Handlers set report parameter values here. It is never raised
    ''' in display mode.
    ''' </summary>
    Public Delegate Sub R_SetParameterEventHandler(ByRef poReportDocument As ReportDocument)
    ''' <summary>
    ''' Raised once per subreport, and the handler always receives the main document plus the
    ''' subreport name. Subreport parameters are therefore addressed by name through the main
    ''' document.
    ''' </summary>
    Public Delegate Sub R_SetSubReportParameterEventHandler(ByRef poReportDocument As ReportDocument, pcSubReportName As String)
    ''' <summary>
    ''' Through ByRef, the handler may change the output after R_CrystalOption has been applied, so
    ''' its choice wins over both R_CrystalOutput and R_CrystalOption. It is raised only in normal
    ''' mode, and only once the data has been accepted.
    ''' </summary>
    Public Delegate Sub R_SetOutputOptionEventHandler(ByRef peCrystalOutputOption As R_eCrystalOutputOption)
    ''' <summary>
    ''' Receives OK or Cancel from the print dialog. The dialog is shown only when
    ''' R_ShowPrinterOption is True and no R_CrystalOption is set. OK is raised before printing
    ''' starts, and Cancel means nothing is printed.
    ''' </summary>
    Public Delegate Sub R_PrintDialogResultEventHandler(poResult As DialogResult)
    ''' <summary>
    ''' The handler supplies the object bound to the main report's second table. Each output branch
    ''' requires it to be non-empty only when the report has more than one table; otherwise the run
    ''' fails with EFC010.
    ''' </summary>
    Public Delegate Sub R_SetLanguageDataEventHandler(ByRef poLanguageData As Object)
    ''' <summary>
    ''' The handler supplies second-table data for the named subreport. R_GetReport passes the same
    ''' local for every subreport and never resets it, so a handler that leaves it untouched hands
    ''' on the previous subreport's value. With two or more tables, a missing or empty value fails
    ''' with EFC008.
    ''' </summary>
    Public Delegate Sub R_SetSubReportLanguageDataEventHandler(ByRef poSubLanguageData As Object, pcSubReportName As String)

    Public Event R_Prepare As R_PrepareEventHandler
    Public Event R_InstantiateReport As R_InstantiateReportEventHandler
    Public Event R_SetParameter As R_SetParameterEventHandler
    Public Event R_SetSubReportParameter As R_SetSubReportParameterEventHandler
    Public Event R_GetData As R_GetDataEventHandler
    Public Event R_GetSubReportData As R_GetSubReportDataEventHandler
    Public Event R_SetOutputOption As R_SetOutputOptionEventHandler
    Public Event R_SetLanguageData As R_SetLanguageDataEventHandler
    Public Event R_SetSubReportLanguageData As R_SetSubReportLanguageDataEventHandler
    Public Event R_PrintDialogResult As R_PrintDialogResultEventHandler
#End Region

#Region "Variable"
    'di isi sebelum instantiate dengan data default
    Private _CrystalOption As R_CrystalOption
    ''' <summary>
    ''' Used only while _CrystalOption is Nothing. Once an option object is set, R_GetReport takes
    ''' the output from its R_OutputOption instead.
    ''' </summary>
    Private _CrystalOutput As R_eCrystalOutputOption = R_eCrystalOutputOption.View
    ''' <summary>
    ''' With True, a data object whose Count is 0 is still bound and output. With False, the run
    ''' fails with _cNodataMessage, or with EFC006 when that message is blank.
    ''' </summary>
    Private _lShowReportWithNoData As Boolean = True
    Private _cNodataMessage As String = ""
    Private _cReportTitle As String
    ''' <summary>
    ''' Starts as a new R_FormBase. Errors are therefore displayed through it unless R_ReportForm is
    ''' set to Nothing, in which case they are thrown to the caller. It is also the popup owner of
    ''' every viewer this class opens.
    ''' </summary>
    Private _oParentForm As New R_FormBase
    ''' <summary>
    ''' Passed to the viewer form's _InitFromMaster on every View output, in both display and normal
    ''' mode.
    ''' </summary>
    Friend _oButton As New RadButton
    ''' <summary>
    ''' Set only by Pdf runs, from the return value of _CrystalRptToPdf. It is empty after a failed
    ''' export and keeps its last value across runs with other outputs.
    ''' </summary>
    Private _cPdfPath As String
    ''' <summary>
    ''' Shared by R_UserAndFileName and the PDF export. The export uses it as the file name without
    ''' extension and overwrites it when R_OverrideFilePath is True. The R_ExportFileFullName setter
    ''' clears it.
    ''' </summary>
    Private _cPdfFileName As String
    Private _ShowExportButton As Boolean
    Private _ShowPrintButton As Boolean
    Private _EnableDrillDown As Boolean
    Private _ShowPrinterOption As Boolean
    Private _ExportFileFullName As String
    ''' <summary>
    ''' In DisplayMode, R_GetReport raises no data, parameter, format or language events and outputs
    ''' the document exactly as R_InstantiateReport left it.
    ''' </summary>
    Private _eReportMode As R_eReportMode = R_eReportMode.NormalMode
    ''' <summary>
    ''' When True, each formatted document has the font family of its text, field and field heading
    ''' objects replaced with R_GlobalVar.ReportFontName, or Arial when that value is blank.
    ''' </summary>
    Private _UseAppFontName As Boolean = True
    Private _OverrideFilePath As Boolean = False
    Private _ReportFilePath As String = ""


#End Region

#Region "Property"
    <System.ComponentModel.Bindable(False), System.ComponentModel.Browsable(False), System.ComponentModel.Category("Sollania FrontEnd Library"), System.ComponentModel.Description("Report Form")>
    Public Property R_ReportForm As R_FormBase
        Get
            Return _oParentForm
        End Get
        Set(value As R_FormBase)
            _oParentForm = value
        End Set
    End Property

    <System.ComponentModel.Bindable(False), System.ComponentModel.Browsable(True), System.ComponentModel.Category("Sollania FrontEnd Library"), System.ComponentModel.Description("Export File (Full path File Name), it will emptying property R_UserAndFileName ")>
    Public Property R_ExportFileFullName As String
        Get
            Return _ExportFileFullName
        End Get
        Set(value As String)
            _ExportFileFullName = value
            ' Setting an export file clears the PDF file name. A later Pdf run without
            ' R_OverrideFilePath therefore fails with EFC007 unless R_UserAndFileName is set again
            ' after this property.
            R_UserAndFileName = ""
        End Set
    End Property

    <System.ComponentModel.Bindable(False), System.ComponentModel.Browsable(True), System.ComponentModel.Category("Sollania FrontEnd Library"), System.ComponentModel.Description("If you choose R_CrystalOption, R_CrystalOutput will be overriden by value of R_CrystalOption")>
    Public Property R_CrystalOption As R_CrystalOption
        Get
            Return _CrystalOption
        End Get
        Set(value As R_CrystalOption)
            _CrystalOption = value
        End Set
    End Property

    <System.ComponentModel.Bindable(False), System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue(1), System.ComponentModel.Category("Sollania FrontEnd Library"), System.ComponentModel.Description("Crystal Output")>
    Public Property R_CrystalOutput As R_eCrystalOutputOption
        Get
            Return _CrystalOutput
        End Get
        Set(value As R_eCrystalOutputOption)
            _CrystalOutput = value
        End Set
    End Property

    <System.ComponentModel.Bindable(False), System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue(True), System.ComponentModel.Category("Sollania FrontEnd Library"), System.ComponentModel.Description("Set this to True if you want to see the report even when data count is 0")>
    Public Property R_ShowMainReportWithNoData As Boolean
        Get
            Return _lShowReportWithNoData
        End Get
        Set(value As Boolean)
            _lShowReportWithNoData = value
        End Set
    End Property

    <System.ComponentModel.Bindable(False), System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue("No data to display"), System.ComponentModel.Category("Sollania FrontEnd Library"), System.ComponentModel.Description("This message will appear if R_ShowReportWithNoData = false and report data count = 0")>
    Public Property R_NoDataMessage As String
        Get
            Return _cNodataMessage
        End Get
        Set(value As String)
            _cNodataMessage = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue("R_FormBase"), System.ComponentModel.Category("Sollania FrontEnd Library"), System.ComponentModel.Description("Set title form for report")>
    Public Property R_ReportTitle As String
        Get
            Return _cReportTitle
        End Get
        Set(value As String)
            _cReportTitle = value
        End Set
    End Property

    ''' <summary>
    ''' Read after a Pdf run to find the file that was written. The value is not cleared by View,
    ''' Print or Crystal runs.
    ''' </summary>
    Public ReadOnly Property R_PdfFilePath As String
        Get
            Return _cPdfPath
        End Get
    End Property


    <System.ComponentModel.Browsable(False), System.ComponentModel.DefaultValue("R_FormBase"), System.ComponentModel.Category("Sollania FrontEnd Library"), System.ComponentModel.Description("Set user id and file name for Pdf")>
    Public Property R_UserAndFileName As String
        Get
            Return _cPdfFileName
        End Get
        Set(value As String)
            _cPdfFileName = value
        End Set
    End Property

    <System.ComponentModel.Bindable(False), System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue(False), System.ComponentModel.Category("Sollania FrontEnd Library"), System.ComponentModel.Description("If set to True, crystal viewer will show export button")>
    Public Property R_ShowExportButton As Boolean
        Get
            Return _ShowExportButton
        End Get
        Set(value As Boolean)
            _ShowExportButton = value
        End Set
    End Property

    <System.ComponentModel.Bindable(False), System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue(False), System.ComponentModel.Category("Sollania FrontEnd Library"), System.ComponentModel.Description("If set to True, crystal viewer will show print button")>
    Public Property R_ShowPrintButton As Boolean
        Get
            Return _ShowPrintButton
        End Get
        Set(value As Boolean)
            _ShowPrintButton = value
        End Set
    End Property

    <System.ComponentModel.Bindable(False), System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue(False), System.ComponentModel.Category("Sollania FrontEnd Library"), System.ComponentModel.Description("Enable drilldown on crystal viewer")>
    Public Property R_EnableDrillDown As Boolean
        Get
            Return _EnableDrillDown
        End Get
        Set(value As Boolean)
            _EnableDrillDown = value
        End Set
    End Property

    <System.ComponentModel.Bindable(False), System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue(False), System.ComponentModel.Category("Sollania FrontEnd Library"), System.ComponentModel.Description("Set this to True if you want to show printer option, this property only applied if R_CrystalOption is nothing and R_CrystalOutput is print")>
    Public Property R_ShowPrinterOption As Boolean
        Get
            Return _ShowPrinterOption
        End Get
        Set(value As Boolean)
            _ShowPrinterOption = value
        End Set
    End Property

    ''' <summary>
    ''' Only normal mode fetches data; the display branch in R_GetReport returns before any data
    ''' event is raised.
    ''' </summary>
    <System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue(0), System.ComponentModel.Category("Sollania FrontEnd Library"), System.ComponentModel.Description("Set this to DisplayMode if you want to display report without getting data.")>
    Public Property R_ReportMode As R_eReportMode
        Get
            Return _eReportMode
        End Get
        Set(value As R_eReportMode)
            _eReportMode = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue(True), System.ComponentModel.Category("Sollania FrontEnd Library"), System.ComponentModel.Description("Set this to use R_ReportFontName on app config.")>
    Public Property R_UseAppFontName As Boolean
        Get
            Return _UseAppFontName
        End Get
        Set(value As Boolean)
            _UseAppFontName = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue(False), System.ComponentModel.Category("Sollania FrontEnd Library"), System.ComponentModel.Description("Set this to use your own file path.")>
    Public Property R_OverrideFilePath As Boolean
        Get
            Return _OverrideFilePath
        End Get
        Set(value As Boolean)
            _OverrideFilePath = value
        End Set
    End Property

    ''' <summary>
    ''' Only the PDF export reads this path. When R_OverrideFilePath is True, both the folder and
    ''' the base file name come from it.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.Category("Sollania FrontEnd Library"), System.ComponentModel.Description("Set .pdf or .rpt file path. This property is needed if R_OverrideFilePath is 'True'")>
    Public Property R_ReportFilePath As String
        Get
            Return _ReportFilePath
        End Get
        Set(value As String)
            _ReportFilePath = value
        End Set
    End Property


#End Region

#Region "Common Method"

    ''' <summary>
    ''' Raises R_Prepare and returns False when a handler cancels. Errors a handler adds to the
    ''' list, and exceptions it throws, are both collected in loEx and handed to
    ''' ThrowExceptionIfErrors before the result is returned. When the result is False, R_GetReport
    ''' skips every later step of the run.
    ''' </summary>
    Private Function _Prepare() As Boolean
        Dim loData As Boolean = True
        Dim loEx As New R_Common.R_Exception
        Dim llCancel As Boolean = False
        Try
            RaiseEvent R_Prepare(llCancel, loEx)
            ' Either the cancel flag or any listed error counts as failure, so errors are checked
            ' even when the flag is left False.
            If llCancel = True OrElse loEx.ErrorList.Count > 0 Then
                loData = False
            End If
        Catch ex As Exception
            loData = False
            loEx.Add(ex)
        End Try
        loEx.ThrowExceptionIfErrors()
        Return loData
    End Function

    ''' <summary>
    ''' Exports the document to PDF and returns the full path written, or an empty string when any
    ''' step failed. The default target is TemporaryPath plus _cPdfFileName plus '.pdf', so the name
    ''' 'sales' gives TemporaryPath\sales.pdf. Errors are shown on _oParentForm, or thrown when it
    ''' is Nothing. With a parent form, the caller therefore gets an empty path and no exception.
    ''' </summary>
    Private Function _CrystalRptToPdf(poData As Object, poReportDoc As ReportDocument) As String
        Dim loReport As ReportDocument = poReportDoc
        Dim loEx As New R_Common.R_Exception
        Dim lcPdfPath As String = ""
        Dim lcFullPath As String
        Dim lcFolder As String = R_GlobalVar.TemporaryPath

        Try
            'Proses ketika file path dari pdf di override setelah membuat potition
            If R_OverrideFilePath = True Then
                ' The folder and base name both come from R_ReportFilePath, and any extension is
                ' dropped, so 'out\inv.rpt' exports to 'out\inv.pdf'. _cPdfFileName keeps the new
                ' name after the run, which changes R_UserAndFileName.
                lcFolder = IO.Path.GetDirectoryName(R_ReportFilePath)
                _cPdfFileName = IO.Path.GetFileNameWithoutExtension(R_ReportFilePath)
            End If
            ' Missing folders are created, including nested levels, before the export writes into
            ' them.
            If IO.Directory.Exists(lcFolder) = False Then
                IO.Directory.CreateDirectory(lcFolder)
            End If

            ' Checked after the override, so a blank R_UserAndFileName is accepted whenever
            ' R_ReportFilePath names the file.
            If String.IsNullOrEmpty(_cPdfFileName) = True Then
                Throw New Exception(R_ExternalException.R_GetClassError("EFC007").ErrDescp)
            End If
            With loReport
                ' In display mode the document is exported with no data object. In normal mode a
                ' Nothing object is an error, although R_GetReport already rejects Nothing before
                ' reaching this call.
                If poData Is Nothing AndAlso _eReportMode <> R_eReportMode.DisplayMode Then
                    Throw New Exception(R_ExternalException.R_GetClassError("EFC006").ErrDescp)
                End If
                ' With zero rows only parameters are set; the data source and formats are skipped,
                ' and the report is exported as loaded. In display mode nothing is applied.
                If poData IsNot Nothing AndAlso poData.count > 0 Then
                    ' R_GetReport has already bound this object to table 0. Binding and refreshing
                    ' again here keeps the same order used by View and Print: data first, then
                    ' parameters, then formats.
                    .SetDataSource(poData)
                    .Refresh()
                    _SetParameterForReport(loReport)
                    _SetParameterForSubReport(loReport)
                    _SettingReportFormat(loReport)
                ElseIf poData IsNot Nothing Then
                    _SetParameterForReport(loReport)
                    _SetParameterForSubReport(loReport)
                End If

                ' Path.Combine supplies the directory separator, so the folder works with or
                ' without a trailing backslash.
                lcFullPath = IO.Path.Combine(lcFolder, _cPdfFileName & ".pdf")
                .ExportToDisk(ExportFormatType.PortableDocFormat, lcFullPath)

                lcPdfPath = lcFullPath
            End With
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' The same reporting rule as R_GetReport: the message goes to the parent form when there
        ' is one, and otherwise the collected errors are handed to ThrowExceptionIfErrors.
        If loEx.Haserror = True Then
            If _oParentForm IsNot Nothing Then
                _oParentForm.R_DisplayException(loEx)
            Else
                loEx.ThrowExceptionIfErrors()
            End If
        End If
        Return lcPdfPath
    End Function

    ''' <summary>
    ''' Writes the document as a Crystal .rpt file named by R_ExportFileFullName with '.rpt'
    ''' appended. Unlike the PDF export, a data object with zero rows gets no parameters or formats.
    ''' Before export, every text and field object is switched to Arial Unicode MS at its current
    ''' size. Errors follow the same display-or-throw rule as the PDF export.
    ''' </summary>
    Private Sub _CrystalRptToFile(poData As Object, poReportDoc As ReportDocument)
        Dim loReport As ReportDocument = poReportDoc
        Dim loEx As New R_Exception
        Dim lcFullPath As String
        Dim lcFolder As String = IO.Path.GetDirectoryName(R_ExportFileFullName)
        Dim leCrystalOutput As R_eCrystalOutputOption = _CrystalOutput
        Dim lccExtension As String = String.Empty
        Try
            If String.IsNullOrWhiteSpace(R_ExportFileFullName) Then
                Throw New Exception(R_ExternalException.R_GetClassError("EFC007").ErrDescp)
            End If
            If IO.Directory.Exists(lcFolder) = False Then
                IO.Directory.CreateDirectory(lcFolder)
            End If
            With loReport
                If poData Is Nothing AndAlso _eReportMode <> R_eReportMode.DisplayMode Then
                    Throw New Exception(R_ExternalException.R_GetClassError("EFC006").ErrDescp)
                End If
                If poData IsNot Nothing AndAlso poData.count > 0 Then
                    .SetDataSource(poData)
                    .Refresh()
                    _SetParameterForReport(loReport)
                    _SetParameterForSubReport(loReport)
                    _SettingReportFormat(loReport)
                End If

                lccExtension = ".rpt"
                '' PROSES KHUSUS CRISTAL FORMAT : XLS, RPT
                Dim loReportObject As Object
                ' Walks every section and every object in it by index. Only text and field objects
                ' are changed, so other kinds such as lines, boxes and pictures keep their fonts.
                ' Font style is not carried over, only the size.
                For lnIndex As Integer = 0 To .ReportDefinition.Sections.Count - 1
                    For lnsubIdx As Integer = 0 To .ReportDefinition.Sections(lnIndex).ReportObjects.Count - 1
                        loReportObject = .ReportDefinition.Sections(lnIndex).ReportObjects(lnsubIdx)
                        If loReportObject.Kind = ReportObjectKind.TextObject Or loReportObject.Kind = ReportObjectKind.FieldObject Then
                            loReportObject.ApplyFont((New Font("Arial Unicode MS", loReportObject.Font.Size)))
                        End If
                        loReportObject = Nothing
                    Next
                Next

                ' The extension is appended without looking at the given name. 'out\sales' becomes
                ' 'out\sales.rpt', while 'out\sales.rpt' becomes 'out\sales.rpt.rpt'.
                lcFullPath = R_ExportFileFullName.Trim & lccExtension
                'Karena format standard crystal report hanya rpt
                .ExportToDisk(ExportFormatType.CrystalReport, lcFullPath)
            End With
        Catch ex As Exception
            loEx.Add(ex)
        End Try
        If loEx.Haserror = True Then
            If _oParentForm IsNot Nothing Then
                _oParentForm.R_DisplayException(loEx)
            Else
                loEx.ThrowExceptionIfErrors()
            End If
        End If
    End Sub

    ''' <summary>
    ''' These wrappers each raise one event. Where a parameter is ByRef, the handler can replace the
    ''' caller's local, which is how data, documents and the output choice flow back into
    ''' R_GetReport.
    ''' </summary>
    Private Sub _InstantiateReport(ByRef poReportDoc As ReportDocument)
        RaiseEvent R_InstantiateReport(poReportDoc)
    End Sub
    Private Sub _SetParameterForReport(poReportDocument As ReportDocument)
        RaiseEvent R_SetParameter(poReportDocument)
    End Sub
    ''' <summary>
    ''' Iterates the main document's Subreports collection and raises R_SetSubReportParameter once
    ''' per subreport, always passing the main document. With no subreports, nothing is raised.
    ''' </summary>
    Private Sub _SetParameterForSubReport(poMainReportDocument As ReportDocument)
        Dim loSubReportDocument As ReportDocument
        For Each loSubReportDocument In poMainReportDocument.Subreports
            RaiseEvent R_SetSubReportParameter(poMainReportDocument, loSubReportDocument.Name)
        Next
    End Sub

    Private Sub _GetDataForReport(ByRef poData As Object)
        RaiseEvent R_GetData(poData)
    End Sub
    Private Sub _GetDataForSubReport(ByRef poData As Object, pcSubReportName As String)
        RaiseEvent R_GetSubReportData(poData, pcSubReportName)
    End Sub
    ''' <summary>
    ''' ByRef on the caller's leCrystalOutput lets the handler change which output branch
    ''' R_GetReport selects next.
    ''' </summary>
    Private Sub _SetCrystalOutputOption(ByRef peCrystalOutputOption As R_eCrystalOutputOption)
        RaiseEvent R_SetOutputOption(peCrystalOutputOption)
    End Sub
    Private Sub _SetLanguageData(ByRef poData As Object)
        RaiseEvent R_SetLanguageData(poData)
    End Sub
    Private Sub _SetSubLanguageData(ByRef poData As Object, pcSubReportName As String)
        RaiseEvent R_SetSubReportLanguageData(poData, pcSubReportName)
    End Sub

    ''' <summary>
    ''' Rewrites the display format of date, date-time, time and number fields through the Report
    ''' Application Server object model, so they follow the current thread culture and
    ''' R_DateTimeFormat. It targets the main report, or the named subreport when pcSubReport is
    ''' given. Each matching field gets a fresh FieldFormat with the system default off, which is
    ''' copied onto the field and submitted with Modify. Any failure is rethrown as a plain
    ''' Exception that carries only the message.
    ''' </summary>
    Private Sub _SettingReportFormat(ByRef poReport As ReportDocument, Optional pcSubReport As String = "")
        ''format date time dan number  untuk tampilan
        Dim lcFieldObjects As CrystalDecisions.ReportAppServer.ReportDefModel.ReportObjects
        Dim loSubReport As CrystalDecisions.ReportAppServer.Controllers.SubreportClientDocument = Nothing
        ' The main document's client document; subreport objects are reached by name through its
        ' SubreportController.
        Dim loDoc As CrystalDecisions.ReportAppServer.ClientDoc.ISCDReportClientDocument = poReport.ReportClientDocument

        Try
            If Not String.IsNullOrWhiteSpace(pcSubReport) Then
                loSubReport = poReport.ReportClientDocument.SubreportController.GetSubreport(pcSubReport)
                lcFieldObjects = loSubReport.ReportDefController.ReportObjectController.GetReportObjectsByKind(CrystalDecisions.ReportAppServer.ReportDefModel.CrReportObjectKindEnum.crReportObjectKindField)
            Else
                lcFieldObjects = loDoc.ReportDefController.ReportObjectController.GetReportObjectsByKind(CrystalDecisions.ReportAppServer.ReportDefModel.CrReportObjectKindEnum.crReportObjectKindField)
            End If

            For Each lcFieldObject As CrystalDecisions.ReportAppServer.ReportDefModel.ReportObject In lcFieldObjects
                If lcFieldObject IsNot Nothing And lcFieldObject.Kind = CrystalDecisions.ReportAppServer.ReportDefModel.CrReportObjectKindEnum.crReportObjectKindField Then
                    Dim lcField As CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldObject = lcFieldObject
                    If lcField.FieldValueType = CrystalDecisions.ReportAppServer.DataDefModel.CrFieldValueTypeEnum.crFieldValueTypeDateField Or
                         lcField.FieldValueType = CrystalDecisions.ReportAppServer.DataDefModel.CrFieldValueTypeEnum.crFieldValueTypeDateTimeField Or
                         lcField.FieldValueType = CrystalDecisions.ReportAppServer.DataDefModel.CrFieldValueTypeEnum.crFieldValueTypeNumberField Or
                         lcField.FieldValueType = CrystalDecisions.ReportAppServer.DataDefModel.CrFieldValueTypeEnum.crFieldValueTypeTimeField Then
                        Dim loField As CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldObject = lcFieldObject
                        Dim loSCRFieldFormat As CrystalDecisions.ReportAppServer.ReportDefModel.FieldFormat = New CrystalDecisions.ReportAppServer.ReportDefModel.FieldFormat()
                        ' With the system default off, Crystal uses the separators, orders and
                        ' digits set below rather than its own regional defaults.
                        loSCRFieldFormat.CommonFormat.EnableSystemDefault = False

                        If lcField.FieldValueType = CrystalDecisions.ReportAppServer.DataDefModel.CrFieldValueTypeEnum.crFieldValueTypeDateField Or lcField.FieldValueType = CrystalDecisions.ReportAppServer.DataDefModel.CrFieldValueTypeEnum.crFieldValueTypeDateTimeField Then
                            ' Date-only fields stay date-only. A time-only field also receives the
                            ' time settings, and both cases then receive the date settings below.
                            ' Any other order leaves DateTimeOrder at the new format's default.
                            If lcField.FieldFormat.DateTimeFormat.DateTimeOrder = CrystalDecisions.ReportAppServer.ReportDefModel.CrDateTimeOrderEnum.crDateTimeOrderDateOnly Then
                                loSCRFieldFormat.DateTimeFormat.DateTimeOrder = CrystalDecisions.ReportAppServer.ReportDefModel.CrDateTimeOrderEnum.crDateTimeOrderDateOnly
                            ElseIf lcField.FieldFormat.DateTimeFormat.DateTimeOrder = CrystalDecisions.ReportAppServer.ReportDefModel.CrDateTimeOrderEnum.crDateTimeOrderTimeOnly Then
                                Dim loTimeFormat As Globalization.DateTimeFormatInfo = Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat
                                loSCRFieldFormat.DateTimeFormat.DateTimeOrder = CrystalDecisions.ReportAppServer.ReportDefModel.CrDateTimeOrderEnum.crDateTimeOrderTimeOnly
                                ' The return value is discarded. The lines that follow read
                                ' R_HourEnum, R_MinuteEnum and R_TimeBaseEnum from
                                ' R_DateTimeFormat, so this call stays ahead of those reads.
                                R_DateTimeFormat.R_GetFormatTimeEnum(Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortTimePattern)
                                ' Both separators take the culture's single TimeSeparator, and
                                ' seconds are always suppressed, so only hours and minutes are
                                ' shown.
                                loSCRFieldFormat.TimeFormat.HourMinuteSeparator = loTimeFormat.TimeSeparator
                                loSCRFieldFormat.TimeFormat.MinuteSecondSeparator = loTimeFormat.TimeSeparator
                                loSCRFieldFormat.TimeFormat.AMString = loTimeFormat.AMDesignator
                                loSCRFieldFormat.TimeFormat.PMString = loTimeFormat.PMDesignator
                                loSCRFieldFormat.TimeFormat.HourFormat = IIf(R_DateTimeFormat.R_HourEnum = R_DateTimeFormat.R_eHourFormat.NumericHour, CrystalDecisions.ReportAppServer.ReportDefModel.CrHourFormatEnum.crHourFormatNumericHour, CrystalDecisions.ReportAppServer.ReportDefModel.CrHourFormatEnum.crHourFormatNoLeadingZeroNumericHour)
                                loSCRFieldFormat.TimeFormat.MinuteFormat = IIf(R_DateTimeFormat.R_MinuteEnum = R_DateTimeFormat.R_eMinuteFormat.NumericMinute, CrystalDecisions.ReportAppServer.ReportDefModel.CrMinuteFormatEnum.crMinuteFormatNumericMinute, CrystalDecisions.ReportAppServer.ReportDefModel.CrMinuteFormatEnum.crMinuteFormatNoLeadingZeroNumericMinute)
                                loSCRFieldFormat.TimeFormat.SecondFormat = CrystalDecisions.ReportAppServer.ReportDefModel.CrSecondFormatEnum.crSecondFormatNoSecond
                                loSCRFieldFormat.TimeFormat.TimeBase = IIf(R_DateTimeFormat.R_TimeBaseEnum = R_DateTimeFormat.R_eTimeBaseFormat.HalfDay, CrystalDecisions.ReportAppServer.ReportDefModel.CrTimeBaseEnum.crTimeBase12Hour, CrystalDecisions.ReportAppServer.ReportDefModel.CrTimeBaseEnum.crTimeBase24Hour)

                            End If
                            ''set tanggal 
                            R_DateTimeFormat.R_GetFormatDateEnum(Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortDatePattern)
                            ' The culture's ShortDatePattern is passed to R_GetFormatDateEnum just
                            ' above, and the R_DateTimeFormat members read here select each part.
                            ' For example, DayMonthYear order, the Hyphen separator, leading-zero
                            ' day and month, and LongYear render a day-month-year date with
                            ' hyphens and a four-digit year.
                            loSCRFieldFormat.DateFormat.DayFormat = IIf(R_DateTimeFormat.R_DayEnum = R_DateTimeFormat.R_eDayFormat.LeadingZeroNumericDay, CrystalDecisions.Shared.DayFormat.LeadingZeroNumericDay, CrystalDecisions.Shared.DayFormat.NumericDay)
                            ' The month has three choices: a leading-zero number, a short month
                            ' name, or otherwise a plain number.
                            loSCRFieldFormat.DateFormat.MonthFormat = IIf(R_DateTimeFormat.R_MonthEnum = R_DateTimeFormat.R_eMonthFormat.LeadingZeroNumericMonth, CrystalDecisions.Shared.MonthFormat.LeadingZeroNumericMonth, IIf(R_DateTimeFormat.R_MonthEnum = R_DateTimeFormat.R_eMonthFormat.ShortMonth, CrystalDecisions.Shared.MonthFormat.ShortMonth, CrystalDecisions.Shared.MonthFormat.NumericMonth))
                            loSCRFieldFormat.DateFormat.YearFormat = IIf(R_DateTimeFormat.R_YearEnum = R_DateTimeFormat.R_eYearFormat.ShortYear, CrystalDecisions.Shared.YearFormat.ShortYear, CrystalDecisions.Shared.YearFormat.LongYear)

                            ' Any separator other than Hyphen falls back to '/', and both
                            ' separator positions always match.
                            loSCRFieldFormat.DateFormat.DateFirstSeparator = IIf(R_DateTimeFormat.R_SeparatorFormat = R_DateTimeFormat.R_eDateSeparator.Hyphen, "-", "/")
                            loSCRFieldFormat.DateFormat.DateSecondSeparator = IIf(R_DateTimeFormat.R_SeparatorFormat = R_DateTimeFormat.R_eDateSeparator.Hyphen, "-", "/")

                            ' The order falls back to year-month-day whenever neither DayMonthYear
                            ' nor MonthDayYear is set.
                            loSCRFieldFormat.DateFormat.DateOrder = IIf(R_DateTimeFormat.R_OrderFormat = R_DateTimeFormat.R_eDateOrder.DayMonthYear,
                                                                        CrystalDecisions.ReportAppServer.ReportDefModel.CrDateOrderEnum.crDateOrderDayMonthYear,
                                                                        IIf(R_DateTimeFormat.R_OrderFormat = R_DateTimeFormat.R_eDateOrder.MonthDayYear,
                                                                            CrystalDecisions.ReportAppServer.ReportDefModel.CrDateOrderEnum.crDateOrderMonthDayYear,
                                                                            CrystalDecisions.ReportAppServer.ReportDefModel.CrDateOrderEnum.crDateOrderYearMonthDay))
                        End If

                        ' Time-only fields get the same hour, minute and 12/24-hour mapping as the
                        ' time-only date-time case above, again with seconds suppressed.
                        If lcField.FieldValueType = CrystalDecisions.ReportAppServer.DataDefModel.CrFieldValueTypeEnum.crFieldValueTypeTimeField Then
                            '''' set hanya waktu saja 
                            Dim loTimeFormat As Globalization.DateTimeFormatInfo = Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat
                            R_DateTimeFormat.R_GetFormatTimeEnum(Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortTimePattern)
                            loSCRFieldFormat.TimeFormat.HourMinuteSeparator = loTimeFormat.TimeSeparator
                            loSCRFieldFormat.TimeFormat.MinuteSecondSeparator = loTimeFormat.TimeSeparator
                            loSCRFieldFormat.TimeFormat.AMString = loTimeFormat.AMDesignator
                            loSCRFieldFormat.TimeFormat.PMString = loTimeFormat.PMDesignator
                            loSCRFieldFormat.TimeFormat.HourFormat = IIf(R_DateTimeFormat.R_HourEnum = R_DateTimeFormat.R_eHourFormat.NumericHour, CrystalDecisions.ReportAppServer.ReportDefModel.CrHourFormatEnum.crHourFormatNumericHour, CrystalDecisions.ReportAppServer.ReportDefModel.CrHourFormatEnum.crHourFormatNoLeadingZeroNumericHour)
                            loSCRFieldFormat.TimeFormat.MinuteFormat = IIf(R_DateTimeFormat.R_MinuteEnum = R_DateTimeFormat.R_eMinuteFormat.NumericMinute, CrystalDecisions.ReportAppServer.ReportDefModel.CrMinuteFormatEnum.crMinuteFormatNumericMinute, CrystalDecisions.ReportAppServer.ReportDefModel.CrMinuteFormatEnum.crMinuteFormatNoLeadingZeroNumericMinute)
                            loSCRFieldFormat.TimeFormat.SecondFormat = CrystalDecisions.ReportAppServer.ReportDefModel.CrSecondFormatEnum.crSecondFormatNoSecond
                            loSCRFieldFormat.TimeFormat.TimeBase = IIf(R_DateTimeFormat.R_TimeBaseEnum = R_DateTimeFormat.R_eTimeBaseFormat.HalfDay, CrystalDecisions.ReportAppServer.ReportDefModel.CrTimeBaseEnum.crTimeBase12Hour, CrystalDecisions.ReportAppServer.ReportDefModel.CrTimeBaseEnum.crTimeBase24Hour)

                        End If

                        ' Numbers take the culture's decimal symbol, decimal digits and group
                        ' separator. In en-US, 1234.5 shows as 1,234.50, and in id-ID as 1.234,50.
                        ' A zero value is printed as the plain string '0'.
                        If lcField.FieldValueType = CrystalDecisions.ReportAppServer.DataDefModel.CrFieldValueTypeEnum.crFieldValueTypeNumberField Then
                            Dim loNumberFormat As Globalization.NumberFormatInfo = System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat
                            loSCRFieldFormat.NumericFormat.DecimalSymbol = loNumberFormat.NumberDecimalSeparator
                            loSCRFieldFormat.NumericFormat.NDecimalPlaces = loNumberFormat.NumberDecimalDigits
                            loSCRFieldFormat.NumericFormat.EnableUseLeadZero = True
                            loSCRFieldFormat.NumericFormat.ThousandsSeparator = True
                            loSCRFieldFormat.NumericFormat.ThousandSymbol = loNumberFormat.NumberGroupSeparator
                            loSCRFieldFormat.NumericFormat.ZeroValueString = "0"
                        End If
                        ' lcField and loField both reference lcFieldObject. CopyTo therefore
                        ' writes the new format onto that object, and Modify submits the same
                        ' object back through the controller. In the subreport case, a Nothing
                        ' loSubReport skips the Modify.
                        loSCRFieldFormat.CopyTo(loField.FieldFormat, True)
                        If Not String.IsNullOrWhiteSpace(pcSubReport) Then
                            If loSubReport IsNot Nothing Then
                                loSubReport.ReportDefController.ReportObjectController.Modify(lcField, loField)
                            End If
                        Else
                            poReport.ReportClientDocument.ReportDefController.ReportObjectController.Modify(lcField, loField)
                        End If

                    ElseIf lcField.FieldValueType = CrystalDecisions.ReportAppServer.DataDefModel.CrFieldValueTypeEnum.crFieldValueTypeStringField Then
                        Dim loLookField As CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldObject = lcFieldObject
                        Dim loSCRFieldFormat As CrystalDecisions.ReportAppServer.ReportDefModel.FieldFormat = New CrystalDecisions.ReportAppServer.ReportDefModel.FieldFormat()

                    End If
                End If
            Next
            ' Set Report Font by R_ReportFontName on app config
            If _UseAppFontName = True Then
                ' Applied to the main document even when the call targets a subreport. R_GetReport
                ' applies the font to each subreport document separately.
                Dim lcFontName As String = IIf(String.IsNullOrWhiteSpace(R_GlobalVar.ReportFontName), "Arial", R_GlobalVar.ReportFontName)
                ApplyFontAllText(poReport, lcFontName)
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the viewing, data and product locale IDs of the client document together. Indonesia and
    ''' Japan map to their own locales, and every other eCulture value maps to English.
    ''' </summary>
    Private Sub _SetCultureReport(poReport As ReportDocument, peCulture As R_Common.eCulture)
        If peCulture = R_Common.eCulture.Indonesia Then
            poReport.ReportClientDocument.PreferredViewingLocaleID = CrystalDecisions.ReportAppServer.DataDefModel.CeLocale.ceLocaleIndonesian
            poReport.ReportClientDocument.LocaleID = CrystalDecisions.ReportAppServer.DataDefModel.CeLocale.ceLocaleIndonesian
            poReport.ReportClientDocument.ProductLocaleID = CrystalDecisions.ReportAppServer.DataDefModel.CeLocale.ceLocaleIndonesian
        ElseIf peCulture = R_Common.eCulture.Japan Then
            poReport.ReportClientDocument.PreferredViewingLocaleID = CrystalDecisions.ReportAppServer.DataDefModel.CeLocale.ceLocaleJapanese
            poReport.ReportClientDocument.LocaleID = CrystalDecisions.ReportAppServer.DataDefModel.CeLocale.ceLocaleJapanese
            poReport.ReportClientDocument.ProductLocaleID = CrystalDecisions.ReportAppServer.DataDefModel.CeLocale.ceLocaleJapanese
        Else
            poReport.ReportClientDocument.PreferredViewingLocaleID = CrystalDecisions.ReportAppServer.DataDefModel.CeLocale.ceLocaleEnglish
            poReport.ReportClientDocument.LocaleID = CrystalDecisions.ReportAppServer.DataDefModel.CeLocale.ceLocaleEnglish
            poReport.ReportClientDocument.ProductLocaleID = CrystalDecisions.ReportAppServer.DataDefModel.CeLocale.ceLocaleEnglish
        End If
    End Sub

    ''' <summary>
    ''' Public entry point. It runs the event sequence, outputs the report, and displays or throws
    ''' the collected errors. The document is closed and disposed unless the output is View and the
    ''' run succeeded.
    ''' </summary>
    Public Sub R_GetReport()

        'local variable
        Dim loEx As New R_Common.R_Exception
        ' Created here so that locale settings can be applied before the handler loads it. This
        ' method owns the document and disposes it in Finally unless the viewer keeps it open.
        Dim loReportDoc As New ReportDocument
        Dim loResultData As Object = Nothing
        ' Starts as R_CrystalOutput. R_CrystalOption and then R_SetOutputOption may replace it,
        ' and the Finally block reads the final value when deciding whether to dispose.
        Dim leCrystalOutput As R_eCrystalOutputOption = _CrystalOutput

        ' loFieldMap receives the main report's language data and loLanguageData the subreports'.
        ' Both start as Nothing, and only loFieldMap is bound to the main document.
        Dim loFieldMap As Object = Nothing
        Dim loLanguageData As Object = Nothing
        Dim loFrmViewer As R_CrystalForm = Nothing
        Try
            ' A False result from R_Prepare skips the whole run and reports no error.
            If _Prepare() = True Then

                'set crystal report option
                If _CrystalOption IsNot Nothing Then
                    ' When set, the option object's output overrides R_CrystalOutput for this run.
                    leCrystalOutput = _CrystalOption.R_OutputOption
                End If

                'Set Language Culture

                'untuk report culture di render di saat belum masuk ke halaman report
                _SetCultureReport(loReportDoc, R_GlobalVar.ReportLanguage)

                ' The locale is set on the document created here before the handler runs. A
                ' handler that assigns a different document through ByRef gets none of those
                ' locale settings.
                _InstantiateReport(loReportDoc)

                ' A handler that sets the document to Nothing ends the run with EFC012.
                If loReportDoc IsNot Nothing Then
                    ' Display mode outputs the document exactly as the handler loaded it, and
                    ' loResultData stays Nothing. The PDF and .rpt exports accept a Nothing data
                    ' object only in this mode.
                    If _eReportMode = R_eReportMode.DisplayMode Then
                        Try
                            Select Case leCrystalOutput
                                Case R_eCrystalOutputOption.View
                                    loFrmViewer = New R_CrystalForm

                                    With loFrmViewer
                                        Dim loReportDocument As Object = loReportDoc
                                        Dim loBase As R_IFormBase = loFrmViewer
                                        ' The viewer is owned by the parent form, centred on
                                        ' screen and titled only when a title is set. It is shown
                                        ' non-modally, so R_GetReport returns while the viewer
                                        ' stays open.
                                        loFrmViewer._SetPopupOwner(_oParentForm)
                                        loFrmViewer.StartPosition = FormStartPosition.CenterScreen
                                        If String.IsNullOrEmpty(_cReportTitle) = False Then
                                            loFrmViewer.Text = _cReportTitle
                                        End If
                                        loFrmViewer.sShowExportButton(_ShowExportButton)
                                        loFrmViewer.sShowPrintButton(_ShowPrintButton)
                                        loFrmViewer.sEnableDrillDown(_EnableDrillDown)
                                        loBase._InitFromMaster(loReportDocument, R_eFormModel.Print, _oButton, Nothing)
                                        loFrmViewer.Show()
                                    End With
                                Case R_eCrystalOutputOption.Print
                                    ' With R_CrystalOption, the printer name, copies, collate flag
                                    ' and page range come from it. Without it, either a print
                                    ' dialog supplies them or one uncollated copy is printed.
                                    If _CrystalOption IsNot Nothing Then
                                        loReportDoc.PrintOptions.PrinterName = _CrystalOption.R_PrinterName
                                        With _CrystalOption
                                            loReportDoc.PrintToPrinter(.R_PrinterNumberCopies, .R_PrinterCollate, .R_PrinterFromPage, .R_PrinterToPage)
                                        End With
                                    Else
                                        If _ShowPrinterOption = True Then
                                            Dim loPrintDialog As New PrintDialog
                                            If loPrintDialog.ShowDialog() = DialogResult.OK Then
                                                RaiseEvent R_PrintDialogResult(DialogResult.OK)
                                                loReportDoc.PrintOptions.PrinterName = loPrintDialog.PrinterSettings.PrinterName
                                                With loPrintDialog.PrinterSettings
                                                    loReportDoc.PrintToPrinter(.Copies, .Collate, .FromPage, .ToPage)
                                                End With
                                            Else
                                                RaiseEvent R_PrintDialogResult(DialogResult.Cancel)
                                            End If
                                        Else
                                            ' Crystal reads a start and end page of 0 as the whole
                                            ' report, so this prints every page once on the
                                            ' document's current printer.
                                            loReportDoc.PrintToPrinter(1, False, 0, 0)
                                        End If
                                    End If
                                Case R_eCrystalOutputOption.Pdf
                                    _cPdfPath = _CrystalRptToPdf(loResultData, loReportDoc)
                                Case R_eCrystalOutputOption.Crystal
                                    _CrystalRptToFile(loResultData, loReportDoc)
                            End Select
                        Catch ex As Exception
                            Throw ex
                        End Try
                        ' Exit Try leaves before any data step. The Finally block still runs and
                        ' disposes the document unless the output was View.
                        Exit Try
                    End If
                    ' Main data is fetched before the subreports are filled, but it is bound to
                    ' the main table only after the subreport loop and the no-data check.
                    _GetDataForReport(loResultData)
                    If loReportDoc.Subreports.Count > 0 Then
                        For Each loSubReport As ReportDocument In loReportDoc.Subreports
                            Dim loResultSubReport As Object = Nothing
                            ' Subreports without tables skip the data and language events but
                            ' still receive formats and fonts.
                            If loSubReport.Database.Tables.Count > 0 Then
                                _GetDataForSubReport(loResultSubReport, loSubReport.Name)
                                ' The first table takes the handler's data with no check for
                                ' Nothing or row count. A second table requires non-empty language
                                ' data, or the run fails with EFC008.
                                loSubReport.Database.Tables(0).SetDataSource(loResultSubReport)
                                _SetSubLanguageData(loLanguageData, loSubReport.Name)
                                If loSubReport.Database.Tables.Count > 1 Then
                                    If loLanguageData Is Nothing OrElse loLanguageData.Count = 0 Then
                                        Throw New Exception(R_ExternalException.R_GetClassError("EFC008").ErrDescp)
                                    End If
                                    loSubReport.Database.Tables(1).SetDataSource(loLanguageData)
                                End If
                            End If
                            ' Formats the named subreport through the main document. When the app
                            ' font is enabled, this also reapplies that font to the main report.
                            _SettingReportFormat(loReportDoc, loSubReport.Name)
                            ' Set Report Font by R_ReportFontName on app config
                            If _UseAppFontName = True Then
                                Dim lcFontName As String = IIf(String.IsNullOrWhiteSpace(R_GlobalVar.ReportFontName), "Arial", R_GlobalVar.ReportFontName)
                                ApplyFontAllText(loSubReport, lcFontName)
                            End If

                        Next

                    End If
                    ' A Nothing data object always fails. A data object with Count 0 fails only
                    ' when R_ShowMainReportWithNoData is False. With the default True, an empty
                    ' table is bound and the run continues; with False, it throws the trimmed
                    ' R_NoDataMessage, or EFC006 when that message is blank.
                    If loResultData IsNot Nothing Then
                        If loResultData.Count > 0 Or _lShowReportWithNoData = True Then
                            loReportDoc.Database.Tables(0).SetDataSource(loResultData)
                            ' The output event is raised after the main table is bound, and its
                            ' ByRef result selects the branch below.
                            _SetCrystalOutputOption(leCrystalOutput)
                            _SetLanguageData(loFieldMap)

                            'Initialization using the Master Page
                            Select Case leCrystalOutput
                                Case R_eCrystalOutputOption.View
                                    loFrmViewer = New R_CrystalForm
                                    Dim loReportDocument As Object = loReportDoc
                                    If loFrmViewer IsNot Nothing Then
                                        ' Every output branch binds loFieldMap to the second table
                                        ' when the report has more than one table. A missing or
                                        ' empty map then fails with EFC010.
                                        If loReportDoc.Database.Tables.Count > 1 Then
                                            If loFieldMap Is Nothing OrElse loFieldMap.Count = 0 Then
                                                Throw New Exception(R_ExternalException.R_GetClassError("EFC010").ErrDescp)
                                            End If
                                            loReportDoc.Database.Tables(1).SetDataSource(loFieldMap)
                                        End If
                                        loFrmViewer._SetPopupOwner(_oParentForm)
                                        loFrmViewer.StartPosition = FormStartPosition.CenterScreen
                                        If String.IsNullOrEmpty(_cReportTitle) = False Then
                                            loFrmViewer.Text = _cReportTitle
                                        End If

                                        loFrmViewer.sShowExportButton(_ShowExportButton)
                                        loFrmViewer.sShowPrintButton(_ShowPrintButton)
                                        loFrmViewer.sEnableDrillDown(_EnableDrillDown)

                                        ' Parameters, subreport parameters and formats are applied
                                        ' after the data is bound and before the viewer is
                                        ' initialised. The viewer receives the document through
                                        ' _InitFromMaster with the Print form model.
                                        _SetParameterForReport(loReportDocument)
                                        _SetParameterForSubReport(loReportDoc)
                                        _SettingReportFormat(loReportDoc)
                                        '' end field formating const etc

                                        Dim loBase As R_IFormBase = loFrmViewer
                                        loBase._InitFromMaster(loReportDocument, R_eFormModel.Print, _oButton, Nothing)
                                        loFrmViewer.Show()
                                    End If
                                Case R_eCrystalOutputOption.Print

                                    If loReportDoc.Database.Tables.Count > 1 Then
                                        If loFieldMap Is Nothing OrElse loFieldMap.Count = 0 Then
                                            Throw New Exception(R_ExternalException.R_GetClassError("EFC010").ErrDescp)
                                        End If
                                        loReportDoc.Database.Tables(1).SetDataSource(loFieldMap)
                                    End If

                                    _SetParameterForReport(loReportDoc)
                                    _SetParameterForSubReport(loReportDoc)
                                    _SettingReportFormat(loReportDoc)
                                    ' Here R_CrystalOption supplies a whole PrinterSettings object
                                    ' through CreatePrinterSettings. Display mode instead passes
                                    ' the copies, collate flag and page values separately.
                                    If _CrystalOption IsNot Nothing Then
                                        Dim loPrintSetting As System.Drawing.Printing.PrinterSettings = CreatePrinterSettings()
                                        loReportDoc.PrintToPrinter(loPrintSetting, New System.Drawing.Printing.PageSettings, False)
                                    Else
                                        If _ShowPrinterOption = True Then
                                            Dim loPrintDialog As New PrintDialog
                                            If loPrintDialog.ShowDialog() = DialogResult.OK Then
                                                RaiseEvent R_PrintDialogResult(DialogResult.OK)
                                                ' The dialog's own settings object is used as it is,
                                                ' including the chosen printer, copies and page
                                                ' range.
                                                Dim poPrintSetting As System.Drawing.Printing.PrinterSettings = CreatePrinterSettings(loPrintDialog.PrinterSettings)

                                                loReportDoc.PrintToPrinter(poPrintSetting, New System.Drawing.Printing.PageSettings, False)
                                            Else
                                                RaiseEvent R_PrintDialogResult(DialogResult.Cancel)
                                            End If
                                        Else
                                            loReportDoc.PrintToPrinter(1, False, 0, 0)
                                        End If
                                    End If

                                ' The PDF and .rpt branches only bind the map here. Parameters and
                                ' formats are applied inside the export helpers, which skip them
                                ' when there are no rows.
                                Case R_eCrystalOutputOption.Pdf
                                    If loReportDoc.Database.Tables.Count > 1 Then
                                        If loFieldMap Is Nothing OrElse loFieldMap.Count = 0 Then
                                            Throw New Exception(R_ExternalException.R_GetClassError("EFC010").ErrDescp)
                                        End If
                                        loReportDoc.Database.Tables(1).SetDataSource(loFieldMap)
                                    End If
                                    ' Becomes empty if the export failed, because the helper
                                    ' reports its own errors and then returns an empty path.
                                    _cPdfPath = _CrystalRptToPdf(loResultData, loReportDoc)
                                Case R_eCrystalOutputOption.Crystal
                                    If loReportDoc.Database.Tables.Count > 1 Then
                                        If loFieldMap Is Nothing OrElse loFieldMap.Count = 0 Then
                                            Throw New Exception(R_ExternalException.R_GetClassError("EFC010").ErrDescp)
                                        End If
                                        loReportDoc.Database.Tables(1).SetDataSource(loFieldMap)
                                    End If
                                    _CrystalRptToFile(loResultData, loReportDoc)
                            End Select
                        Else
                            ' A no-data message set by the caller takes precedence over class
                            ' error EFC006.
                            If String.IsNullOrWhiteSpace(_cNodataMessage) = False Then
                                Throw New Exception(_cNodataMessage.Trim)
                            Else
                                Throw New Exception(R_ExternalException.R_GetClassError("EFC006").ErrDescp)
                            End If
                        End If
                    Else
                        ' A Nothing data object fails here whatever the value of
                        ' R_ShowMainReportWithNoData.
                        If String.IsNullOrWhiteSpace(_cNodataMessage) = False Then
                            Throw New Exception(_cNodataMessage.Trim)
                        Else
                            Throw New Exception(R_ExternalException.R_GetClassError("EFC006").ErrDescp)
                        End If
                    End If
                Else
                    Throw New Exception(R_ExternalException.R_GetClassError("EFC012").ErrDescp)
                End If
            End If
        Catch ex As Exception
            ' Errors from every stage end up in loEx, including those rethrown from the
            ' display-mode block, and are reported once after Finally.
            loEx.Add(ex)
        Finally
            ' The viewer is shown non-modally and still uses the document, so it is closed and
            ' disposed here only for non-View outputs or when the run failed.
            If leCrystalOutput <> R_eCrystalOutputOption.View OrElse loEx.Haserror = True Then
                If loReportDoc IsNot Nothing Then
                    loReportDoc.Close()
                    loReportDoc.Dispose()
                End If
            End If
        End Try

        If loEx.Haserror = True Then
            If _oParentForm IsNot Nothing Then
                _oParentForm.R_DisplayException(loEx)
            Else
                loEx.ThrowExceptionIfErrors()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the settings it is given, or R_CrystalOption.R_PrinterSettings when none is passed.
    ''' The no-argument call is made only when _CrystalOption is set. In both cases the
    ''' PrinterSettings created first is replaced.
    ''' </summary>
    Private Function CreatePrinterSettings(Optional poPrinterSettings As System.Drawing.Printing.PrinterSettings = Nothing) As System.Drawing.Printing.PrinterSettings
        Dim loPrinterSetting As New System.Drawing.Printing.PrinterSettings
        If poPrinterSettings Is Nothing Then
            loPrinterSetting = _CrystalOption.R_PrinterSettings
        Else
            loPrinterSetting = poPrinterSettings
        End If

        Return loPrinterSetting
    End Function

    ''' <summary>
    ''' Replaces the font family of every text, field and field heading object in the document's
    ''' ReportObjects, keeping each object's size and style. A 10pt bold field, for example, becomes
    ''' pcFontName 10pt bold. Objects are matched by runtime type name, so any other kind of object
    ''' is left unchanged.
    ''' </summary>
    Private Sub ApplyFontAllText(poReport As ReportDocument, pcFontName As String)
        ' Set Report Font by R_ReportFontName on app config
        For Each loReportObject As ReportObject In poReport.ReportDefinition.ReportObjects
            If loReportObject.GetType().Name.Equals("TextObject") Then
                Dim loTextObject As TextObject = CType(loReportObject, TextObject)
                Dim loNewTextFont = New Font(pcFontName, loTextObject.Font.Size, loTextObject.Font.Style)
                loTextObject.ApplyFont(loNewTextFont)
            ElseIf loReportObject.GetType().Name.Equals("FieldObject") Then
                Dim loFildObject As FieldObject = CType(loReportObject, FieldObject)
                Dim loNewTextFont = New Font(pcFontName, loFildObject.Font.Size, loFildObject.Font.Style)
                loFildObject.ApplyFont(loNewTextFont)
            ElseIf loReportObject.GetType().Name.Equals("FieldHeadingObject") Then
                Dim loHeaderFieldObject As FieldHeadingObject = CType(loReportObject, FieldHeadingObject)
                Dim loNewTextFont = New Font(pcFontName, loHeaderFieldObject.Font.Size, loHeaderFieldObject.Font.Style)
                loHeaderFieldObject.ApplyFont(loNewTextFont)
            End If
        Next
    End Sub

#End Region

End Class
