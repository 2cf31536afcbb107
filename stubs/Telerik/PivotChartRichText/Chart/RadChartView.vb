' Stand-in for the chart control of the third-party WinForms UI library that R_FrontEnd is built on
' (namespace Telerik.WinControls.UI): a control whose chart element lays out the title, the legend and the
' plot, and draws the plot through a renderer the CreateRenderer event may replace.
Imports System.ComponentModel
Imports Telerik.WinControls

Namespace Telerik.WinControls.UI

    ''' <summary>
    ''' Telerik's LegendPosition also has Float, for a legend placed by an offset; this stub has
    ''' only the four docked sides.
    ''' </summary>
    Public Enum LegendPosition
        Right
        Left
        Top
        Bottom
    End Enum

    ''' <summary>
    ''' Telerik's TitlePosition also has Left and Right; this stub puts a title only above or below
    ''' the plot.
    ''' </summary>
    Public Enum TitlePosition
        Top
        Bottom
    End Enum

    Public Class ChartViewCreateRendererEventArgs
        Inherits EventArgs

        Public Sub New(poArea As ChartArea)
            Area = poArea
        End Sub

        Public ReadOnly Property Area As ChartArea
        ''' <summary>The renderer to use; a CartesianRenderer when left Nothing.</summary>
        Public Property Renderer As ChartRenderer
    End Class

    ''' <summary>Raised on a right click; the chart has no menu of its own to cancel.</summary>
    Public Class ChartViewContextMenuOpeningEventArgs
        Inherits CancelEventArgs
    End Class

    ''' <summary>The legend items, docked one after the other across (Horizontal) or down (Vertical).</summary>
    Public Class StackLayoutElement
        Inherits Layouts.DockLayoutPanel

        Public Sub New()
            LastChildFill = False
        End Sub

        Public Property Orientation As Orientation = Orientation.Vertical
    End Class

    Public Class ChartTitleElement
        Inherits LightVisualElement

        ''' <summary>Kept as set; titles are drawn horizontally.</summary>
        Public Property TextOrientation As Orientation
    End Class

    ''' <summary>The legend: its title above a stack with one item (colour and series name) per series.</summary>
    Public Class ChartLegendElement
        Inherits Layouts.DockLayoutPanel

        Public Sub New()
            StretchHorizontally = False
            StretchVertically = False
            Children.Add(TitleElement)
            Layouts.DockLayoutPanel.SetDock(TitleElement, Layouts.Dock.Top)
            Children.Add(StackElement)
        End Sub

        Public ReadOnly Property TitleElement As New LightVisualElement() With {.TextAlignment = ContentAlignment.MiddleCenter}
        Public ReadOnly Property StackElement As New StackLayoutElement()
    End Class

    ''' <summary>The chart's element: title and legend where their positions say, the plot in the rest.</summary>
    Public Class RadChartElement
        Inherits LightVisualElement

        Private ReadOnly _View As RadChartView
        Private _PlotBounds As Rectangle

        Friend Sub New(poView As RadChartView)
            _View = poView
            BackColor = Color.White
            Children.Add(TitleElement)
            Children.Add(LegendElement)
        End Sub

        Public ReadOnly Property TitleElement As New ChartTitleElement() With {.TextAlignment = ContentAlignment.MiddleCenter}

        Public ReadOnly Property LegendElement As New ChartLegendElement()

        Public Property TitlePosition As TitlePosition = TitlePosition.Top
        Public Property LegendPosition As LegendPosition = LegendPosition.Right

        Protected Overrides Sub ArrangeChildren(poClient As RectangleF)
            Dim loRest As RectangleF = poClient
            Dim lnHeight As Single = If(TitleElement.Text = "", 0, TitleElement.DesiredSize.Height)
            TitleElement.Arrange(New RectangleF(loRest.X, If(TitlePosition = TitlePosition.Top, loRest.Y, loRest.Bottom - lnHeight), loRest.Width, lnHeight))
            loRest.Height -= lnHeight
            If TitlePosition = TitlePosition.Top Then loRest.Y += lnHeight
            Dim loLegend As SizeF = If(LegendElement.Visibility = ElementVisibility.Visible, LegendElement.DesiredSize, SizeF.Empty)
            Select Case LegendPosition
                Case LegendPosition.Right, LegendPosition.Left
                    Dim lnX As Single = If(LegendPosition = LegendPosition.Right, loRest.Right - loLegend.Width, loRest.X)
                    LegendElement.Arrange(New RectangleF(lnX, loRest.Y, loLegend.Width, loRest.Height))
                    loRest.Width -= loLegend.Width
                    If LegendPosition = LegendPosition.Left Then loRest.X += loLegend.Width
                Case Else
                    Dim lnY As Single = If(LegendPosition = LegendPosition.Bottom, loRest.Bottom - loLegend.Height, loRest.Y)
                    LegendElement.Arrange(New RectangleF(loRest.X + (loRest.Width - loLegend.Width) / 2, lnY, loLegend.Width, loLegend.Height))
                    loRest.Height -= loLegend.Height
                    If LegendPosition = LegendPosition.Top Then loRest.Y += loLegend.Height
            End Select
            _PlotBounds = Rectangle.Round(loRest)
        End Sub

        Protected Overrides Sub PaintElement(g As Graphics)
            MyBase.PaintElement(g)
            _View.DrawArea(g, _PlotBounds)
        End Sub
    End Class

    ''' <summary>
    ''' The chart control. Bound to a RadPivotGrid (DataSource), it shows the bar series of the pivot's
    ''' ChartDataProvider and follows its updates. Axes and series are those of Area.
    ''' </summary>
    Public Class RadChartView
        Inherits RadControl

        Private Shared ReadOnly _Palette As Color() = {Color.FromArgb(79, 129, 189), Color.FromArgb(192, 80, 77), Color.FromArgb(155, 187, 89),
                                                       Color.FromArgb(128, 100, 162), Color.FromArgb(75, 172, 198), Color.FromArgb(247, 150, 70)}
        Private ReadOnly _ToolTip As New ToolTip()
        Private _Area As ChartArea
        Private _Renderer As ChartRenderer
        Private _DataSource As Object
        Private _PivotProvider As PivotGridChartDataProvider

        Public Event CreateRenderer As EventHandler(Of ChartViewCreateRendererEventArgs)
        Public Event ContextMenuOpening As EventHandler(Of ChartViewContextMenuOpeningEventArgs)

        Public Sub New()
            ChartElement = New RadChartElement(Me)
            RootElement.Children.Add(ChartElement)
            AreaDesign = New CartesianArea()
        End Sub

        Friend Shared Function SeriesColor(piIndex As Integer) As Color
            Return _Palette(Math.Max(0, piIndex) Mod _Palette.Length)
        End Function

        Public ReadOnly Property ChartElement As RadChartElement

        Public ReadOnly Property Area As ChartArea
            Get
                Return _Area
            End Get
        End Property

        ''' <summary>Replaces the area (the designer sets it).</summary>
        Public Property AreaDesign As ChartArea
            Get
                Return _Area
            End Get
            Set(value As ChartArea)
                If _Area IsNot Nothing Then _Area.View = Nothing
                _Area = value
                _Area.View = Me
                _Renderer = Nothing
                OnAreaChanged()
            End Set
        End Property

        Public ReadOnly Property Axes As AxisCollection
            Get
                Return _Area.Axes
            End Get
        End Property

        Public ReadOnly Property Series As ChartSeriesCollection
            Get
                Return _Area.Series
            End Get
        End Property

        Public Property ShowGrid As Boolean
        Public Property ShowToolTip As Boolean

        Public Property ShowTitle As Boolean
            Get
                Return ChartElement.TitleElement.Visibility = ElementVisibility.Visible
            End Get
            Set(value As Boolean)
                ChartElement.TitleElement.Visibility = If(value, ElementVisibility.Visible, ElementVisibility.Collapsed)
            End Set
        End Property

        Public Property ShowLegend As Boolean
            Get
                Return ChartElement.LegendElement.Visibility = ElementVisibility.Visible
            End Get
            Set(value As Boolean)
                ChartElement.LegendElement.Visibility = If(value, ElementVisibility.Visible, ElementVisibility.Collapsed)
            End Set
        End Property

        Public Property LegendTitle As String
            Get
                Return ChartElement.LegendElement.TitleElement.Text
            End Get
            Set(value As String)
                ChartElement.LegendElement.TitleElement.Text = value
            End Set
        End Property

        ''' <summary>A RadPivotGrid: the series become those of its ChartDataProvider. Anything else is only kept.</summary>
        Public Property DataSource As Object
            Get
                Return _DataSource
            End Get
            Set(value As Object)
                If _PivotProvider IsNot Nothing Then
                    RemoveHandler _PivotProvider.SeriesChanged, AddressOf OnPivotSeriesChanged
                    _Area.Series.Clear()
                End If
                _DataSource = value
                _PivotProvider = TryCast(value, RadPivotGrid)?.ChartDataProvider
                If _PivotProvider IsNot Nothing Then
                    AddHandler _PivotProvider.SeriesChanged, AddressOf OnPivotSeriesChanged
                    _PivotProvider.Update()
                End If
            End Set
        End Property

        Private Sub OnPivotSeriesChanged(sender As Object, e As EventArgs)
            _Area.Series.Clear()
            For Each loData As PivotChartSeries In _PivotProvider.Series
                Dim loSeries As New BarSeries() With {.Name = loData.Name}
                loSeries.Points.AddRange(loData.Points)
                _Area.Series.Add(loSeries)
            Next
        End Sub

        ''' <summary>Makes the legend items again and repaints.</summary>
        Friend Sub OnAreaChanged()
            Dim loStack As StackLayoutElement = ChartElement.LegendElement.StackElement
            loStack.Children.Clear()
            For liIndex As Integer = 0 To _Area.Series.Count - 1
                Dim loSwatch As New Bitmap(10, 10)
                Using g As Graphics = Graphics.FromImage(loSwatch)
                    g.Clear(SeriesColor(liIndex))
                End Using
                Dim loItem As New LightVisualElement With {.Image = loSwatch, .Text = _Area.Series(liIndex).Name,
                    .TextImageRelation = TextImageRelation.ImageBeforeText, .Margin = New Padding(4, 2, 4, 2)}
                loStack.Children.Add(loItem)
                Layouts.DockLayoutPanel.SetDock(loItem, If(loStack.Orientation = Orientation.Horizontal, Layouts.Dock.Left, Layouts.Dock.Top))
            Next
            ChartElement.InvalidateMeasure()
            Invalidate()
        End Sub

        ''' <summary>Draws the area in poBounds with the renderer (asked from CreateRenderer once per area).</summary>
        Friend Sub DrawArea(g As Graphics, poBounds As Rectangle)
            Dim loArea As CartesianArea = TryCast(_Area, CartesianArea)
            ' Only a CartesianArea is drawn in this stub; the library also renders its pie and
            ' polar areas.
            If loArea Is Nothing OrElse poBounds.Width <= 0 OrElse poBounds.Height <= 0 Then Return
            If _Renderer Is Nothing Then
                Dim loArgs As New ChartViewCreateRendererEventArgs(loArea)
                RaiseEvent CreateRenderer(Me, loArgs)
                _Renderer = If(loArgs.Renderer, New CartesianRenderer(loArea))
            End If
            loArea.Font = Font
            loArea.ShowGrid = ShowGrid
            Dim loState As Drawing2D.GraphicsState = g.Save()
            _Renderer.Draw(g, poBounds)
            g.Restore(loState)
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If Not ShowToolTip Then Return
            Dim lcText As String = _Area.Series.SelectMany(Function(s) s.DrawnPoints).Where(Function(p) p.Key.Contains(e.Location)).Select(Function(p) p.Value).FirstOrDefault()
            If _ToolTip.GetToolTip(Me) <> If(lcText, "") Then _ToolTip.SetToolTip(Me, lcText)
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If e.Button <> MouseButtons.Right Then Return
            ' A handler's Cancel has no effect here, while in the library it keeps the chart's own
            ' context menu from opening.
            RaiseEvent ContextMenuOpening(Me, New ChartViewContextMenuOpeningEventArgs())
        End Sub
    End Class

End Namespace
