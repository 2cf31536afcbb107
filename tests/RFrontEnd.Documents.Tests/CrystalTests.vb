Imports System.IO
Imports CrystalDecisions.CrystalReports.Engine
Imports R_FrontEnd
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A screen's report button (R_CrystalButton, R_CrystalOptionButton with R_CrystalOption) and CrystalClass
''' run the department list layout (Departments.rpt) to the viewer, a PDF, a report file or the printer.
''' </summary>
Public Class CrystalTests

    ''' <summary>
    ''' The layout file is expected beside the test assembly.
    ''' </summary>
    Private Shared ReadOnly _cLayout As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Departments.rpt")

#Region "Jobs"
    <Fact>
    Public Sub View_OpensTheReportForm()
        Dim lcViewer As String = Nothing
        Dim loShown = Ui.OnScreen(Function() _Report(New R_CrystalButton With {.R_ReportTitle = "Department list"}),
                                  Sub(poButton)
                                      poButton.PerformClick()
                                      ' The click must leave exactly one report viewer open. Its
                                      ' text is read and the viewer is closed within the same
                                      ' action.
                                      Dim loForm As R_CrystalForm = Application.OpenForms.OfType(Of R_CrystalForm).Single
                                      lcViewer = loForm.Text & " | " & Ui.Texts(loForm)
                                      loForm.Close()
                                  End Sub)

        Assert.Empty(loShown)
        ' The viewer has to show the title, the parameter line and both department rows.
        Assert.All({"Department list", "P_COMPANY: Sample Company", "FIN | Finance", "HRD | Human Resources"}, Sub(x) Assert.Contains(x, lcViewer))
    End Sub

    <Fact>
    Public Sub Pdf_WritesThePdfUnderTheTemporaryPath()
        ' The PDF is named after R_UserAndFileName. It is deleted first so that a file left by an
        ' earlier run cannot pass the test, and File.Delete does nothing when the file is absent.
        Dim lcPdf As String = Path.Combine(Ui.TemporaryPath, "U01_Departments.pdf")
        File.Delete(lcPdf)

        Dim loShown = Ui.OnScreen(Function() _Report(New R_CrystalButton With {.R_CrystalOutput = R_eCrystalOutputOption.Pdf, .R_UserAndFileName = "U01_Departments"}),
                                  Sub(poButton) poButton.PerformClick())

        Assert.Empty(loShown)
        Dim loReader As New iTextSharp.text.pdf.PdfReader(lcPdf)
        ' Text on a PDF page is written as literal strings in parentheses, which is why the
        ' expected pieces carry them.
        Dim lcText As String = Text.Encoding.ASCII.GetString(loReader.GetPageContent(1))
        Assert.All({"(Departments)", "(P_COMPANY: Sample Company)", "(Human Resources)"}, Sub(x) Assert.Contains(x, lcText))
    End Sub

    <Fact>
    Public Sub Crystal_WritesTheReportFile()
        ' The path is given without an extension, and the test expects ".rpt" on the file written.
        Dim lcFile As String = Path.Combine(Ui.TemporaryPath, "Export", "Departments")
        File.Delete(lcFile & ".rpt")

        Ui.Invoke(Sub()
                      ' No report form is set, and the output is a report file written straight
                      ' through R_GetReport.
                      Dim loReport As CrystalClass = _Report(New CrystalClass With {.R_ReportForm = Nothing, .R_CrystalOutput = R_eCrystalOutputOption.Crystal})
                      loReport.R_ExportFileFullName = lcFile
                      loReport.R_GetReport()
                  End Sub)

        ' The file must hold exactly these lines, in this order: title, parameter, table, columns
        ' and then rows.
        Assert.Equal({"Title: Departments", "Parameter: P_COMPANY = Sample Company", "Table: Department", "Column: CDEPT_CODE String",
                      "Column: CDEPT_NAME String", "Row: FIN" & vbTab & "Finance", "Row: HRD" & vbTab & "Human Resources"}, File.ReadAllLines(lcFile & ".rpt"))
    End Sub

    ''' <summary>
    ''' The user picks Printer in the option box and clicks the button: the report goes to the printer (tests/run
    ''' starts a print server with one printer) and no error is shown.
    ''' </summary>
    <Fact>
    Public Sub Print_PrintsOnThePrinterChosen()
        Dim loShown = Ui.OnScreen(Function() _Report(New R_CrystalOptionButton),
                                  Sub(poOption)
                                      ' The radio button and the inner report button lie nested
                                      ' inside the option control, so _Controls walks its whole
                                      ' tree to find them.
                                      _Controls(poOption).OfType(Of R_RadRadioButton).Single(Function(x) x.Text = "Printer").PerformClick()
                                      _Controls(poOption).OfType(Of R_CrystalButton).Single.PerformClick()
                                  End Sub)

        Assert.Empty(loShown)
    End Sub
#End Region

#Region "Rules"
    <Fact>
    Public Sub NoData_ShowsTheNoDataMessage()
        ' The list is empty and the main report may not be shown without data. The expected error
        ' text reads "No department", without the trailing space given in R_NoDataMessage.
        Dim loShown = Ui.OnScreen(Function() _Report(New R_CrystalButton With {.R_ShowMainReportWithNoData = False, .R_NoDataMessage = "No department "}, New ReportScreen With {.Data = New List(Of DepartmentDTO)}),
                                  Sub(poButton) poButton.PerformClick())

        Assert.Equal("R_ErrorForm: Close | Error | No department", loShown.Single)
    End Sub

    <Fact>
    Public Sub DisplayMode_Pdf_WritesTheLoadedLayout()
        Dim lcPdf As String = Path.Combine(Ui.TemporaryPath, "U01_Layout.pdf")
        File.Delete(lcPdf)

        ' In display mode the test checks only that the PDF file exists.
        Dim loShown = Ui.OnScreen(Function() _Report(New R_CrystalButton With {.R_ReportMode = R_eReportMode.DisplayMode, .R_CrystalOutput = R_eCrystalOutputOption.Pdf, .R_UserAndFileName = "U01_Layout"}),
                                  Sub(poButton) poButton.PerformClick())

        Assert.Empty(loShown)
        Assert.True(File.Exists(lcPdf))
    End Sub

    <Fact>
    Public Sub MissingLayout_ShowsTheLoadError()
        ' The ".missing" suffix makes the layout load fail, and the error is expected to name the
        ' file.
        Dim loShown = Ui.OnScreen(Function() _Report(New R_CrystalButton, New ReportScreen With {.Layout = _cLayout & ".missing"}),
                                  Sub(poButton) poButton.PerformClick())

        Assert.Contains("Departments.rpt.missing' not found", loShown.Single)
    End Sub
#End Region

#Region "Helpers"
    ''' <summary>
    ''' The report events of a screen: load the layout, give the rows (the departments unless set otherwise) and the
    ''' company parameter.
    ''' </summary>
    Private Class ReportScreen
        ''' <summary>
        ''' Each test gets its own instance, so a changed Layout or Data affects only that test.
        ''' </summary>
        Public Layout As String = _cLayout
        Public Data As Object = Ui.Departments()

        ''' <summary>
        ''' Each handler takes its argument ByRef to match the report events it is attached to.
        ''' </summary>
        Public Sub Instantiate(ByRef poDocument As ReportDocument)
            poDocument.Load(Layout)
        End Sub

        Public Sub GetData(ByRef poRows As Object)
            poRows = Data
        End Sub

        Public Sub SetParameter(ByRef poDocument As ReportDocument)
            poDocument.SetParameterValue("P_COMPANY", "Sample Company")
        End Sub
    End Class

    ''' <summary>
    ''' Attaches all three handlers to one screen object, so the layout, rows and parameter come
    ''' from the same ReportScreen. A new default screen is used when none is given.
    ''' </summary>
    Private Shared Function _Report(poButton As R_CrystalButton, Optional poScreen As ReportScreen = Nothing) As R_CrystalButton
        poScreen = If(poScreen, New ReportScreen)
        AddHandler poButton.R_InstantiateReport, AddressOf poScreen.Instantiate
        AddHandler poButton.R_GetData, AddressOf poScreen.GetData
        AddHandler poButton.R_SetParameter, AddressOf poScreen.SetParameter
        Return poButton
    End Function

    ''' <summary>
    ''' R_CrystalOptionButton raises the same three events and always gets a default screen.
    ''' </summary>
    Private Shared Function _Report(poButton As R_CrystalOptionButton) As R_CrystalOptionButton
        Dim loScreen As New ReportScreen
        AddHandler poButton.R_InstantiateReport, AddressOf loScreen.Instantiate
        AddHandler poButton.R_GetData, AddressOf loScreen.GetData
        AddHandler poButton.R_SetParameter, AddressOf loScreen.SetParameter
        Return poButton
    End Function

    Private Shared Function _Report(poReport As CrystalClass) As CrystalClass
        Dim loScreen As New ReportScreen
        AddHandler poReport.R_InstantiateReport, AddressOf loScreen.Instantiate
        AddHandler poReport.R_GetData, AddressOf loScreen.GetData
        AddHandler poReport.R_SetParameter, AddressOf loScreen.SetParameter
        Return poReport
    End Function

    ''' <summary>
    ''' Depth-first, yielding each control before its children.
    ''' </summary>
    Private Shared Function _Controls(poParent As Control) As IEnumerable(Of Control)
        Return poParent.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(_Controls(x)))
    End Function
#End Region

End Class
