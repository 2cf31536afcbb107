' Stand-in for the page view of the third-party WinForms UI library that R_FrontEnd is built on
' (namespace Telerik.WinControls.UI): pages under a WinForms TabControl row of tabs.
Namespace Telerik.WinControls.UI

    Public Enum TabStripAlignment
        [Default]
        Left
        Top
        Right
        Bottom
    End Enum

    <Flags>
    Public Enum StripViewButtons
        None = 0
        Scroll = 1
        Close = 2
        ItemList = 4
        All = 7
    End Enum

    ''' <summary>The element of the tabs; collapsing it hides the row of tabs.</summary>
    Public Class StripViewItemContainer
        Inherits LightVisualElement
    End Class

    Public Class RadPageViewContentAreaElement
        Inherits LightVisualElement
    End Class

    ''' <summary>The page view's view element: its tab row (ItemContainer) and content area, with the strip settings.</summary>
    Public Class RadPageViewStripElement
        Inherits LightVisualElement

        Public Sub New()
            Children.Add(ItemContainer)
            Children.Add(New RadPageViewContentAreaElement())
        End Sub

        Public ReadOnly Property ItemContainer As New StripViewItemContainer()
        ''' <summary>Kept as set; the WinForms tab row scrolls its tabs by itself.</summary>
        Public Property StripButtons As StripViewButtons = StripViewButtons.All
        Public Property ShowItemCloseButton As Boolean
        Public Property BorderWidth As Integer = 1
    End Class

    ''' <summary>A page; its Text is the caption of its tab.</summary>
    Public Class RadPageViewPage
        Inherits Panel
    End Class

    ''' <summary>
    ''' Shows its child RadPageViewPages one at a time under a row of tabs. Picking a tab, or setting SelectedPage,
    ''' raises SelectedPageChanged.
    ''' </summary>
    Public Class RadPageView
        Inherits RadControl

        Private WithEvents _Header As StripHeader
        Private ReadOnly _ViewElement As RadPageViewStripElement
        Private _SelectedPage As RadPageViewPage

        Public Event SelectedPageChanged As EventHandler

        Public Sub New()
            _ViewElement = New RadPageViewStripElement()
            RootElement.Children.Add(_ViewElement)
            AddHandler _ViewElement.ItemContainer.RadPropertyChanged, Sub(sender, e) PerformLayout()
            _Header = New StripHeader()
            Controls.Add(_Header)
        End Sub

        Public ReadOnly Property ViewElement As RadPageViewStripElement
            Get
                Return _ViewElement
            End Get
        End Property

        Public Property SelectedPage As RadPageViewPage
            Get
                Return _SelectedPage
            End Get
            Set(value As RadPageViewPage)
                If value Is _SelectedPage Then Return
                _SelectedPage = value
                RefreshTabs()
                RaiseEvent SelectedPageChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Private Function Pages() As List(Of RadPageViewPage)
            Return Controls.OfType(Of RadPageViewPage)().ToList()
        End Function

        Private Sub RefreshTabs()
            Dim loPages As List(Of RadPageViewPage) = Pages()
            _Header.ShowItems(loPages.Cast(Of Control)().ToList(), _SelectedPage, loPages.Select(Function(x) "").ToList())
            PerformLayout()
        End Sub

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            If _Header Is Nothing Then Return
            Dim loArea As Rectangle = DisplayRectangle
            _Header.Visible = _ViewElement.ItemContainer.Visibility = ElementVisibility.Visible
            If _Header.Visible Then
                _Header.Bounds = New Rectangle(loArea.X, loArea.Y, loArea.Width, _Header.HeaderHeight)
                loArea = New Rectangle(loArea.X, loArea.Y + _Header.HeaderHeight, loArea.Width, Math.Max(0, loArea.Height - _Header.HeaderHeight))
            End If
            For Each loPage As RadPageViewPage In Pages()
                loPage.Bounds = loArea
                loPage.Visible = loPage Is _SelectedPage
            Next
        End Sub

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If Not TypeOf e.Control Is RadPageViewPage Then Return
            AddHandler e.Control.TextChanged, AddressOf Page_TextChanged
            If _SelectedPage Is Nothing Then SelectedPage = DirectCast(e.Control, RadPageViewPage) Else RefreshTabs()
        End Sub

        Protected Overrides Sub OnControlRemoved(e As ControlEventArgs)
            MyBase.OnControlRemoved(e)
            If Not TypeOf e.Control Is RadPageViewPage Then Return
            RemoveHandler e.Control.TextChanged, AddressOf Page_TextChanged
            If e.Control Is _SelectedPage Then SelectedPage = Pages().FirstOrDefault() Else RefreshTabs()
        End Sub

        Private Sub Page_TextChanged(sender As Object, e As EventArgs)
            RefreshTabs()
        End Sub

        Private Sub _Header_ItemSelected(poItem As Control) Handles _Header.ItemSelected
            SelectedPage = DirectCast(poItem, RadPageViewPage)
        End Sub
    End Class

End Namespace
