' Stand-in for the Crystal Reports runtime, namespace CrystalDecisions.CrystalReports.Engine: a report document that
' loads a layout file of this stand-in's own text format (ReportLayout.vb), keeps the data and parameter values it is
' given, and exports them as a PDF or as a report file, shows them in the viewer or prints them.
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports CrystalDecisions.Shared

Namespace CrystalDecisions.CrystalReports.Engine

    ''' <summary>
    ''' Thrown when a layout file cannot be loaded or the report is used without one.
    ''' </summary>
    Public Class LoadSaveReportException
        Inherits Exception
        Public Sub New(pcMessage As String)
            MyBase.New(pcMessage)
        End Sub
    End Class

    ''' <summary>
    ''' A report (or a sub-report): title, parameter fields, tables of data fields, sub-reports.
    ''' </summary>
    Public Class ReportDocument
        Implements IDisposable

#Region "Variable"
        Friend ReadOnly _oTitle As New TextObject("Title", New Font("Arial", 14, FontStyle.Bold))
        Friend ReadOnly _oParameters As New List(Of ParameterField)
        Private _lLoaded As Boolean
#End Region

        Public Sub New()
            ReportClientDocument = New ReportAppServer.ClientDoc.ReportClientDocument(Me)
        End Sub

#Region "Property"
        Public Property Name As String = ""
        Public ReadOnly Property Database As New Database
        Public ReadOnly Property Subreports As New Subreports
        Public ReadOnly Property PrintOptions As New PrintOptions
        Public ReadOnly Property ReportClientDocument As ReportAppServer.ClientDoc.ISCDReportClientDocument

        ''' <summary>
        ''' The parameter fields of this report and of its sub-reports.
        ''' </summary>
        Public ReadOnly Property ParameterFields As ParameterFields
            Get
                Dim loFields As New ParameterFields
                loFields.AddRange(_oParameters)
                loFields.AddRange(Subreports.SelectMany(Function(x) x._oParameters))
                Return loFields
            End Get
        End Property

        ''' <summary>
        ''' Sections: the report header (title) and the details (heading and field object of every column).
        ''' </summary>
        Public ReadOnly Property ReportDefinition As ReportDefinition
            Get
                Dim loDetails As New Section("DetailSection1")
                For Each loColumn As ReportColumn In _AllColumns()
                    loDetails.ReportObjects.Add(loColumn.Heading)
                    loDetails.ReportObjects.Add(loColumn.Field)
                Next
                Dim loHeader As New Section("ReportHeaderSection1")
                loHeader.ReportObjects.Add(_oTitle)
                Return New ReportDefinition(New Sections From {loHeader, loDetails})
            End Get
        End Property
#End Region

