' Stand-in for the parts around the pivot grid of the third-party WinForms UI library that R_FrontEnd is built
' on (namespace Telerik.WinControls.UI): its element and column fitting, the series it gives a chart, and the
' field list where the user picks the row, column and value fields.
Imports Telerik.Pivot.Core
Imports Telerik.WinControls

Namespace Telerik.WinControls.UI

    Public Enum GeneratedSeriesType
        Bar
    End Enum

    ''' <summary>The element of the pivot grid; it carries the hosted DataGridView.</summary>
    Public Class PivotGridElement
        Inherits LightVisualElement

        Friend Sub New(poOwner As RadPivotGrid)
            BestFitHelper = New PivotBestFitHelper(poOwner)
        End Sub

        Public ReadOnly Property BestFitHelper As PivotBestFitHelper
    End Class

    ''' <summary>Sizes the pivot's columns to their contents.</summary>
    Public Class PivotBestFitHelper
        Private ReadOnly _Owner As RadPivotGrid

        Friend Sub New(poOwner As RadPivotGrid)
            _Owner = poOwner
        End Sub

        ''' <summary>Fits the value columns to their headers and cells.</summary>
        Public Sub BestFitColumns()
            For liColumn As Integer = _Owner.RowHeaderColumnCount To _Owner.Grid.ColumnCount - 1
                _Owner.Grid.AutoResizeColumn(liColumn, DataGridViewAutoSizeColumnMode.AllCells)
            Next
        End Sub

        ''' <summary>Fits the row header columns.</summary>
        Public Sub BestFitRowHeaders()
            For liColumn As Integer = 0 To Math.Min(_Owner.RowHeaderColumnCount, _Owner.Grid.ColumnCount) - 1
                _Owner.Grid.AutoResizeColumn(liColumn, DataGridViewAutoSizeColumnMode.AllCells)
            Next
        End Sub
    End Class

    ''' <summary>One series the pivot gives a chart: its name and (category, value) points.</summary>
    Friend Class PivotChartSeries
        Friend Name As String
        Friend ReadOnly Points As New List(Of KeyValuePair(Of String, Double))
    End Class

    ''' <summary>
    ''' Turns the pivot into chart series: one series per row header (SeriesAxis Rows) or column header, one
    ''' point per header of the other axis, valued by the first value field. Sub and grand totals are taken as
    ''' the Include* properties say (an axis without fields has only its grand total, which is then taken);
    ''' with SelectionOnly only the selected cells. After each pivot change (DelayAmount ms later with
    ''' DelayUpdate) the series are made again and UpdateCompleted is raised.
    ''' </summary>
    Public Class PivotGridChartDataProvider
        Implements IDisposable

        Private ReadOnly _Owner As RadPivotGrid
        Private WithEvents _Timer As New Timer()
        Private _SelectionOnly As Boolean

        Public Event UpdateCompleted As EventHandler
        ''' <summary>Raised with new Series before UpdateCompleted (a bound chart takes them here).</summary>
        Friend Event SeriesChanged As EventHandler

        Friend Sub New(poOwner As RadPivotGrid)
            _Owner = poOwner
            AddHandler poOwner.Updated, Sub() RequestUpdate()
        End Sub

        Public Property GeneratedSeriesType As GeneratedSeriesType
        Public Property SeriesAxis As PivotAxis = PivotAxis.Rows
        Public Property DelayUpdate As Boolean
        Public Property DelayAmount As Integer = 300
        Public Property IncludeRowSubTotals As Boolean
        Public Property IncludeRowGrandTotals As Boolean
        Public Property IncludeColumnSubTotals As Boolean
        Public Property IncludeColumnGrandTotals As Boolean

        Public Property SelectionOnly As Boolean
            Get
                Return _SelectionOnly
            End Get
            Set(value As Boolean)
                _SelectionOnly = value
                RequestUpdate()
            End Set
        End Property

        Friend Property Series As New List(Of PivotChartSeries)

        Private Sub RequestUpdate()
            If DelayUpdate AndAlso DelayAmount > 0 Then
                _Timer.Stop()
                _Timer.Interval = DelayAmount
                _Timer.Start()
            Else
                Update()
            End If
        End Sub

        Private Sub _Timer_Tick(sender As Object, e As EventArgs) Handles _Timer.Tick
            Update()
        End Sub

        ''' <summary>Makes the series from the pivot now.</summary>
        Friend Sub Update()
            _Timer.Stop()
            If _Owner.AggregateDescriptions.Count = 0 Then
                Series = New List(Of PivotChartSeries)
            Else
                Dim loRows As List(Of Integer) = Pick(_Owner.RowHeaders, IncludeRowSubTotals, IncludeRowGrandTotals)
                Dim loColumns As List(Of Integer) = Pick(_Owner.ColumnHeaders, IncludeColumnSubTotals, IncludeColumnGrandTotals)
                Dim llByRows As Boolean = SeriesAxis = PivotAxis.Rows
                Dim loResult As New List(Of PivotChartSeries)
                For Each liSeries As Integer In If(llByRows, loRows, loColumns)
                    Dim loSeries As New PivotChartSeries With {.Name = If(llByRows, _Owner.RowHeaders, _Owner.ColumnHeaders)(liSeries).FullCaption(" / ")}
                    For Each liPoint As Integer In If(llByRows, loColumns, loRows)
                        Dim liRow As Integer = If(llByRows, liSeries, liPoint), liColumn As Integer = If(llByRows, liPoint, liSeries)
                        If _SelectionOnly AndAlso Not _Owner.IsCellSelected(liRow, liColumn) Then Continue For
                        Dim loValue As Object = _Owner.CellValue(_Owner.RowHeaders(liRow), _Owner.ColumnHeaders(liColumn), 0)
                        If loValue Is Nothing Then Continue For
                        loSeries.Points.Add(New KeyValuePair(Of String, Double)(If(llByRows, _Owner.ColumnHeaders, _Owner.RowHeaders)(liPoint).FullCaption(" / "), Convert.ToDouble(loValue)))
                    Next
                    If loSeries.Points.Count > 0 Then loResult.Add(loSeries)
                Next
                Series = loResult
            End If
            RaiseEvent SeriesChanged(Me, EventArgs.Empty)
            RaiseEvent UpdateCompleted(Me, EventArgs.Empty)
        End Sub

        Private Shared Function Pick(poHeaders As List(Of PivotHeader), plSub As Boolean, plGrand As Boolean) As List(Of Integer)
            Return Enumerable.Range(0, poHeaders.Count).Where(Function(i) Not poHeaders(i).IsTotal OrElse poHeaders.Count = 1 OrElse
                                                                  If(poHeaders(i).Path.Length = 0, plGrand, plSub)).ToList()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            _Timer.Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' The field list of a pivot grid: the fields of its data source, and the row, column and value fields.
    ''' A field's context menu adds it to one of them (a value field of numbers is summed, others counted);
    ''' a double click or Delete takes it off again.
    ''' </summary>
    Public Class RadPivotFieldList
        Inherits UserControl

        Private ReadOnly _Fields As New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False}
        Private ReadOnly _Targets As ListBox() = Enumerable.Range(0, 3).Select(Function(i) New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False, .DisplayMember = "DisplayName"}).ToArray()
        Private _Grid As RadPivotGrid

        Public Sub New()
            Dim loTable As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 1}
            Dim laCaptions As String() = {PivotStringId.ChooseFields, PivotStringId.RowLabels, PivotStringId.ColumnLabels, PivotStringId.Values}
            Dim laLists As ListBox() = {_Fields}.Concat(_Targets).ToArray()
            For liIndex As Integer = 0 To 3
                loTable.RowStyles.Add(New RowStyle(SizeType.AutoSize))
                loTable.RowStyles.Add(New RowStyle(SizeType.Percent, If(liIndex = 0, 40, 20)))
                loTable.Controls.Add(New Label With {.Text = PivotStringId.Localize(laCaptions(liIndex)), .AutoSize = True})
                loTable.Controls.Add(laLists(liIndex))
            Next
            Dim loMenu As New ContextMenuStrip()
            Dim laAdd As String() = {PivotStringId.AddToRowLabels, PivotStringId.AddToColumnLabels, PivotStringId.AddToValues}
            For liIndex As Integer = 0 To 2
                Dim liTarget As Integer = liIndex
                loMenu.Items.Add(PivotStringId.Localize(laAdd(liIndex)), Nothing, Sub() AddField(liTarget))
                AddHandler _Targets(liIndex).DoubleClick, Sub() RemoveField(liTarget)
                AddHandler _Targets(liIndex).KeyDown, Sub(s, e) If e.KeyCode = Keys.Delete Then RemoveField(liTarget)
            Next
            _Fields.ContextMenuStrip = loMenu
            Controls.Add(loTable)
        End Sub

        Public Property AssociatedPivotGrid As RadPivotGrid
            Get
                Return _Grid
            End Get
            Set(value As RadPivotGrid)
                If _Grid IsNot Nothing Then RemoveHandler _Grid.Updated, AddressOf OnGridUpdated
                _Grid = value
                If value IsNot Nothing Then AddHandler value.Updated, AddressOf OnGridUpdated
                OnGridUpdated(Me, EventArgs.Empty)
            End Set
        End Property

        Private Function TargetList(piTarget As Integer) As IList
            Return If(piTarget = 0, _Grid.RowGroupDescriptions, If(piTarget = 1, CType(_Grid.ColumnGroupDescriptions, IList), _Grid.AggregateDescriptions))
        End Function

        Private Sub OnGridUpdated(sender As Object, e As EventArgs)
            If _Grid Is Nothing OrElse _Grid.DataProvider Is Nothing Then Return
            Dim laNames As Object() = _Grid.DataProvider.GetFields().Cast(Of ComponentModel.PropertyDescriptor).Select(Function(p) p.Name).ToArray()
            If Not laNames.SequenceEqual(_Fields.Items.Cast(Of Object)) Then
                _Fields.Items.Clear()
                _Fields.Items.AddRange(laNames)
            End If
            For liTarget As Integer = 0 To 2
                _Targets(liTarget).Items.Clear()
                _Targets(liTarget).Items.AddRange(TargetList(liTarget).Cast(Of Object).ToArray())
            Next
        End Sub

        Private Sub AddField(piTarget As Integer)
            If _Grid Is Nothing OrElse _Fields.SelectedItem Is Nothing Then Return
            Dim lcName As String = _Fields.SelectedItem.ToString()
            If piTarget < 2 Then
                TargetList(piTarget).Add(New PropertyGroupDescription With {.PropertyName = lcName})
                Return
            End If
            Dim loField As ComponentModel.PropertyDescriptor = _Grid.DataProvider.GetFields().Find(lcName, True)
            Dim llNumber As Boolean = Type.GetTypeCode(loField.PropertyType) >= TypeCode.SByte AndAlso Type.GetTypeCode(loField.PropertyType) <= TypeCode.Decimal
            _Grid.AggregateDescriptions.Add(New PropertyAggregateDescription With {.PropertyName = lcName,
                                                .AggregateFunction = If(llNumber, AggregateFunctions.Sum, AggregateFunctions.Count)})
        End Sub

        Private Sub RemoveField(piTarget As Integer)
            If _Grid IsNot Nothing AndAlso _Targets(piTarget).SelectedItem IsNot Nothing Then TargetList(piTarget).Remove(_Targets(piTarget).SelectedItem)
        End Sub
    End Class

End Namespace
