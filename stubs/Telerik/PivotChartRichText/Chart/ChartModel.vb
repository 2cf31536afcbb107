' Stand-in for the chart model of the third-party WinForms UI library that R_FrontEnd is built on
' (namespaces Telerik.Charting and Telerik.WinControls.UI): a cartesian area with its axes and bar series,
' and the scale and plot rectangle the renderer lays out for each drawing.
Imports System.Collections.ObjectModel
Imports Telerik.Charting

Namespace Telerik.Charting

    Public Enum AxisLabelFitMode
        None
        MultiLine
    End Enum

    ''' <summary>First: the horizontal axis of a cartesian area; Second: the vertical one.</summary>
    Public Enum AxisType
        First
        Second
    End Enum

End Namespace

Namespace Telerik.WinControls.UI

    Public Enum AxisPlotMode
        BetweenTicks
        OnTicksPadded
    End Enum

    Public Enum ChartSeriesCombineMode
        None
        Stack
    End Enum

    Public MustInherit Class Axis
        Friend Area As CartesianArea
    End Class

    Public MustInherit Class CartesianAxis
        Inherits Axis

        Public Property AxisType As AxisType
    End Class

    ''' <summary>An axis of the categories (the horizontal one unless AxisType says otherwise).</summary>
    Public Class CategoricalAxis
        Inherits CartesianAxis

        ''' <summary>MultiLine wraps a label that is wider than its category's slot.</summary>
        Public Property LabelFitMode As AxisLabelFitMode
        ''' <summary>BetweenTicks puts the ticks between the categories, OnTicksPadded on them.</summary>
        Public Property PlotMode As AxisPlotMode
    End Class

    ''' <summary>An axis of the values (the vertical one unless AxisType says otherwise).</summary>
    Public Class LinearAxis
        Inherits CartesianAxis

        Public Sub New()
            AxisType = AxisType.Second
        End Sub
    End Class

    Public Class AxisCollection
        Inherits Collection(Of Axis)

        Private ReadOnly _Area As ChartArea

        Friend Sub New(poArea As ChartArea)
            _Area = poArea
        End Sub

        ''' <summary>The axes in the order they are drawn.</summary>
        Public Function GetRenderEnumerator() As IEnumerator(Of Axis)
            Return GetEnumerator()
        End Function

        Protected Overrides Sub InsertItem(index As Integer, item As Axis)
            MyBase.InsertItem(index, item)
            item.Area = DirectCast(_Area, CartesianArea)
        End Sub
    End Class

    ''' <summary>A series of (category, value) points; a chart bound to a pivot grid makes its series from the pivot.</summary>
    Public MustInherit Class ChartSeries
        Implements IDisposable

        ''' <summary>The area the series is in (read by name by callers that clip to the plot).</summary>
        Friend area As ChartArea
        Friend Name As String
        Friend ReadOnly Points As New List(Of KeyValuePair(Of String, Double))
        ''' <summary>Where each point was drawn last, for tool tips.</summary>
        Friend ReadOnly DrawnPoints As New List(Of KeyValuePair(Of RectangleF, String))

        ''' <summary>Kept as set; points come from the pivot grid a chart is bound to.</summary>
        Public Property DataSource As Object

        ''' <summary>Drops the points.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Points.Clear()
            DrawnPoints.Clear()
        End Sub
    End Class

    Public MustInherit Class CartesianSeries
        Inherits ChartSeries

        ''' <summary>Stack puts the bars of the series on top of each other; otherwise they stand side by side.</summary>
        Public Property CombineMode As ChartSeriesCombineMode
    End Class

    Public Class BarSeries
        Inherits CartesianSeries
    End Class

    Public Class ChartSeriesCollection
        Inherits Collection(Of ChartSeries)

        Private ReadOnly _Area As ChartArea

        Friend Sub New(poArea As ChartArea)
            _Area = poArea
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As ChartSeries)
            MyBase.InsertItem(index, item)
            item.area = _Area
            _Area.OnChanged()
        End Sub

        Protected Overrides Sub ClearItems()
            For Each loSeries As ChartSeries In Me
                loSeries.area = Nothing
            Next
            MyBase.ClearItems()
            _Area.OnChanged()
        End Sub
    End Class

    Public MustInherit Class ChartArea
        Friend View As RadChartView

        Public ReadOnly Property Axes As AxisCollection
        Public ReadOnly Property Series As ChartSeriesCollection

        Protected Sub New()
            Axes = New AxisCollection(Me)
            Series = New ChartSeriesCollection(Me)
        End Sub

        Friend Sub OnChanged()
            If View IsNot Nothing Then View.OnAreaChanged()
        End Sub
    End Class

    ''' <summary>
    ''' An area with a horizontal and a vertical axis. Before each drawing Arrange lays out the plot rectangle,
    ''' the categories of all series in order and the value scale (0 always in it, rounded steps).
    ''' </summary>
    Public Class CartesianArea
        Inherits ChartArea

        Friend PlotRect As RectangleF
        Friend Categories As New List(Of String)
        Friend Minimum, Maximum, MajorStep As Double
        Friend Font As Font = Control.DefaultFont
        Friend ShowGrid As Boolean

        ''' <summary>The plot rectangle of the last layout (series are clipped to it).</summary>
        Friend Function GetCartesianClipRect() As RectangleF
            Return PlotRect
        End Function

        Friend Function CategoryAxis() As CategoricalAxis
            Return Axes.OfType(Of CategoricalAxis).FirstOrDefault()
        End Function

        Friend Function ValueToY(pnValue As Double) As Single
            Return CSng(PlotRect.Bottom - (pnValue - Minimum) / (Maximum - Minimum) * PlotRect.Height)
        End Function

        ''' <summary>The horizontal band of category piIndex.</summary>
        Friend Function CategorySlot(piIndex As Integer) As RectangleF
            Dim lnWidth As Single = PlotRect.Width / Math.Max(1, Categories.Count)
            Return New RectangleF(PlotRect.X + piIndex * lnWidth, PlotRect.Y, lnWidth, PlotRect.Height)
        End Function

        Friend Function ValueLabel(pnValue As Double) As String
            Return pnValue.ToString("#,##0.##")
        End Function

        Friend Sub Arrange(g As Graphics, poBounds As Rectangle)
            Dim loBars As List(Of ChartSeries) = Series.Where(Function(s) s.Points.Count > 0).ToList()
            Categories = loBars.SelectMany(Function(s) s.Points.Select(Function(p) p.Key)).Distinct().ToList()
            Dim lnLow As Double = 0, lnHigh As Double = 0
            For Each lcCategory As String In Categories
                Dim laValues As Double() = loBars.SelectMany(Function(s) s.Points.Where(Function(p) p.Key = lcCategory).Select(Function(p) p.Value)).ToArray()
                If loBars.OfType(Of CartesianSeries).Any(Function(s) s.CombineMode = ChartSeriesCombineMode.Stack) Then
                    lnLow = Math.Min(lnLow, laValues.Where(Function(v) v < 0).Sum())
                    lnHigh = Math.Max(lnHigh, laValues.Where(Function(v) v > 0).Sum())
                ElseIf laValues.Length > 0 Then
                    lnLow = Math.Min(lnLow, laValues.Min())
                    lnHigh = Math.Max(lnHigh, laValues.Max())
                End If
            Next
            If lnHigh = lnLow Then lnHigh = lnLow + 1
            Dim lnRaw As Double = (lnHigh - lnLow) / 5, lnMagnitude As Double = Math.Pow(10, Math.Floor(Math.Log10(lnRaw)))
            MajorStep = {1, 2, 5, 10}.Select(Function(f) f * lnMagnitude).First(Function(s) s >= lnRaw)
            Minimum = Math.Floor(lnLow / MajorStep) * MajorStep
            Maximum = Math.Ceiling(lnHigh / MajorStep) * MajorStep
            ' Room for the value labels on the left and the category labels below.
            Dim lnLabelWidth As Single = Enumerable.Range(0, CInt((Maximum - Minimum) / MajorStep) + 1).Max(Function(i) g.MeasureString(ValueLabel(Minimum + i * MajorStep), Font).Width)
            Dim lnLeft As Single = poBounds.X + lnLabelWidth + 10, lnWidth As Single = Math.Max(1, poBounds.Right - 10 - lnLeft)
            Dim lnSlot As Single = lnWidth / Math.Max(1, Categories.Count)
            Dim llWrap As Boolean = CategoryAxis() IsNot Nothing AndAlso CategoryAxis().LabelFitMode = AxisLabelFitMode.MultiLine
            Dim lnLabelHeight As Single = Font.GetHeight(g)
            For Each lcCategory As String In Categories
                lnLabelHeight = Math.Max(lnLabelHeight, If(llWrap, g.MeasureString(lcCategory, Font, CInt(lnSlot)).Height, Font.GetHeight(g)))
            Next
            PlotRect = New RectangleF(lnLeft, poBounds.Y + 10, lnWidth, Math.Max(1, poBounds.Height - 20 - lnLabelHeight - 6))
        End Sub
    End Class

End Namespace
