' Stand-in for the pivot grid of the third-party WinForms UI library that R_FrontEnd is built on
' (namespace Telerik.WinControls.UI): groups the rows of its data provider by the row and column fields,
' aggregates the value fields with sub and grand totals, and shows the result in a hosted DataGridView.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports Telerik.Pivot.Core
Imports Telerik.WinControls

Namespace Telerik.WinControls.UI

    Public Enum TotalsPos
        None
        First
        Last
    End Enum

    ''' <summary>
    ''' Only Compact and Tabular exist in this stub, while the library's PivotLayout also has an
    ''' Outline layout.
    ''' </summary>
    Public Enum PivotLayout
        Compact
        Tabular
    End Enum

    ''' <summary>
    ''' The ids of the pivot's texts. Each id is also its English text; LocalizationProvider(Of
    ''' PivotGridLocalizationProvider).CurrentProvider gives the text shown.
    ''' </summary>
    Public NotInheritable Class PivotStringId
        Public Const GrandTotal As String = "Grand Total"
        Public Const TotalP0 As String = "{0} Total"
        Public Const Blank As String = "(blank)"
        Public Const RowLabels As String = "Row Labels"
        Public Const ColumnLabels As String = "Column Labels"
        Public Const Values As String = "Values"
        Public Const ChooseFields As String = "Choose fields to add to report:"
        Public Const AddToRowLabels As String = "Add to Row Labels"
        Public Const AddToColumnLabels As String = "Add to Column Labels"
        Public Const AddToValues As String = "Add to Values"
        Public Const SumOfP0 As String = "Sum of {0}"
        Public Const CountOfP0 As String = "Count of {0}"

        Private Sub New()
        End Sub

        Friend Shared Function Localize(pcId As String) As String
            Return Localization.LocalizationProvider(Of PivotGridLocalizationProvider).CurrentProvider.GetLocalizedString(pcId)
        End Function
    End Class

    ''' <summary>Texts of the pivot grid and its field list (ids in PivotStringId).</summary>
    Public Class PivotGridLocalizationProvider
        Inherits Localization.LocalizationProvider(Of PivotGridLocalizationProvider)
    End Class

    ''' <summary>A row or column of the pivot: a group (its values from the first level down), a subtotal or the grand total.</summary>
    Friend Class PivotHeader
        Friend ReadOnly Path As Object()
        Friend ReadOnly IsTotal As Boolean
        Friend ReadOnly Key As String

        Friend Sub New(paPath As Object(), plIsTotal As Boolean)
            Path = paPath
            IsTotal = plIsTotal
            Key = PathKey(paPath, paPath.Length)
        End Sub

        Friend Shared Function PathKey(paValues As Object(), piLength As Integer) As String
            Return piLength & ChrW(31) & String.Join(ChrW(31), paValues.Take(piLength).Select(Function(v) Convert.ToString(v, CultureInfo.InvariantCulture)))
        End Function

        Friend Shared Function ValueText(poValue As Object) As String
            Dim lcText As String = Convert.ToString(poValue)
            Return If(lcText = "", PivotStringId.Localize(PivotStringId.Blank), lcText)
        End Function

        ''' <summary>The last level's value, "value Total" or "Grand Total".</summary>
        Friend Function Caption() As String
            If Path.Length = 0 Then Return PivotStringId.Localize(PivotStringId.GrandTotal)
            Dim lcValue As String = ValueText(Path.Last())
            Return If(IsTotal, String.Format(PivotStringId.Localize(PivotStringId.TotalP0), lcValue), lcValue)
        End Function

        ''' <summary>The values of the levels above, then Caption, joined by pcSeparator.</summary>
        Friend Function FullCaption(pcSeparator As String) As String
            Return String.Join(pcSeparator, Path.Take(Math.Max(0, Path.Length - 1)).Select(AddressOf ValueText).Concat({Caption()}))
        End Function
    End Class

    ''' <summary>Count and sum of the values of one pivot cell (empty values left out).</summary>
    Friend Class PivotAccumulator
        Private _Count, _NumberCount As Integer
        Private _Sum As Decimal

        Friend Sub Add(poValue As Object)
            If poValue Is Nothing OrElse IsDBNull(poValue) Then Return
            _Count += 1
            Select Case Type.GetTypeCode(poValue.GetType())
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                     TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                    _Sum += Convert.ToDecimal(poValue)
                    _NumberCount += 1
            End Select
        End Sub

        ''' <summary>The aggregate; Nothing for a number aggregate over no numbers.</summary>
        Friend Function Result(peFunction As AggregateFunctions) As Object
            ' Only Count and Sum are computed here, while the library's AggregateFunctions also
            ' offer others such as Average, Min and Max.
            If peFunction = AggregateFunctions.Count Then Return _Count
            Return If(_NumberCount = 0, Nothing, CObj(_Sum))
        End Function
    End Class

    ''' <summary>
    ''' The pivot grid. Every change of the data provider, the fields or the total and layout settings computes
    ''' the pivot again: the rows of the source are grouped by RowGroupDescriptions and ColumnGroupDescriptions,
    ''' each AggregateDescription is aggregated per cell, with subtotals per group level and grand totals where
    ''' the *TotalsPosition properties put them. Row fields take one header column each (Tabular) or one indented
    ''' column together (Compact).
    ''' </summary>
    Public Class RadPivotGrid
        Inherits RadControl

        ''' <summary>
        ''' The result is shown in this hosted DataGridView, while the library's RadPivotGrid draws
        ''' its cells with its own visual elements and hosts no DataGridView.
        ''' </summary>
        Private ReadOnly _Grid As New DataGridView With {.ReadOnly = True, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
            .RowHeadersVisible = False, .BorderStyle = BorderStyle.None, .BackgroundColor = SystemColors.Window,
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None, .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize}
        Private _DataProvider As LocalDataSourceProvider
        Private _RowGrandTotalsPosition As TotalsPos = TotalsPos.Last
        Private _ColumnGrandTotalsPosition As TotalsPos = TotalsPos.Last
        Private _RowsSubTotalsPosition As TotalsPos = TotalsPos.Last
        Private _ColumnsSubTotalsPosition As TotalsPos = TotalsPos.Last
        Private _RowHeadersLayout As PivotLayout = PivotLayout.Compact
        Private _ColumnHeadersLayout As PivotLayout = PivotLayout.Compact
        Private _Loading As Boolean
        Private _Cells As New Dictionary(Of String, PivotAccumulator)
        Friend RowHeaders As New List(Of PivotHeader)
        Friend ColumnHeaders As New List(Of PivotHeader)
        Friend RowHeaderColumnCount As Integer

        ''' <summary>Raised after the pivot was computed again and when the selected cells change.</summary>
        Friend Event Updated As EventHandler

        Public Sub New()
            PivotGridElement = New PivotGridElement(Me)
            PivotGridElement.Children.Add(New RadHostItem(_Grid))
            RootElement.Children.Add(PivotGridElement)
            AddHandler RowGroupDescriptions.CollectionChanged, Sub() Rebuild()
            AddHandler ColumnGroupDescriptions.CollectionChanged, Sub() Rebuild()
            AddHandler AggregateDescriptions.CollectionChanged, Sub() Rebuild()
            AddHandler _Grid.SelectionChanged, Sub() If Not _Loading Then RaiseEvent Updated(Me, EventArgs.Empty)
            ChartDataProvider = New PivotGridChartDataProvider(Me)
            Rebuild()
        End Sub

