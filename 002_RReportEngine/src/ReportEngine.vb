' Produces a report file through a CrystalClass helper. OnSaveAsFile configures a new helper,
' calls R_GetReport and then records where the output landed in ResultFilePath. Handlers for the
' helper's events supply the inputs: they load the template from ReportFilePath, pass ReportData
' as the main data, and copy the properties of ReportParameter and of the per-sub-report objects
' into matching Crystal parameters. Errors are gathered in an R_Exception and rethrown only after
' the helper is released.
Imports System.ComponentModel
Imports R_Common
Imports R_FrontEnd
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Globalization
Imports System.Threading

Public Class ReportEngine
    Inherits R_CrystalAssemblyBase

#Region "Private Members"
    ''' <summary>
    ''' Declared WithEvents, so each instance assigned here is wired to the Handles methods below,
    ''' and assigning Nothing unwires them.
    ''' </summary>
    Private WithEvents _CrystalClass As New CrystalClass
#End Region

#Region "Contructor"
    ''' <summary>
    ''' The sub-report handlers call Where on both dictionaries without a null check, so callers
    ''' must assign them before sub-report events are handled.
    ''' </summary>
    Public Sub New()
        ReportData = Nothing
        SubReportDataList = Nothing
        SubReportParameterList = Nothing
    End Sub
#End Region

#Region "Public Property"
    Public Property ReportOutput As eReportOutput
    Public Property ReportFilePath As String
    Public Property ReportOutputPath As String
    Public Property ReportParameter As Object
    Public Property ReportData As Object
    Public Property SubReportDataList As Dictionary(Of String, Object)
    Public Property SubReportParameterList As Dictionary(Of String, Object)

    ''' <summary>
    ''' Stays empty until a save gets past R_GetReport. A failed save leaves the previous value in
    ''' place.
    ''' </summary>
    Private _ResultFilePath As String = ""
    Public ReadOnly Property ResultFilePath As String
        Get
            Return _ResultFilePath
        End Get
    End Property

#End Region

    Protected Overrides ReadOnly Property GetLog As R_Common.R_LoggerBase
        Get
            Return ReportEngineLogger.Log
        End Get
    End Property

    Public Sub SetCulture(poCulture As System.Globalization.CultureInfo)
        Thread.CurrentThread.CurrentCulture = poCulture
    End Sub

    Public Overrides Sub SetParameters(ParamArray pcParameters() As String)

    End Sub

    ''' <summary>
    ''' ReportOutputPath serves as both the helper's report path and its export name. pcFullFileName
    ''' only becomes R_UserAndFileName.
    ''' </summary>
    Protected Overrides Sub OnSaveAsFile(pcFullFileName As String)
        Dim lo_ex As New R_Exception

        Try
            ' A fresh helper per call means each save starts with no state left over from an
            ' earlier export.
            _CrystalClass = New CrystalClass
            _CrystalClass.R_ReportForm = Nothing
            _CrystalClass.R_UserAndFileName = pcFullFileName
            If ReportOutput = eReportOutput.Pdf Then
                _CrystalClass.R_CrystalOutput = R_eCrystalOutputOption.Pdf
            Else
                _CrystalClass.R_CrystalOutput = R_eCrystalOutputOption.Crystal
            End If
            _CrystalClass.R_OverrideFilePath = True

            _CrystalClass.R_ReportFilePath = ReportOutputPath
            _CrystalClass.R_ExportFileFullName = ReportOutputPath
            _CrystalClass.R_GetReport()

            If ReportOutput = eReportOutput.Pdf Then
                _ResultFilePath = _CrystalClass.R_PdfFilePath
            Else
                ' Only the Rpt branch builds the name here. An output path of out\inv gives
                ' out\inv.rpt, while PDF takes the path the helper reports.
                _ResultFilePath = _CrystalClass.R_ExportFileFullName & ".rpt"
            End If

        Catch ex As Exception
            lo_ex.Add(ex)
        Finally
            ' Runs on success and failure alike, dropping the helper and its event wiring before
            ' any error is rethrown.
            If Not _CrystalClass Is Nothing Then
                _CrystalClass = Nothing
            End If
        End Try

        lo_ex.ThrowExceptionIfErrors()
    End Sub