#Region "Method"
        ''' <summary>
        ''' Loads a layout file; a missing or unreadable file throws LoadSaveReportException.
        ''' </summary>
        Public Sub Load(pcFileName As String)
            Close()
            Name = IO.Path.GetFileNameWithoutExtension(pcFileName)
            ReportLayout.Read(Me, pcFileName)
            _lLoaded = True
        End Sub

        ''' <summary>
        ''' Binds the data to the first table (a DataSet: each table to the DataSet table of its name, else of its
        ''' position).
        ''' </summary>
        Public Sub SetDataSource(poData As Object)
            _CheckLoaded()
            If Database.Tables.Count = 0 Then Throw New InvalidOperationException("The report '" & Name & "' has no table.")
            If TypeOf poData Is DataSet Then
                For liTable As Integer = 0 To Database.Tables.Count - 1
                    Database.Tables(liTable).SetDataSource(Table._PickTable(DirectCast(poData, DataSet), Database.Tables(liTable).Name, liTable))
                Next
            Else
                Database.Tables(0).SetDataSource(poData)
            End If
        End Sub

        ''' <summary>
        ''' Sets the main report's parameter field pcName.
        ''' </summary>
        Public Sub SetParameterValue(pcName As String, poValue As Object)
            SetParameterValue(pcName, poValue, "")
        End Sub

        ''' <summary>
        ''' Sets the parameter field pcName of the sub-report pcSubreportName ("" for the main report).
        ''' </summary>
        Public Sub SetParameterValue(pcName As String, poValue As Object, pcSubreportName As String)
            Dim loField As ParameterField = ParameterFields(pcName, pcSubreportName)
            If loField Is Nothing Then Throw New ArgumentException("Invalid parameter field name '" & pcName & "'.")
            loField.Value = poValue
        End Sub

        ''' <summary>
        ''' Clears the parameter values (of the sub-reports too), so they are given again; the data stays bound.
        ''' </summary>
        Public Sub Refresh()
            For Each loField As ParameterField In ParameterFields
                loField.Value = Nothing
            Next
        End Sub

        Public Sub ExportToDisk(peFormat As ExportFormatType, pcFileName As String)
            _CheckLoaded()
            Select Case peFormat
                Case ExportFormatType.PortableDocFormat : ReportRenderer.WritePdf(Me, pcFileName)
                Case ExportFormatType.CrystalReport : ReportLayout.Write(Me, pcFileName)
                Case Else : Throw New NotSupportedException("Export format " & peFormat.ToString & " is not supported.")
            End Select
        End Sub

        ''' <summary>
        ''' Prints on PrintOptions.PrinterName (the default printer when empty); page 0 to 0 prints every page.
        ''' </summary>
        Public Sub PrintToPrinter(piCopies As Integer, plCollated As Boolean, piStartPage As Integer, piEndPage As Integer)
            Dim loSettings As New PrinterSettings With {.Copies = CShort(Math.Max(1, piCopies)), .Collate = plCollated}
            If Not String.IsNullOrEmpty(PrintOptions.PrinterName) Then loSettings.PrinterName = PrintOptions.PrinterName
            If piStartPage > 0 Then
                loSettings.PrintRange = PrintRange.SomePages
                loSettings.FromPage = piStartPage
                loSettings.ToPage = If(piEndPage >= piStartPage, piEndPage, loSettings.MaximumPage)
            End If
            PrintToPrinter(loSettings, loSettings.DefaultPageSettings, False)
        End Sub

        Public Sub PrintToPrinter(poPrinterSettings As PrinterSettings, poPageSettings As PageSettings, plReformatReportPageSettings As Boolean)
            _CheckLoaded()
            ReportRenderer.Print(Me, poPrinterSettings, poPageSettings)
        End Sub

        ''' <summary>
        ''' Unloads the layout with its data and values.
        ''' </summary>
        Public Sub Close()
            _oTitle.Text = ""
            _oParameters.Clear()
            Database.Tables.Clear()
            Subreports.Clear()
            _lLoaded = False
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        Friend Sub _MarkLoaded()
            _lLoaded = True
        End Sub

        Friend Function _AllColumns() As IEnumerable(Of ReportColumn)
            Return Database.Tables.SelectMany(Function(x) x._oColumns)
        End Function

        Private Sub _CheckLoaded()
            If Not _lLoaded Then Throw New LoadSaveReportException("The report has not been loaded.")
        End Sub
#End Region

    End Class

