Imports System.Windows.Forms
Imports System.ComponentModel
Imports Telerik.WinControls
Imports Telerik.WinControls.UI
Imports System.Drawing

<ToolboxBitmap(GetType(Telerik.WinControls.UI.RadChartView))>
Public Class R_RadChartView

    Public Sub New()
        MyBase.New()

        'This call is required by the designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Me.ShowLegend = True
        Me.ShowTitle = True
        Me.ShowToolTip = True

        Me.ChartElement.LegendElement.StackElement.Orientation = Orientation.Horizontal
        Me.ChartElement.TitleElement.TextOrientation = Orientation.Horizontal

        Me.R_LegendPosition = Telerik.WinControls.UI.LegendPosition.Top
        Me.R_LegendTextAlignment = ContentAlignment.MiddleCenter
        Me.R_TitlePosition = Telerik.WinControls.UI.TitlePosition.Top 'As this version telerik (2019.3.1023), condition if title position is top, text will automatically multiline. Do not set multiline because it's depends on size title element, if title element will less of width. Text will oneline can read on telerik docs
        Me.R_TitleTextAlignment = ContentAlignment.MiddleCenter
        ' Reuses the current title font family at 18 points.
        Me.ChartElement.TitleElement.Font = New Font(Me.ChartElement.TitleElement.Font.OriginalFontName, 18) 'Maybe this font will adjust depend on client request
        ' Reads the title font replaced just above, so the legend title uses the same family at 9
        ' points.
        Me.ChartElement.LegendElement.TitleElement.Font = New Font(Me.ChartElement.TitleElement.Font.OriginalFontName, 9)
    End Sub

    Private Sub R_RadChartView_ContextMenuOpening(ByVal sender As System.Object, ByVal e As Telerik.WinControls.UI.ChartViewContextMenuOpeningEventArgs) Handles Me.ContextMenuOpening
        ' The chart's built-in context menu is suppressed in every case.
        e.Cancel = True
    End Sub

    Private Sub R_RadChartView_Initialized(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Initialized
        ' Keeps the normal colors when disabled instead of the library's grayed-out paint.
        Me.RootElement.UseDefaultDisabledPaint = False
    End Sub

    <DefaultValue(False)>
    Public Overloads Property ShowGrid() As Boolean
        Get
            Return MyBase.ShowGrid
        End Get
        Set(ByVal value As Boolean)
            MyBase.ShowGrid = value
        End Set
    End Property


    ''' <summary>
    ''' These defaults match the values set in New, so the designer writes them out only when they
    ''' differ. Keep both in sync.
    ''' </summary>
    <DefaultValue(True)>
    Public Overloads Property ShowTitle() As Boolean
        Get
            Return MyBase.ShowTitle
        End Get
        Set(ByVal value As Boolean)
            MyBase.ShowTitle = value
        End Set
    End Property

    <DefaultValue(True)>
    Public Overloads Property ShowLegend() As Boolean
        Get
            Return MyBase.ShowLegend
        End Get
        Set(ByVal value As Boolean)
            MyBase.ShowLegend = value
        End Set
    End Property

    <DefaultValue(True)>
    Public Overloads Property ShowToolTip() As Boolean
        Get
            Return MyBase.ShowToolTip
        End Get
        Set(ByVal value As Boolean)
            MyBase.ShowToolTip = value
        End Set
    End Property

    <DefaultValue(Telerik.WinControls.UI.LegendPosition.Top)>
    Public Property R_LegendPosition() As Telerik.WinControls.UI.LegendPosition
        Get
            Return ChartElement.LegendPosition
        End Get
        Set(ByVal value As Telerik.WinControls.UI.LegendPosition)
            ChartElement.LegendPosition = value
        End Set
    End Property

    <DefaultValue(ContentAlignment.MiddleCenter)>
    Public Property R_LegendTextAlignment() As ContentAlignment
        Get
            Return DirectCast(ChartElement.LegendElement.TitleElement, LightVisualElement).TextAlignment
        End Get
        Set(ByVal value As ContentAlignment)
            DirectCast(ChartElement.LegendElement.TitleElement, LightVisualElement).TextAlignment = value
        End Set
    End Property

    <DefaultValue(Telerik.WinControls.UI.TitlePosition.Top)>
    Public Property R_TitlePosition() As Telerik.WinControls.UI.TitlePosition
        Get
            Return ChartElement.TitlePosition
        End Get
        Set(ByVal value As Telerik.WinControls.UI.TitlePosition)
            ChartElement.TitlePosition = value
        End Set
    End Property

    <DefaultValue(ContentAlignment.MiddleCenter)>
    Public Property R_TitleTextAlignment() As ContentAlignment
        Get
            Return DirectCast(ChartElement.TitleElement, LightVisualElement).TextAlignment
        End Get
        Set(ByVal value As ContentAlignment)
            DirectCast(ChartElement.TitleElement, LightVisualElement).TextAlignment = value
        End Set
    End Property

    Public Overrides Property ThemeClassName() As String
        Get
            ' Returns the base chart's type name so that themes built for RadChartView also style
            ' this subclass. Assigned values are ignored.
            Return GetType(Telerik.WinControls.UI.RadChartView).FullName
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public Overrides Sub EndInit()
        MyBase.EndInit()

        ' Runs once after designer setup and is skipped in design mode. Axes added later in code
        ' keep their own label fit mode.
        If Me.DesignMode = False Then
            'CR - get only category axis
            Dim ListAxisCategorical As List(Of Axis) = (From x In Me.Axes Where TypeOf x Is CategoricalAxis).ToList

            For Each categoryAxis As CategoricalAxis In ListAxisCategorical
                'put labels in story mode
                categoryAxis.LabelFitMode = Telerik.Charting.AxisLabelFitMode.MultiLine
            Next
        End If
    End Sub

    'Add for bug MD4-178, add to separate legend from chart because chart check area then create renderer, 
    'but because AXIS categorical didn't be created correctly on check area so the renderer only add legend without space for chart
    Private Sub R_RadChartView_CreateRenderer(ByVal sender As System.Object, ByVal e As Telerik.WinControls.UI.ChartViewCreateRendererEventArgs) Handles Me.CreateRenderer
        ' Other area types keep the default renderer.
        If TypeOf e.Area Is CartesianArea Then
            e.Renderer = New R_CartesianRenderer(DirectCast(e.Area, CartesianArea))
        End If
    End Sub

End Class
