' Renders a PDF form for each pending request and hands the file to storage. Main first loads the
' request list, then clears and recreates a temporary folder. For each request it loads the main
' and two sub-report data sets into module-level lists, chooses a report file and header labels by
' transaction code, and renders through ReportEngine. It then reads the PDF bytes into the request
' and saves it through GeneratePDFtoStorageCLS. The module fields carry data between calls, so
' getReport must run before the engine is set up for the same request.
Imports R_Common
Imports System.IO
Imports R_ReportEngine
Imports R_Storage
Imports GeneratePDFtoStorageCommon
Module GeneratePDFtoStorageProgram
    ''' <summary>
    ''' Sits under the application's own directory; Main deletes and recreates it on every run, so
    ''' PDFs from earlier runs do not survive.
    ''' </summary>
    Dim _temporaryFolderPath As String = Path.Combine(My.Application.Info.DirectoryPath, "temp")
    Dim _reportFolderPath As String = "C:\SELLAREL_PLATFORM\GeneratePDFtoStorage\Report"
    ''' <summary>
    ''' Filled once by getReportParam; stays the initial empty list if that load fails, and then
    ''' Main renders nothing.
    ''' </summary>
    Dim _goReportParam As New List(Of EngineParameterDTO)
    ''' <summary>
    ''' Replaced by getReport for each request and handed straight to the engine as ReportData, so
    ''' it always holds the rows of the request being rendered.
    ''' </summary>
    Dim _goReportList As New List(Of EngineResultDTO)
    ''' <summary>
    ''' Feeds both the working and goods permit sub-reports through GetSubReportDataList.
    ''' </summary>
    Dim _goSubReportList1 As New List(Of SubEngineResultDTO)
    ''' <summary>
    ''' Feeds only the approval list sub-report.
    ''' </summary>
    Dim _goSubReportList2 As New List(Of SubEngineResultDTO)

    ''' <summary>
    ''' Drives the whole run; a single outer Try means any exception, such as a missing report file,
    ''' ends processing of all remaining requests, not just the current one.
    ''' </summary>
    Sub Main()
        Dim resultFilePathFromWriter As String = ""
        Dim FILE_NAME As String = ""
        Try

            getReportParam()
            ' The recursive delete clears the folder together with everything in it, so
            ' CreateDirectory always starts from an empty folder.
            If Directory.Exists(_temporaryFolderPath) Then
                Directory.Delete(_temporaryFolderPath, True)
            End If
            Directory.CreateDirectory(_temporaryFolderPath)
            If _goReportParam.Count > 0 Then
                For Each par In _goReportParam
                    ' A Nothing entry stops the loop through Exit For, so later entries in the
                    ' list are not processed.
                    If Not par Is Nothing Then
                        ' Must come before the engine setup because ReportData and
                        ' GetSubReportDataList read the lists this call refreshes.
                        getReport(par)
                        Dim engine As New ReportEngine()
                        With engine
                            ' An unknown code gives Nothing from GetReportFilePath, and
                            ' File.Exists returns False for it, so that case also throws here.
                            Dim reportPath = GetReportFilePath(par.CTRANSACTION_CODE)
                            If System.IO.File.Exists(reportPath) = False Then
                                Throw New Exception("Report File not exist")
                            End If
                            .ReportFilePath = reportPath
                            .ReportData = _goReportList
                            ' For a code outside the four handled cases this is Nothing, because
                            ' GetDataParameter then returns no object.
                            .ReportParameter = GetDataParameter(par.CTRANSACTION_CODE)
                            .ReportOutput = eReportOutput.PDF

                            ' Day and month are zero-padded to two digits and the four-digit year
                            ' follows. For reference "R1" on day 5 of month 3 this gives
                            ' "EFORM-R1-0503" plus the year. Today is read once for all parts.
                            Dim ldToday As Date = Today
                            FILE_NAME = "EFORM-" + par.CREFERENCE_NO + "-" + String.Format("{0:00}", ldToday.Day).ToString() + String.Format("{0:00}", ldToday.Month).ToString() + (ldToday.Year).ToString()
                            ' The name carries only the reference and date, so two requests with
                            ' the same reference on the same day write to the same path in one
                            ' run.
                            .ReportOutputPath = Path.Combine(_temporaryFolderPath, FILE_NAME)
                            .SetCulture(GetCulture())
                            .SubReportDataList = GetSubReportDataList()
                            .SubReportParameterList = GetSubReportParameterList(par.CTRANSACTION_CODE, par.CUSER_ID)
                            .SaveAsFile((engine.ReportOutputPath))
                            ' The file is read back from ResultFilePath, the path the engine
                            ' reports as written, rather than from ReportOutputPath, which was
                            ' built without an extension.
                            resultFilePathFromWriter = .ResultFilePath
                        End With
                        ' The request object is filled in place with company, content, name and
                        ' extension before it is passed on, so saveStorage receives everything in
                        ' this one DTO.
                        par.CCOMPANY_ID = "ELNERIA"
                        par.OFILE = R_Utility.GetByteFromFile(resultFilePathFromWriter)
                        par.CFILE_NAME = FILE_NAME
                        par.CFILE_EXT = "pdf"
                        saveStorage(par)

                        Console.WriteLine(resultFilePathFromWriter)
                    Else
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            ' Reports the failure on the console as well as in the log, since this ends the run.
            Console.WriteLine(ex.Message)
            Logger.Log.Error(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Errors are caught here, so a failed save for one request is logged and the loop in Main goes
    ''' on to the next request.
    ''' </summary>
    Public Sub saveStorage(ByVal poParam As EngineParameterDTO)
        Dim loString As GeneratePDFtoStorageCLS


        loString = New GeneratePDFtoStorageCLS
        Try
            loString.saveStorage(poParam)
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Logger.Log.Error(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Looks up the text for a resource key through R_Utility.R_GetMessage, using
    ''' Resources_Dummy_Class as the type argument and the named resource set; every header label in
    ''' this module comes from here.
    ''' </summary>
    Private Function getMessagefromResources(ByVal pcResource As String) As String
        Return R_Common.R_Utility.R_GetMessage(GetType(Resources_Dummy_Class), pcResource, Nothing, "GeneratePDFtoStorageFrontResources_msgrsc")
    End Function

    ''' <summary>
    ''' Replaces the shared request list with what getParam returns; on an exception the previous
    ''' list is kept and the error is only logged.
    ''' </summary>
    Private Sub getReportParam()
        Dim loReportParam As GeneratePDFtoStorageCLS
        loReportParam = New GeneratePDFtoStorageCLS

        Try
            _goReportParam = loReportParam.getParam()

        Catch ex As Exception
            Logger.Log.Error(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Refreshes all three shared lists for one request. On any failure all three are reset to
    ''' empty lists, so a request never renders with rows left over from the previous one.
    ''' </summary>
    Private Sub getReport(ByVal poParam As EngineParameterDTO)
        Dim loReportList As GeneratePDFtoStorageCLS
        loReportList = New GeneratePDFtoStorageCLS

        Try
            _goReportList = loReportList.getReport(poParam)
            _goSubReportList1 = loReportList.getSubReport(poParam)
            _goSubReportList2 = loReportList.getSubReport2(poParam)
        Catch ex As Exception
            _goReportList = New List(Of EngineResultDTO)
            _goSubReportList1 = New List(Of SubEngineResultDTO)
            _goSubReportList2 = New List(Of SubEngineResultDTO)
            Logger.Log.Error(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Builds one label object per sub-report, keyed by the sub-report file name the engine matches
    ''' on. The same three sets are returned for every transaction code and user passed in.
    ''' </summary>
    Private Function GetSubReportParameterList(ByVal lcTransCode As String, ByVal lcUser As String) As Dictionary(Of String, Object)
        Dim result = New Dictionary(Of String, Object)

        Dim data1 = New SubReportParameterDTO() With {
        .H_NO = getMessagefromResources("H_NO"),
        .H_WORKINGLIST = getMessagefromResources("H_WORKINGLIST")
        }

        ' The working permit and goods permit label sets share H_NO but differ in their other
        ' headers, so each key gets its own DTO.
        result.Add("BPR00100FOWorkingPermitSubReport.rpt", data1)

        Dim data2 = New SubReportParameterDTO() With {
        .H_NO = getMessagefromResources("H_NO"),
        .H_ITEMLIST = getMessagefromResources("H_ITEMLIST"),
        .H_QTY = getMessagefromResources("H_QTY"),
        .H_DESC = getMessagefromResources("H_DESC")
        }

        result.Add("BPR00100FOGoodsPermitSubReport.rpt", data2)

        Dim data3 = New SubReportParameterDTO() With {
        .H_DESCRIPTION = getMessagefromResources("H_DESCRIPTION"),
        .H_NAME = getMessagefromResources("H_NAME"),
        .H_POSITION = getMessagefromResources("H_POSITION"),
        .H_ASSIGNMENTDATE = getMessagefromResources("H_ASSIGNMENTDATE")
        }

        result.Add("BPR00100APPRLISTSubReport.rpt", data3)
        Return result
    End Function

    ''' <summary>
    ''' Maps each sub-report file name to its rows. The key names must match those in
    ''' GetSubReportParameterList so that rows and labels pair up for the same sub-report.
    ''' </summary>
    Private Function GetSubReportDataList() As Dictionary(Of String, Object)
        Dim result = New Dictionary(Of String, Object)
        Dim data1 As New List(Of SubEngineResultDTO)
        ' Assigns the shared list itself, so the working and goods permit sub-reports receive the
        ' same rows from getSubReport.
        data1 = _goSubReportList1
        result.Add("BPR00100FOWorkingPermitSubReport.rpt", data1)
        result.Add("BPR00100FOGoodsPermitSubReport.rpt", data1)

        Dim data2 As New List(Of SubEngineResultDTO)
        data2 = _goSubReportList2
        ' The approval list sub-report gets the rows from getSubReport2 instead.
        result.Add("BPR00100APPRLISTSubReport.rpt", data2)

        Return result
    End Function

    ''' <summary>
    ''' Chooses the header label set by transaction code: 110010 fills the working permit title,
    ''' 110020 and 110030 build identical goods permit sets, and 110040 fills the overtime request
    ''' fields. Any other code, or an exception while building, leaves the function with its default
    ''' result of Nothing after logging.
    ''' </summary>
    Private Function GetDataParameter(ByVal poParam As String) As ReportParameterDTO
        Try
            Select Case poParam
                Case "110010"
                    Return New ReportParameterDTO() With
                    {
                        .P_COMPANYNAME = "ELNERIA",
                        .H_eFitOutWorkingPermit = getMessagefromResources("H_eFitOutWorkingPermit"),
                        .H_eReferenceNo = getMessagefromResources("H_eReferenceNo"),
                        .H_eReferenceDate = getMessagefromResources("H_eReferenceDate"),
                        .H_eTenant = getMessagefromResources("H_eTenant"),
                        .H_ePICName = getMessagefromResources("H_ePICName"),
                        .H_UNIT = getMessagefromResources("H_UNIT"),
                        .H_ePhoneNo = getMessagefromResources("H_ePhoneNo"),
                        .H_eTermandCondition = getMessagefromResources("H_eTermandCondition"),
                        .H_WORKINGSCHEDULEDATE = getMessagefromResources("H_WORKINGSCHEDULEDATE"),
                        .H_WORKINGSCHEDULETIME = getMessagefromResources("H_WORKINGSCHEDULETIME"),
                        .H_TO = getMessagefromResources("H_TO"),
                        .H_eVendorName = getMessagefromResources("H_eVendorName"),
                        .H_eVendorPIC = getMessagefromResources("H_eVendorPIC"),
                        .H_eVendorPhoneNo = getMessagefromResources("H_eVendorPhoneNo"),
                        .H_eSubmittedBy = getMessagefromResources("H_eSubmittedBy"),
                        .H_eCompanyName = getMessagefromResources("H_eCompanyName"),
                        .H_eSubmittedName = getMessagefromResources("H_eSubmittedName"),
                        .H_eSubmittedDate = getMessagefromResources("H_eSubmittedDate"),
                        .H_eApprovedBy = getMessagefromResources("H_eApprovedBy"),
                        .H_eFitOutName = getMessagefromResources("H_eFitOutName"),
                        .H_eDate = getMessagefromResources("H_eDate"),
                        .H_eEngineeringName = getMessagefromResources("H_eEngineeringName"),
                        .H_eAcknowledgedBy = getMessagefromResources("H_eAcknowledgedBy"),
                        .H_eSecurityName = getMessagefromResources("H_eSecurityName"),
                        .H_eGMOfficeName = getMessagefromResources("H_eGMOfficeName")
                    }
                ' Same label set as 110010 except that the title field is the goods permit one.
                Case "110020"
                    Return New ReportParameterDTO() With
                    {
                    .P_COMPANYNAME = "ELNERIA",
                        .H_eFitOutGoodsPermit = getMessagefromResources("H_eFitOutGoodsPermit"),
                        .H_eReferenceNo = getMessagefromResources("H_eReferenceNo"),
                        .H_eReferenceDate = getMessagefromResources("H_eReferenceDate"),
                        .H_eTenant = getMessagefromResources("H_eTenant"),
                        .H_ePICName = getMessagefromResources("H_ePICName"),
                        .H_UNIT = getMessagefromResources("H_UNIT"),
                        .H_ePhoneNo = getMessagefromResources("H_ePhoneNo"),
                        .H_eTermandCondition = getMessagefromResources("H_eTermandCondition"),
                        .H_WORKINGSCHEDULEDATE = getMessagefromResources("H_WORKINGSCHEDULEDATE"),
                        .H_WORKINGSCHEDULETIME = getMessagefromResources("H_WORKINGSCHEDULETIME"),
                        .H_TO = getMessagefromResources("H_TO"),
                        .H_eVendorName = getMessagefromResources("H_eVendorName"),
                        .H_eVendorPIC = getMessagefromResources("H_eVendorPIC"),
                        .H_eVendorPhoneNo = getMessagefromResources("H_eVendorPhoneNo"),
                        .H_eSubmittedBy = getMessagefromResources("H_eSubmittedBy"),
                        .H_eCompanyName = getMessagefromResources("H_eCompanyName"),
                        .H_eSubmittedName = getMessagefromResources("H_eSubmittedName"),
                        .H_eSubmittedDate = getMessagefromResources("H_eSubmittedDate"),
                        .H_eApprovedBy = getMessagefromResources("H_eApprovedBy"),
                        .H_eFitOutName = getMessagefromResources("H_eFitOutName"),
                        .H_eDate = getMessagefromResources("H_eDate"),
                        .H_eEngineeringName = getMessagefromResources("H_eEngineeringName"),
                        .H_eAcknowledgedBy = getMessagefromResources("H_eAcknowledgedBy"),
                        .H_eSecurityName = getMessagefromResources("H_eSecurityName"),
                        .H_eGMOfficeName = getMessagefromResources("H_eGMOfficeName")
                    }
                ' Identical to the 110020 case, in line with GetReportFilePath sending both codes
                ' to the same report file.
                Case "110030"
                    Return New ReportParameterDTO() With
                    {
                    .P_COMPANYNAME = "ELNERIA",
                        .H_eFitOutGoodsPermit = getMessagefromResources("H_eFitOutGoodsPermit"),
                        .H_eReferenceNo = getMessagefromResources("H_eReferenceNo"),
                        .H_eReferenceDate = getMessagefromResources("H_eReferenceDate"),
                        .H_eTenant = getMessagefromResources("H_eTenant"),
                        .H_ePICName = getMessagefromResources("H_ePICName"),
                        .H_UNIT = getMessagefromResources("H_UNIT"),
                        .H_ePhoneNo = getMessagefromResources("H_ePhoneNo"),
                        .H_eTermandCondition = getMessagefromResources("H_eTermandCondition"),
                        .H_WORKINGSCHEDULEDATE = getMessagefromResources("H_WORKINGSCHEDULEDATE"),
                        .H_WORKINGSCHEDULETIME = getMessagefromResources("H_WORKINGSCHEDULETIME"),
                        .H_TO = getMessagefromResources("H_TO"),
                        .H_eVendorName = getMessagefromResources("H_eVendorName"),
                        .H_eVendorPIC = getMessagefromResources("H_eVendorPIC"),
                        .H_eVendorPhoneNo = getMessagefromResources("H_eVendorPhoneNo"),
                        .H_eSubmittedBy = getMessagefromResources("H_eSubmittedBy"),
                        .H_eCompanyName = getMessagefromResources("H_eCompanyName"),
                        .H_eSubmittedName = getMessagefromResources("H_eSubmittedName"),
                        .H_eSubmittedDate = getMessagefromResources("H_eSubmittedDate"),
                        .H_eApprovedBy = getMessagefromResources("H_eApprovedBy"),
                        .H_eFitOutName = getMessagefromResources("H_eFitOutName"),
                        .H_eDate = getMessagefromResources("H_eDate"),
                        .H_eEngineeringName = getMessagefromResources("H_eEngineeringName"),
                        .H_eAcknowledgedBy = getMessagefromResources("H_eAcknowledgedBy"),
                        .H_eSecurityName = getMessagefromResources("H_eSecurityName"),
                        .H_eGMOfficeName = getMessagefromResources("H_eGMOfficeName")
                    }
                Case "110040"
                    Return New ReportParameterDTO() With
                    {
                        .P_COMPANYNAME = "ELNERIA",
                        .H_OvertimeRequest = getMessagefromResources("H_OvertimeRequest"),
                        .H_eReferenceNo = getMessagefromResources("H_eReferenceNo"),
                        .H_eReferenceDate = getMessagefromResources("H_eReferenceDate"),
                        .H_UNIT = getMessagefromResources("H_UNIT"),
                        .H_OvertimeRequestDate = getMessagefromResources("H_OvertimeRequestDate"),
                        .H_Zone = getMessagefromResources("H_ZONE"),
                        .H_Please = getMessagefromResources("H_Please"),
                        .H_OvertimePeriod = getMessagefromResources("H_OvertimePeriod")
                    }
            End Select
        Catch ex As Exception
            Logger.Log.Error(ex)
        End Try
    End Function

    ''' <summary>
    ''' Maps the transaction code to a report file under the report folder; 110020 and 110030 share
    ''' one file. Any other code returns Nothing, which Main turns into the missing file exception.
    ''' </summary>
    Private Function GetReportFilePath(ByVal poParam As String) As String
        Select Case poParam
            Case "110010"
                Return _reportFolderPath & "\BPR00100FOWorkingPermitReport.rpt"
            Case "110020"
                Return _reportFolderPath & "\BPR00100FOGoodsPermitReport.rpt"
            Case "110030"
                Return _reportFolderPath & "\BPR00100FOGoodsPermitReport.rpt"
            Case "110040"
                Return _reportFolderPath & "\BPR00100OvertimeRequestReport.rpt"
        End Select
    End Function

    ''' <summary>
    ''' Returns the shared list itself, so changes to the result also change the rows given to the
    ''' engine.
    ''' </summary>
    Private Function GetDataDetail() As List(Of EngineResultDTO)
        Dim result = New List(Of EngineResultDTO)
        result = _goReportList

        Return result
    End Function

    Private Function GetCulture() As System.Globalization.CultureInfo
        ' CreateSpecificCulture turns the neutral "EN" name into a specific culture, which
        ' SetCulture then applies to the rendering.
        Dim result As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CreateSpecificCulture("EN")
        Return result
    End Function

End Module

''' <summary>
''' Gives the whole program one shared logger, reached through Logger.Log.
''' </summary>
Public Class Logger
    Private Shared loLogger As R_Common.R_LoggerBase

    ''' <summary>
    ''' The shared constructor runs once, before Log is first read, so every caller gets the same
    ''' instance.
    ''' </summary>
    Shared Sub New()
        ' Create logger.
        loLogger = New R_Common.R_LoggerBase(GetType(Logger)) '<GetType(Logger)> merujuk ke file ini.

    End Sub

    ''' <summary>
    ''' The private constructor keeps callers from creating instances; only the shared members are
    ''' used.
    ''' </summary>
    Private Sub New()

    End Sub

    ' The property that will return the logger to log if any error occur.
    Public Shared ReadOnly Property Log As R_Common.R_LoggerBase
        Get
            ' Returns the instance built in the shared constructor and never replaces it.
            Return loLogger
        End Get
    End Property
End Class