#Region "Database"
    Public Class Database
        Public ReadOnly Property Tables As New Tables
    End Class

    Public Class Tables
        Inherits List(Of Table)
    End Class

    ''' <summary>
    ''' A table of the report: its data fields (columns) and the data bound to it.
    ''' </summary>
    Public Class Table
        Friend ReadOnly _oColumns As New List(Of ReportColumn)
        ''' <summary>
        ''' Rows saved in the layout file, shown while no data is bound.
        ''' </summary>
        Friend ReadOnly _oSavedRows As New List(Of String())
        Private _oDataSource As Object

        Friend Sub New(pcName As String)
            Name = pcName
        End Sub

        Public ReadOnly Property Name As String

        ''' <summary>
        ''' Binds a DataTable, a DataSet (its table of this name, else its first), or any IEnumerable of objects
        ''' whose properties are read by column name. Nothing binds no rows.
        ''' </summary>
        Public Sub SetDataSource(poData As Object)
            If TypeOf poData Is DataSet Then poData = _PickTable(DirectCast(poData, DataSet), Name, 0)
            If TypeOf poData Is DataTable Then poData = DirectCast(poData, DataTable).DefaultView
            If TypeOf poData Is String OrElse Not (poData Is Nothing OrElse TypeOf poData Is IEnumerable) Then
                Throw New ArgumentException("Invalid data source type " & poData.GetType.FullName & " for table '" & Name & "'.")
            End If
            _oDataSource = If(poData, New Object() {})
        End Sub

        ''' <summary>
        ''' The rows as shown: each column's value formatted by its field object.
        ''' </summary>
        Friend Function GetTextRows() As List(Of String())
            If _oDataSource Is Nothing Then Return _oSavedRows.ToList
            Dim loRows As New List(Of String())
            For Each loItem As Object In DirectCast(_oDataSource, IEnumerable)
                Dim loProperties As PropertyDescriptorCollection = TypeDescriptor.GetProperties(loItem)
                loRows.Add(_oColumns.Select(Function(c) c.Definition.FormatValue(loProperties.Find(c.Name, True)?.GetValue(loItem))).ToArray)
            Next
            Return loRows
        End Function

        Friend Shared Function _PickTable(poData As DataSet, pcName As String, piIndex As Integer) As DataTable
            If poData.Tables.Contains(pcName) Then Return poData.Tables(pcName)
            Return If(piIndex < poData.Tables.Count, poData.Tables(piIndex), Nothing)
        End Function
    End Class

    ''' <summary>
    ''' One data field of a table: its heading and field objects and its format definition.
    ''' </summary>
    Friend Class ReportColumn
        Friend Sub New(pcName As String, peType As ReportAppServer.DataDefModel.CrFieldValueTypeEnum)
            Name = pcName
            Heading = New FieldHeadingObject(pcName, New Font("Arial", 9, FontStyle.Bold))
            Field = New FieldObject(pcName, New Font("Arial", 9))
            Definition = New ReportAppServer.ReportDefModel.FieldObject With {.Name = pcName, .FieldValueType = peType}
            If peType = ReportAppServer.DataDefModel.CrFieldValueTypeEnum.crFieldValueTypeDateField Then
                Definition.FieldFormat.DateTimeFormat.DateTimeOrder = ReportAppServer.ReportDefModel.CrDateTimeOrderEnum.crDateTimeOrderDateOnly
            End If
        End Sub
        Friend ReadOnly Property Name As String
        Friend ReadOnly Property Heading As FieldHeadingObject
        Friend ReadOnly Property Field As FieldObject
        Friend Property Definition As ReportAppServer.ReportDefModel.FieldObject
    End Class

    ''' <summary>
    ''' The sub-reports, in layout order.
    ''' </summary>
    Public Class Subreports
        Inherits List(Of ReportDocument)

        ''' <summary>
        ''' The sub-report named pcName (any letter case), or Nothing.
        ''' </summary>
        Default Public Overloads ReadOnly Property Item(pcName As String) As ReportDocument
            Get
                Return Find(Function(x) String.Equals(x.Name, pcName, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
    End Class
#End Region

#Region "Report definition"
    Public Class ReportDefinition
        Friend Sub New(poSections As Sections)
            Sections = poSections
        End Sub

        Public ReadOnly Property Sections As Sections

        Public ReadOnly Property ReportObjects As ReportObjects
            Get
                Dim loObjects As New ReportObjects
                loObjects.AddRange(Sections.SelectMany(Function(x) x.ReportObjects))
                Return loObjects
            End Get
        End Property
    End Class

    Public Class Sections
        Inherits List(Of Section)
    End Class

    Public Class Section
        Friend Sub New(pcName As String)
            Name = pcName
        End Sub
        Public ReadOnly Property Name As String
        Public ReadOnly Property ReportObjects As New ReportObjects
    End Class

    Public Class ReportObjects
        Inherits List(Of ReportObject)
    End Class

    ''' <summary>
    ''' An object of the layout; its font is used when the report is exported or printed.
    ''' </summary>
    Public MustInherit Class ReportObject
        Private _oFont As Font

        Protected Sub New(pcName As String, poFont As Font)
            Name = pcName
            _oFont = poFont
        End Sub

        Public ReadOnly Property Name As String
        Public MustOverride ReadOnly Property Kind As ReportObjectKind

        Public ReadOnly Property Font As Font
            Get
                Return _oFont
            End Get
        End Property

        Public Sub ApplyFont(poFont As Font)
            _oFont = poFont
        End Sub
    End Class

    Public Class TextObject
        Inherits ReportObject

        Friend Sub New(pcText As String, poFont As Font)
            MyBase.New(pcText, poFont)
            Text = pcText
        End Sub

        Public Property Text As String

        Public Overrides ReadOnly Property Kind As ReportObjectKind
            Get
                Return ReportObjectKind.TextObject
            End Get
        End Property
    End Class

    Public Class FieldHeadingObject
        Inherits TextObject

        Friend Sub New(pcText As String, poFont As Font)
            MyBase.New(pcText, poFont)
        End Sub
    End Class

    Public Class FieldObject
        Inherits ReportObject

        Friend Sub New(pcName As String, poFont As Font)
            MyBase.New(pcName, poFont)
        End Sub

        Public Overrides ReadOnly Property Kind As ReportObjectKind
            Get
                Return ReportObjectKind.FieldObject
            End Get
        End Property
    End Class

    Public Class PrintOptions
        Public Property PrinterName As String = ""
    End Class
#End Region

End Namespace
