' Stand-in for the chart renderer of the third-party WinForms UI library that R_FrontEnd is built on
' (namespace Telerik.WinControls.UI): a renderer draws an area with GDI+ through a list of draw parts
' (axis lines and grid, axis labels, axis titles, bar series) that Initialize builds for each drawing.
Imports System.Collections.ObjectModel
Imports Telerik.Charting

Namespace Telerik.WinControls.UI

    Public Interface IChartRenderer
        ''' <summary>The surface being drawn on: a System.Drawing.Graphics.</summary>
        ReadOnly Property Surface As Object
    End Interface

    Public Class ChartDrawPartCollection
        Inherits Collection(Of ChartDrawPart)
    End Class

    Public MustInherit Class ChartRenderer
        Implements IChartRenderer

        Private _Surface As Object

        Public ReadOnly Property Surface As Object Implements IChartRenderer.Surface
            Get
                Return _Surface
            End Get
        End Property

        Public ReadOnly Property DrawParts As New ChartDrawPartCollection()

        ''' <summary>Lays the area out in poBounds, builds the draw parts again (Initialize) and draws them in order.</summary>
        Friend Sub Draw(g As Graphics, poBounds As Rectangle)
            _Surface = g
            Arrange(g, poBounds)
            DrawParts.Clear()
            Initialize()
            For Each loPart As ChartDrawPart In DrawParts.ToArray()
                loPart.Draw()
            Next
        End Sub

        Friend MustOverride Sub Arrange(g As Graphics, poBounds As Rectangle)

        Protected Overridable Sub Initialize()
        End Sub
    End Class

    ''' <summary>Draws a cartesian area: the axes first (grid lines under the bars), then one part per bar series.</summary>
    Public Class CartesianRenderer
        Inherits ChartRenderer

        Public Sub New(poArea As CartesianArea)
            Area = poArea
        End Sub

        Public ReadOnly Property Area As CartesianArea

        Friend Overrides Sub Arrange(g As Graphics, poBounds As Rectangle)
            Area.Arrange(g, poBounds)
        End Sub

        Protected Overrides Sub Initialize()
            InitializeAxes()
            For Each loSeries As BarSeries In Area.Series.OfType(Of BarSeries)
                DrawParts.Add(New BarSeriesDrawPart(loSeries, Me))
            Next
        End Sub

        ''' <summary>Adds, per axis: its line (with ticks and grid), its labels and its title.</summary>
        Protected Overridable Sub InitializeAxes()
            For Each loAxis As CartesianAxis In Area.Axes.OfType(Of CartesianAxis)
                DrawParts.Add(New CartesianAxisDrawPart(loAxis, Me))
                DrawParts.Add(New AxisLabelDrawPart(loAxis, Me))
                DrawParts.Add(New AxisTitleDrawPart(loAxis, Me))
            Next
        End Sub
    End Class

    Public MustInherit Class ChartDrawPart

        Protected Sub New(poRenderer As IChartRenderer)
            Renderer = poRenderer
        End Sub

        Public ReadOnly Property Renderer As IChartRenderer

        Protected ReadOnly Property Canvas As Graphics
            Get
                Return DirectCast(Renderer.Surface, Graphics)
            End Get
        End Property

        Public MustOverride Sub Draw()
    End Class

    ''' <summary>Base of the parts of one axis.</summary>
    Public MustInherit Class AxisDrawPart
        Inherits ChartDrawPart

        Private ReadOnly _Axis As Axis

        Protected Sub New(poAxis As Axis, poRenderer As IChartRenderer)
            MyBase.New(poRenderer)
            _Axis = poAxis
        End Sub

        Public ReadOnly Property Element As Axis
            Get
                Return _Axis
            End Get
        End Property

        Protected ReadOnly Property IsHorizontal As Boolean
            Get
                Return TryCast(_Axis, CartesianAxis)?.AxisType = AxisType.First
            End Get
        End Property
    End Class

    ''' <summary>The axis line and ticks; the vertical axis also draws the grid lines when the chart shows its grid.</summary>
    Public Class CartesianAxisDrawPart
        Inherits AxisDrawPart

        Public Sub New(poAxis As CartesianAxis, poRenderer As IChartRenderer)
            MyBase.New(poAxis, poRenderer)
        End Sub

        Public Overrides Sub Draw()
            Dim loArea As CartesianArea = Element.Area, loPlot As RectangleF = loArea.PlotRect
            Using loPen As New Pen(Color.Gray), loGridPen As New Pen(Color.Gainsboro)
                If IsHorizontal Then
                    Canvas.DrawLine(loPen, loPlot.Left, loPlot.Bottom, loPlot.Right, loPlot.Bottom)
                    Dim llOnTicks As Boolean = TypeOf Element Is CategoricalAxis AndAlso DirectCast(Element, CategoricalAxis).PlotMode = AxisPlotMode.OnTicksPadded
                    For liIndex As Integer = 0 To loArea.Categories.Count - If(llOnTicks, 1, 0)
                        Dim loSlot As RectangleF = loArea.CategorySlot(liIndex)
                        Dim lnX As Single = If(llOnTicks, loSlot.X + loSlot.Width / 2, loSlot.X)
                        Canvas.DrawLine(loPen, lnX, loPlot.Bottom, lnX, loPlot.Bottom + 4)
                    Next
                Else
                    Canvas.DrawLine(loPen, loPlot.Left, loPlot.Top, loPlot.Left, loPlot.Bottom)
                    For lnValue As Double = loArea.Minimum To loArea.Maximum + loArea.MajorStep / 2 Step loArea.MajorStep
                        Dim lnY As Single = loArea.ValueToY(lnValue)
                        If loArea.ShowGrid Then Canvas.DrawLine(loGridPen, loPlot.Left, lnY, loPlot.Right, lnY)
                        Canvas.DrawLine(loPen, loPlot.Left - 4, lnY, loPlot.Left, lnY)
                    Next
                End If
            End Using
        End Sub
    End Class

    ''' <summary>
    ''' The labels of an axis: the categories under the horizontal axis (wrapped with MultiLine), the values of
    ''' the ticks left of the vertical one.
    ''' </summary>
    Public Class AxisLabelDrawPart
        Inherits AxisDrawPart

        Public Sub New(poAxis As Axis, poRenderer As IChartRenderer)
            MyBase.New(poAxis, poRenderer)
        End Sub

        Public Overrides Sub Draw()
            Dim loArea As CartesianArea = Element.Area, loPlot As RectangleF = loArea.PlotRect
            Using loFormat As New StringFormat()
                If IsHorizontal Then
                    Dim llWrap As Boolean = TypeOf Element Is CategoricalAxis AndAlso DirectCast(Element, CategoricalAxis).LabelFitMode = AxisLabelFitMode.MultiLine
                    loFormat.Alignment = StringAlignment.Center
                    If Not llWrap Then loFormat.FormatFlags = StringFormatFlags.NoWrap
                    loFormat.Trimming = StringTrimming.EllipsisCharacter
                    For liIndex As Integer = 0 To loArea.Categories.Count - 1
                        Dim loSlot As RectangleF = loArea.CategorySlot(liIndex)
                        Canvas.DrawString(loArea.Categories(liIndex), loArea.Font, Brushes.Black, New RectangleF(loSlot.X, loPlot.Bottom + 6, loSlot.Width, 1000), loFormat)
                    Next
                Else
                    loFormat.Alignment = StringAlignment.Far
                    loFormat.LineAlignment = StringAlignment.Center
                    For lnValue As Double = loArea.Minimum To loArea.Maximum + loArea.MajorStep / 2 Step loArea.MajorStep
                        Canvas.DrawString(loArea.ValueLabel(lnValue), loArea.Font, Brushes.Black, loPlot.Left - 6, loArea.ValueToY(lnValue), loFormat)
                    Next
                End If
            End Using
        End Sub
    End Class

    ''' <summary>The title of an axis; the axes here have no title, so it draws nothing.</summary>
    Public Class AxisTitleDrawPart
        Inherits AxisDrawPart

        Public Sub New(poAxis As Axis, poRenderer As IChartRenderer)
            MyBase.New(poAxis, poRenderer)
        End Sub

        Public Overrides Sub Draw()
        End Sub
    End Class

    ''' <summary>
    ''' The bars of one series: within each category's band, side by side with the other bar series, or on top
    ''' of the earlier ones when the series stacks; coloured by the series' place in the area.
    ''' </summary>
    Public Class BarSeriesDrawPart
        Inherits ChartDrawPart

        Private ReadOnly _Series As BarSeries

        Public Sub New(poSeries As BarSeries, poRenderer As IChartRenderer)
            MyBase.New(poRenderer)
            _Series = poSeries
        End Sub

        Public ReadOnly Property Element As ChartSeries
            Get
                Return _Series
            End Get
        End Property

        Protected Function IsElementValid() As Boolean
            Return _Series.area IsNot Nothing AndAlso _Series.Points.Count > 0
        End Function

        Public Overrides Sub Draw()
            If IsElementValid() Then DrawSeriesParts()
        End Sub

        Protected Sub DrawSeriesParts()
            Dim loArea As CartesianArea = DirectCast(_Series.area, CartesianArea)
            Dim loBars As List(Of BarSeries) = loArea.Series.OfType(Of BarSeries).Where(Function(s) s.Points.Count > 0).ToList()
            Dim liIndex As Integer = loBars.IndexOf(_Series)
            Dim llStack As Boolean = _Series.CombineMode = ChartSeriesCombineMode.Stack
            _Series.DrawnPoints.Clear()
            Using loBrush As New SolidBrush(RadChartView.SeriesColor(loArea.Series.IndexOf(_Series)))
                For Each loPoint As KeyValuePair(Of String, Double) In _Series.Points
                    Dim loSlot As RectangleF = loArea.CategorySlot(loArea.Categories.IndexOf(loPoint.Key))
                    loSlot.Inflate(-loSlot.Width * 0.15F, 0)
                    Dim lnBase As Double = 0
                    If llStack Then
                        lnBase = loBars.Take(liIndex).SelectMany(Function(s) s.Points.Where(Function(p) p.Key = loPoint.Key AndAlso Math.Sign(p.Value) = Math.Sign(loPoint.Value))).Sum(Function(p) p.Value)
                    Else
                        loSlot = New RectangleF(loSlot.X + liIndex * loSlot.Width / loBars.Count, loSlot.Y, loSlot.Width / loBars.Count, loSlot.Height)
                    End If
                    Dim lnTop As Single = loArea.ValueToY(Math.Max(lnBase, lnBase + loPoint.Value)), lnBottom As Single = loArea.ValueToY(Math.Min(lnBase, lnBase + loPoint.Value))
                    Dim loBar As New RectangleF(loSlot.X, lnTop, loSlot.Width, lnBottom - lnTop)
                    Canvas.FillRectangle(loBrush, loBar)
                    _Series.DrawnPoints.Add(New KeyValuePair(Of RectangleF, String)(loBar, _Series.Name & ": " & loPoint.Key & " = " & loArea.ValueLabel(loPoint.Value)))
                Next
            End Using
        End Sub
    End Class

End Namespace