#Region "Handling Event Crystal Property"
    Private Sub _CrystalClass_R_InstantiateReport(ByRef poTargetReport As CrystalDecisions.CrystalReports.Engine.ReportDocument) Handles _CrystalClass.R_InstantiateReport
        Dim lo_report As New ReportDocument
        ' Reads the template from ReportFilePath, not from the output path.
        lo_report.Load(ReportFilePath)

        poTargetReport = lo_report
    End Sub

    Private Sub _CrystalClass_R_GetData(ByRef poData As Object) Handles _CrystalClass.R_GetData
        Dim llHaveError As Boolean = False

        Try
            ' Passes ReportData through unchanged, so a Nothing value reaches the helper as
            ' Nothing.
            poData = ReportData
        Catch ex As Exception
            llHaveError = True
        End Try

    End Sub

    Private Sub _CrystalClass_R_SetParameter(ByRef poReport As CrystalDecisions.CrystalReports.Engine.ReportDocument) Handles _CrystalClass.R_SetParameter
        Dim loCollection As PropertyDescriptorCollection
        Dim loType As Type
        Dim lcColName As String
        Dim llUserFalse As Boolean
        Dim lo_param As ParameterField
        Dim loObject As Object

        Dim loTemp As Object = ReportParameter
        If loTemp IsNot Nothing Then
            loType = loTemp.GetType()

            ' Each property of the parameter object is matched by name against the report's
            ' parameter fields. Properties without a returned field are skipped.
            loCollection = TypeDescriptor.GetProperties(loType)
            For Each loPropertyDescriptor As PropertyDescriptor In loCollection
                lcColName = loPropertyDescriptor.Name
                loObject = loPropertyDescriptor.GetValue(loTemp)
                llUserFalse = True
                lo_param = poReport.ParameterFields(lcColName)
                If Not lo_param Is Nothing Then
                    ' Nothing is sent as an empty string. A property Title that is Nothing sets
                    ' parameter Title to "".
                    poReport.SetParameterValue(lcColName, If(loObject Is Nothing, "", loObject))
                End If
            Next
        End If
    End Sub

    Private Sub _CrystalClass_R_GetSubReportData(ByRef poData As Object, pcSubReportName As String) Handles _CrystalClass.R_GetSubReportData
        Dim loObject As Object

        ' Returns the value of the first entry whose key equals the sub-report name, or Nothing
        ' when no key matches.
        loObject = SubReportDataList.Where(Function(x) x.Key = pcSubReportName).Select(Function(x) x.Value).FirstOrDefault
        poData = loObject
    End Sub

    Private Sub _CrystalClass_R_SetSubReportParameter(ByRef poMainReport As CrystalDecisions.CrystalReports.Engine.ReportDocument, pcSubReportName As String) Handles _CrystalClass.R_SetSubReportParameter
        Dim loCollection As PropertyDescriptorCollection
        Dim loType As Type
        Dim lcColName As String
        Dim llUserFalse As Boolean
        Dim lo_param As ParameterField
        Dim loObject As Object = SubReportParameterList.Where(Function(x) x.Key = pcSubReportName).Select(Function(x) x.Value).FirstOrDefault

        Dim loTemp As Object = loObject
        If loTemp IsNot Nothing Then
            loType = loTemp.GetType()

            loCollection = TypeDescriptor.GetProperties(loType)
            For Each loPropertyDescriptor As PropertyDescriptor In loCollection
                lcColName = loPropertyDescriptor.Name
                loObject = loPropertyDescriptor.GetValue(loTemp)
                llUserFalse = True
                ' Same name matching as the main report, but both the lookup and the assignment
                ' are scoped to the named sub-report.
                lo_param = poMainReport.ParameterFields(lcColName, pcSubReportName)
                If Not lo_param Is Nothing Then
                    poMainReport.SetParameterValue(lcColName, If(loObject Is Nothing, "", loObject), pcSubReportName)
                End If
            Next
        End If
    End Sub

#End Region

End Class