#Region "Fields and settings"
        Public ReadOnly Property RowGroupDescriptions As New ObservableCollection(Of PropertyGroupDescription)
        Public ReadOnly Property ColumnGroupDescriptions As New ObservableCollection(Of PropertyGroupDescription)
        Public ReadOnly Property AggregateDescriptions As New ObservableCollection(Of PropertyAggregateDescription)

        Public Property DataProvider As LocalDataSourceProvider
            Get
                Return _DataProvider
            End Get
            Set(value As LocalDataSourceProvider)
                If _DataProvider IsNot Nothing Then RemoveHandler _DataProvider.ItemsSourceChanged, AddressOf OnItemsSourceChanged
                _DataProvider = value
                If value IsNot Nothing Then AddHandler value.ItemsSourceChanged, AddressOf OnItemsSourceChanged
                Rebuild()
            End Set
        End Property

        Private Sub OnItemsSourceChanged(sender As Object, e As EventArgs)
            Rebuild()
        End Sub

        Public Property RowGrandTotalsPosition As TotalsPos
            Get
                Return _RowGrandTotalsPosition
            End Get
            Set(value As TotalsPos)
                _RowGrandTotalsPosition = value
                Rebuild()
            End Set
        End Property

        Public Property ColumnGrandTotalsPosition As TotalsPos
            Get
                Return _ColumnGrandTotalsPosition
            End Get
            Set(value As TotalsPos)
                _ColumnGrandTotalsPosition = value
                Rebuild()
            End Set
        End Property

        Public Property RowsSubTotalsPosition As TotalsPos
            Get
                Return _RowsSubTotalsPosition
            End Get
            Set(value As TotalsPos)
                _RowsSubTotalsPosition = value
                Rebuild()
            End Set
        End Property

        Public Property ColumnsSubTotalsPosition As TotalsPos
            Get
                Return _ColumnsSubTotalsPosition
            End Get
            Set(value As TotalsPos)
                _ColumnsSubTotalsPosition = value
                Rebuild()
            End Set
        End Property

        Public Property RowHeadersLayout As PivotLayout
            Get
                Return _RowHeadersLayout
            End Get
            Set(value As PivotLayout)
                _RowHeadersLayout = value
                Rebuild()
            End Set
        End Property

        ''' <summary>Tabular puts each column field's value on its own header line, Compact joins them on one.</summary>
        Public Property ColumnHeadersLayout As PivotLayout
            Get
                Return _ColumnHeadersLayout
            End Get
            Set(value As PivotLayout)
                _ColumnHeadersLayout = value
                Rebuild()
            End Set
        End Property

        Public ReadOnly Property ChartDataProvider As PivotGridChartDataProvider

        Public ReadOnly Property PivotGridElement As PivotGridElement

        Friend ReadOnly Property Grid As DataGridView
            Get
                Return _Grid
            End Get
        End Property
#End Region

#Region "Computing"
        ''' <summary>Computes the pivot from the data provider's items and shows it.</summary>
        Private Sub Rebuild()
            ' The whole pivot is computed synchronously on the calling thread at each change,
            ' while the library's LocalDataSourceProvider computes the pivot in the background and
            ' the grid refreshes when that completes.
            If _Loading OrElse ChartDataProvider Is Nothing Then Return
            Dim loFields As PropertyDescriptorCollection = If(_DataProvider Is Nothing, PropertyDescriptorCollection.Empty, _DataProvider.GetFields())
            Dim laRowFields As PropertyDescriptor() = RowGroupDescriptions.Select(Function(d) loFields.Find(d.PropertyName, True)).ToArray()
            Dim laColumnFields As PropertyDescriptor() = ColumnGroupDescriptions.Select(Function(d) loFields.Find(d.PropertyName, True)).ToArray()
            Dim laValueFields As PropertyDescriptor() = AggregateDescriptions.Select(Function(d) loFields.Find(d.PropertyName, True)).ToArray()
            Dim loRowPaths As New Dictionary(Of String, Object()), loColumnPaths As New Dictionary(Of String, Object())
            _Cells = New Dictionary(Of String, PivotAccumulator)
            If _DataProvider IsNot Nothing Then
                For Each loItem As Object In _DataProvider.GetItems()
                    Dim laRow As Object() = laRowFields.Select(Function(f) If(f Is Nothing, Nothing, f.GetValue(loItem))).ToArray()
                    Dim laColumn As Object() = laColumnFields.Select(Function(f) If(f Is Nothing, Nothing, f.GetValue(loItem))).ToArray()
                    loRowPaths(PivotHeader.PathKey(laRow, laRow.Length)) = laRow
                    loColumnPaths(PivotHeader.PathKey(laColumn, laColumn.Length)) = laColumn
                    ' Every row prefix (group and its parents, the grand total) with every column prefix.
                    For liRow As Integer = 0 To laRow.Length
                        For liColumn As Integer = 0 To laColumn.Length
                            Dim lcKey As String = PivotHeader.PathKey(laRow, liRow) & ChrW(30) & PivotHeader.PathKey(laColumn, liColumn)
                            For liValue As Integer = 0 To laValueFields.Length - 1
                                Dim loAccumulator As PivotAccumulator = Nothing
                                If Not _Cells.TryGetValue(lcKey & ChrW(30) & liValue, loAccumulator) Then
                                    loAccumulator = New PivotAccumulator()
                                    _Cells.Add(lcKey & ChrW(30) & liValue, loAccumulator)
                                End If
                                If laValueFields(liValue) IsNot Nothing Then loAccumulator.Add(laValueFields(liValue).GetValue(loItem))
                            Next
                        Next
                    Next
                Next
            End If
            RowHeaders = BuildHeaders(loRowPaths.Values.ToList(), laRowFields.Length, _RowsSubTotalsPosition, _RowGrandTotalsPosition)
            ColumnHeaders = BuildHeaders(loColumnPaths.Values.ToList(), laColumnFields.Length, _ColumnsSubTotalsPosition, _ColumnGrandTotalsPosition)
            _Loading = True
            Try
                ShowResult()
            Finally
                _Loading = False
            End Try
            RaiseEvent Updated(Me, EventArgs.Empty)
        End Sub

        ''' <summary>The groups in sorted order with their subtotals; the grand total where peGrand puts it (always when there are no levels).</summary>
        Private Shared Function BuildHeaders(poPaths As List(Of Object()), piDepth As Integer, peSub As TotalsPos, peGrand As TotalsPos) As List(Of PivotHeader)
            poPaths.Sort(Function(a, b) Enumerable.Range(0, piDepth).Select(Function(i) CompareValues(a(i), b(i))).FirstOrDefault(Function(r) r <> 0))
            Dim loResult As New List(Of PivotHeader)
            AddGroups(poPaths, 0, piDepth, peSub, loResult)
            Dim loGrand As New PivotHeader(New Object() {}, True)
            If piDepth = 0 OrElse peGrand = TotalsPos.Last Then
                loResult.Add(loGrand)
            ElseIf peGrand = TotalsPos.First Then
                loResult.Insert(0, loGrand)
            End If
            Return loResult
        End Function

        Private Shared Sub AddGroups(poPaths As IEnumerable(Of Object()), piLevel As Integer, piDepth As Integer, peSub As TotalsPos, poResult As List(Of PivotHeader))
            If piLevel = piDepth Then Return
            For Each loGroup As IGrouping(Of Object, Object()) In poPaths.GroupBy(Function(p) p(piLevel))
                Dim laPath As Object() = loGroup.First().Take(piLevel + 1).ToArray()
                If piLevel = piDepth - 1 Then
                    poResult.Add(New PivotHeader(laPath, False))
                    Continue For
                End If
                If peSub = TotalsPos.First Then poResult.Add(New PivotHeader(laPath, True))
                AddGroups(loGroup, piLevel + 1, piDepth, peSub, poResult)
                If peSub = TotalsPos.Last Then poResult.Add(New PivotHeader(laPath, True))
            Next
        End Sub

        ''' <summary>Empty values first, then values of one type by their own order, else by text.</summary>
        Private Shared Function CompareValues(poA As Object, poB As Object) As Integer
            Dim llEmptyA As Boolean = poA Is Nothing OrElse IsDBNull(poA), llEmptyB As Boolean = poB Is Nothing OrElse IsDBNull(poB)
            If llEmptyA OrElse llEmptyB Then Return llEmptyB.CompareTo(llEmptyA)
            If poA.GetType() Is poB.GetType() AndAlso TypeOf poA Is IComparable Then Return DirectCast(poA, IComparable).CompareTo(poB)
            Return String.Compare(poA.ToString(), poB.ToString(), StringComparison.CurrentCulture)
        End Function

        ''' <summary>The aggregate of value field piValue for a row and a column header; Nothing when no row falls in the cell.</summary>
        Friend Function CellValue(poRow As PivotHeader, poColumn As PivotHeader, piValue As Integer) As Object
            Dim loAccumulator As PivotAccumulator = Nothing
            If Not _Cells.TryGetValue(poRow.Key & ChrW(30) & poColumn.Key & ChrW(30) & piValue, loAccumulator) Then Return Nothing
            Return loAccumulator.Result(AggregateDescriptions(piValue).AggregateFunction)
        End Function

        ''' <summary>Fills the DataGridView: row header columns, then one column per column header and value field.</summary>
        Private Sub ShowResult()
            Dim llTabular As Boolean = _RowHeadersLayout = PivotLayout.Tabular AndAlso RowGroupDescriptions.Count > 0
            Dim liValues As Integer = AggregateDescriptions.Count
            Dim loBold As New Font(_Grid.Font, FontStyle.Bold)
            _Grid.Rows.Clear()
            _Grid.Columns.Clear()
            RowHeaderColumnCount = If(llTabular, RowGroupDescriptions.Count, 1)
            For liIndex As Integer = 0 To RowHeaderColumnCount - 1
                AddColumn(If(llTabular, RowGroupDescriptions(liIndex).DisplayName, PivotStringId.Localize(PivotStringId.RowLabels)), False)
            Next
            Dim lcSeparator As String = If(_ColumnHeadersLayout = PivotLayout.Tabular, vbLf, " / ")
            For Each loColumn As PivotHeader In ColumnHeaders
                For liValue As Integer = 0 To liValues - 1
                    Dim lcHeader As String = loColumn.FullCaption(lcSeparator)
                    If ColumnGroupDescriptions.Count = 0 Then
                        lcHeader = AggregateDescriptions(liValue).DisplayName
                    ElseIf liValues > 1 Then
                        lcHeader &= lcSeparator & AggregateDescriptions(liValue).DisplayName
                    End If
                    AddColumn(lcHeader, True)
                Next
            Next
            For Each loRow As PivotHeader In RowHeaders
                Dim laCells(_Grid.Columns.Count - 1) As Object
                If Not llTabular Then
                    laCells(0) = Space(2 * Math.Max(0, loRow.Path.Length - 1)) & loRow.Caption()
                Else
                    For liLevel As Integer = 0 To loRow.Path.Length - 1
                        laCells(liLevel) = PivotHeader.ValueText(loRow.Path(liLevel))
                    Next
                    laCells(Math.Max(0, loRow.Path.Length - 1)) = loRow.Caption()
                End If
                For liColumn As Integer = 0 To ColumnHeaders.Count - 1
                    For liValue As Integer = 0 To liValues - 1
                        laCells(RowHeaderColumnCount + liColumn * liValues + liValue) = CellValue(loRow, ColumnHeaders(liColumn), liValue)
                    Next
                Next
                Dim liRow As Integer = _Grid.Rows.Add(laCells)
                If loRow.IsTotal Then _Grid.Rows(liRow).DefaultCellStyle.Font = loBold
            Next
        End Sub

        Private Sub AddColumn(pcHeader As String, plValue As Boolean)
            Dim loColumn As New DataGridViewTextBoxColumn With {.HeaderText = pcHeader, .SortMode = DataGridViewColumnSortMode.NotSortable}
            If plValue Then
                loColumn.DefaultCellStyle.Format = "#,##0.##"
                loColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Else
                loColumn.DefaultCellStyle.BackColor = SystemColors.Control
                loColumn.Frozen = True
            End If
            loColumn.HeaderCell.Style.WrapMode = DataGridViewTriState.True
            _Grid.Columns.Add(loColumn)
        End Sub

        ''' <summary>Whether the cell of a row header and column header (first value field) is selected in the grid.</summary>
        Friend Function IsCellSelected(piRow As Integer, piColumn As Integer) As Boolean
            Dim liColumn As Integer = RowHeaderColumnCount + piColumn * AggregateDescriptions.Count
            Return liColumn < _Grid.ColumnCount AndAlso _Grid.Rows(piRow).Cells(liColumn).Selected
        End Function
#End Region

#Region "Layout"
        ''' <summary>Writes the fields and the total and layout settings as XML.</summary>
        Public Sub SaveLayout(poStream As Stream)
            Dim loLayout As New XElement("PivotLayout",
                New XAttribute("RowGrandTotalsPosition", _RowGrandTotalsPosition), New XAttribute("ColumnGrandTotalsPosition", _ColumnGrandTotalsPosition),
                New XAttribute("RowsSubTotalsPosition", _RowsSubTotalsPosition), New XAttribute("ColumnsSubTotalsPosition", _ColumnsSubTotalsPosition),
                New XAttribute("RowHeadersLayout", _RowHeadersLayout), New XAttribute("ColumnHeadersLayout", _ColumnHeadersLayout),
                New XElement("Rows", RowGroupDescriptions.Select(Function(d) FieldXml(d))),
                New XElement("Columns", ColumnGroupDescriptions.Select(Function(d) FieldXml(d))),
                New XElement("Aggregates", AggregateDescriptions.Select(Function(d) FieldXml(d, New XAttribute("Function", d.AggregateFunction)))))
            loLayout.Save(poStream)
        End Sub

        Private Shared Function FieldXml(poField As PivotFieldDescription, ParamArray paMore As Object()) As XElement
            Return New XElement("Field", New XAttribute("Name", poField.PropertyName), New XAttribute("DisplayName", poField.DisplayName), paMore)
        End Function

        ''' <summary>Reads a layout written by SaveLayout and computes the pivot with it.</summary>
        Public Sub LoadLayout(poStream As Stream)
            Dim loLayout As XElement = XElement.Load(poStream)
            Dim GetPos As Func(Of String, TotalsPos) = Function(n) CType([Enum].Parse(GetType(TotalsPos), loLayout.Attribute(n).Value), TotalsPos)
            _Loading = True
            Try
                _RowGrandTotalsPosition = GetPos("RowGrandTotalsPosition")
                _ColumnGrandTotalsPosition = GetPos("ColumnGrandTotalsPosition")
                _RowsSubTotalsPosition = GetPos("RowsSubTotalsPosition")
                _ColumnsSubTotalsPosition = GetPos("ColumnsSubTotalsPosition")
                _RowHeadersLayout = CType([Enum].Parse(GetType(PivotLayout), loLayout.@RowHeadersLayout), PivotLayout)
                _ColumnHeadersLayout = CType([Enum].Parse(GetType(PivotLayout), loLayout.@ColumnHeadersLayout), PivotLayout)
                For Each loPair In {Tuple.Create("Rows", RowGroupDescriptions), Tuple.Create("Columns", ColumnGroupDescriptions)}
                    loPair.Item2.Clear()
                    For Each loField As XElement In loLayout.Element(loPair.Item1).Elements()
                        loPair.Item2.Add(New PropertyGroupDescription With {.PropertyName = loField.@Name, .DisplayName = loField.@DisplayName})
                    Next
                Next
                AggregateDescriptions.Clear()
                For Each loField As XElement In loLayout.Element("Aggregates").Elements()
                    AggregateDescriptions.Add(New PropertyAggregateDescription With {.PropertyName = loField.@Name,
                        .AggregateFunction = CType([Enum].Parse(GetType(AggregateFunctions), loField.@Function), AggregateFunctions), .DisplayName = loField.@DisplayName})
                Next
            Finally
                _Loading = False
            End Try
            Rebuild()
        End Sub
#End Region

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then ChartDataProvider.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
