' Stand-in for the menus of the third-party WinForms UI library that R_FrontEnd is built on
' (namespace Telerik.WinControls.UI): menu items are painted elements stacked in a popup Form that owns an element
' tree (RadDropDownMenu); the context menu and the drop-down button open such a popup.
Imports System.ComponentModel
Imports Telerik.WinControls.Layouts
Imports Telerik.WinControls.Primitives

Namespace Telerik.WinControls.UI

#Region "Items"
    ''' <summary>Base of the menu items: a fill that lights up under the mouse.</summary>
    Public Class RadMenuItemBase
        Inherits RadButtonItem

        Private _Layout As LightVisualElement

        ''' <summary>The part that shows the text and image (Nothing for items without one).</summary>
        Public Property Layout As LightVisualElement
            Get
                Return _Layout
            End Get
            Protected Set(value As LightVisualElement)
                _Layout = value
            End Set
        End Property

        ''' <summary>The popup the item is shown in, if it is in one.</summary>
        Protected Function OwnerPopup() As IPopupControl
            Return If(ElementTree Is Nothing, Nothing, TryCast(ElementTree.Control, IPopupControl))
        End Function

        Protected Overrides Sub OnMouseEnter(e As EventArgs)
            MyBase.OnMouseEnter(e)
            Dim loFill As FillPrimitive = Children.OfType(Of FillPrimitive)().FirstOrDefault()
            If loFill IsNot Nothing AndAlso Enabled Then loFill.SetDefaultValueOverride(BackColorProperty, SystemColors.GradientInactiveCaption)
        End Sub

        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            MyBase.OnMouseLeave(e)
            Dim loFill As FillPrimitive = Children.OfType(Of FillPrimitive)().FirstOrDefault()
            If loFill IsNot Nothing Then loFill.SetDefaultValueOverride(BackColorProperty, Color.Empty)
        End Sub
    End Class

    ''' <summary>
    ''' A menu item: fill (child 0), the text-and-image layout (child 1) and border (child 2). A click raises Click
    ''' and closes the popup the item is in.
    ''' </summary>
    Public Class RadMenuItem
        Inherits RadMenuItemBase

        Public Sub New()
        End Sub

        Public Sub New(pcText As String)
            Text = pcText
        End Sub

        ''' <summary>Sets the item's layout defaults; runs first when the item is built.</summary>
        Protected Overridable Sub InitializeFields()
            Padding = New System.Windows.Forms.Padding(2)
            MinSize = New Size(0, 22)
            SetDefaultValueOverride(TextAlignmentProperty, ContentAlignment.MiddleLeft)
        End Sub

        Protected Overrides Sub CreateChildElements()
            InitializeFields()
            Dim loFill As New FillPrimitive() With {.GradientStyle = GradientStyles.Solid}
            Dim loLayout As New ButtonLayoutPanel() With {.Alignment = ContentAlignment.MiddleLeft, .Padding = New System.Windows.Forms.Padding(22, 0, 8, 0)}
            Dim loImage As New ImagePrimitive()
            loImage.BindProperty(ImageProperty, Me, ImageProperty, PropertyBindingOptions.OneWay)
            Dim loText As New ButtonTextPrimitive()
            loText.BindProperty(TextProperty, Me, TextProperty, PropertyBindingOptions.OneWay)
            loLayout.Children.Add(loImage)
            loLayout.Children.Add(loText)
            Layout = loLayout
            Children.Add(loFill)
            Children.Add(loLayout)
            Children.Add(New BorderPrimitive())
        End Sub

        Protected Overrides Sub OnClick(e As EventArgs)
            MyBase.OnClick(e)
            If OwnerPopup() IsNot Nothing Then OwnerPopup().ClosePopup(RadPopupCloseReason.Mouse)
        End Sub

        ''' <summary>Text only: the element paints no text itself, its layout does.</summary>
        Protected Overrides Sub PaintElement(g As Graphics)
        End Sub
    End Class

    ''' <summary>
    ''' A menu item made of a button: fill (child 0), border (child 1) and ButtonElement (child 2). A click on the
    ''' button raises the item's Click and closes the popup the item is in (unless that is a RadMenu).
    ''' </summary>
    Public Class RadMenuButtonItem
        Inherits RadMenuItemBase

        Private _ButtonElement As RadButtonElement

        Public Sub New()
        End Sub

        Public Sub New(pcText As String)
            Text = pcText
        End Sub

        Protected Overrides Sub CreateChildElements()
            MinSize = New Size(0, 24)
            _ButtonElement = New RadButtonElement()
            _ButtonElement.BindProperty(TextProperty, Me, TextProperty, PropertyBindingOptions.OneWay)
            _ButtonElement.BindProperty(ImageProperty, Me, ImageProperty, PropertyBindingOptions.OneWay)
            AddHandler _ButtonElement.Click, AddressOf ButtonElement_Click
            Children.Add(New FillPrimitive() With {.GradientStyle = GradientStyles.Solid})
            Children.Add(New BorderPrimitive())
            Children.Add(_ButtonElement)
            Layout = _ButtonElement
        End Sub

        Private Sub ButtonElement_Click(sender As Object, e As EventArgs)
            OnClick(e)
            If OwnerPopup() IsNot Nothing AndAlso Not TypeOf ElementTree.Control Is RadMenu Then OwnerPopup().ClosePopup(RadPopupCloseReason.Mouse)
        End Sub

        Protected Overrides Sub DisposeManagedResources()
            RemoveHandler _ButtonElement.Click, AddressOf ButtonElement_Click
            MyBase.DisposeManagedResources()
        End Sub

        Protected Overrides Sub PaintElement(g As Graphics)
        End Sub
    End Class

    ''' <summary>A bold caption row of a menu.</summary>
    Public Class RadMenuHeaderItem
        Inherits RadMenuItemBase

        Protected Overrides Sub CreateChildElements()
            MinSize = New Size(0, 22)
            Padding = New System.Windows.Forms.Padding(6, 2, 8, 2)
            DrawBorder = False
        End Sub

        Protected Overrides Sub PaintElement(g As Graphics)
            Using loFont As New Font(Font, FontStyle.Bold)
                TextRenderer.DrawText(g, Text, loFont, Rectangle.Inflate(Bounds, -6, 0), SystemColors.ControlText, GetTextFlags(ContentAlignment.MiddleLeft, False))
            End Using
        End Sub

        Protected Overrides Function MeasureOverride(availableSize As SizeF) As SizeF
            Using loFont As New Font(Font, FontStyle.Bold)
                Return TextRenderer.MeasureText(If(Text, ""), loFont)
            End Using
        End Function
    End Class

    ''' <summary>A line between groups of items.</summary>
    Public Class RadMenuSeparatorItem
        Inherits RadMenuItemBase

        Protected Overrides Function MeasureOverride(availableSize As SizeF) As SizeF
            Return New SizeF(0, 6)
        End Function

        Protected Overrides Sub PaintElement(g As Graphics)
            Dim liY As Integer = Bounds.Y + Bounds.Height \ 2
            g.DrawLine(SystemPens.ControlDark, Bounds.X + 22, liY, Bounds.Right - 4, liY)
        End Sub
    End Class

    ''' <summary>A menu item that is a drop-down list (ComboBoxElement).</summary>
    Public Class RadMenuComboItem
        Inherits RadMenuItemBase

        Private _ComboBoxElement As RadDropDownListElement

        Protected Overrides Sub CreateChildElements()
            _ComboBoxElement = New RadDropDownListElement() With {.MinSize = New Size(150, 22), .StretchVertically = False}
            Padding = New System.Windows.Forms.Padding(22, 2, 4, 2)
            Children.Add(_ComboBoxElement)
            Layout = _ComboBoxElement
        End Sub

        Public ReadOnly Property ComboBoxElement As RadDropDownListElement
            Get
                Return _ComboBoxElement
            End Get
        End Property

        Protected Overrides Sub PaintElement(g As Graphics)
        End Sub
    End Class

    ''' <summary>A menu item that shows a WinForms control.</summary>
    Public Class RadMenuHostItem
        Inherits RadMenuItemBase

        Private ReadOnly _HostItem As RadHostItem

        Public Sub New(poControl As Control)
            _HostItem = New RadHostItem(poControl)
            Children.Add(_HostItem)
        End Sub

        Protected Overrides Sub PaintElement(g As Graphics)
        End Sub
    End Class
#End Region

#Region "Popup menu"
    ''' <summary>Stacks its children from top to bottom, each as wide as the widest.</summary>
    Public Class RadDropDownMenuLayout
        Inherits LightVisualElement

        ''' <summary>Width kept for the image column; kept as set.</summary>
        Public Property LeftColumnMinWidth As Integer = 20

        Protected Overrides Function MeasureOverride(availableSize As SizeF) As SizeF
            Dim lnWidth, lnHeight As Single
            For Each loChild As RadElement In Children
                loChild.Measure(New SizeF(availableSize.Width, Single.PositiveInfinity))
                lnWidth = Math.Max(lnWidth, loChild.DesiredSize.Width)
                lnHeight += loChild.DesiredSize.Height
            Next
            Return New SizeF(lnWidth, lnHeight)
        End Function

        Protected Overrides Sub ArrangeChildren(poClient As RectangleF)
            Dim lnY As Single = poClient.Y
            For Each loChild As RadElement In Children
                loChild.Arrange(New RectangleF(poClient.X, lnY, poClient.Width, loChild.DesiredSize.Height))
                lnY += loChild.DesiredSize.Height
            Next
        End Sub

        Protected Overrides Sub PaintElement(g As Graphics)
        End Sub
    End Class

    ''' <summary>The element of a popup menu: the background panel (LayoutPanel) and the item stack (Layout).</summary>
    Public Class RadDropDownMenuElement
        Inherits LightVisualElement

        Private _LayoutPanel As LightVisualElement
        Private _Layout As RadDropDownMenuLayout

        Protected Overrides Sub CreateChildElements()
            _LayoutPanel = New LightVisualElement() With {.BackColor = SystemColors.Menu}
            _Layout = New RadDropDownMenuLayout() With {.Padding = New System.Windows.Forms.Padding(1)}
            Children.Add(_LayoutPanel)
            Children.Add(_Layout)
        End Sub

        Public ReadOnly Property LayoutPanel As LightVisualElement
            Get
                Return _LayoutPanel
            End Get
        End Property

        Public ReadOnly Property Layout As RadDropDownMenuLayout
            Get
                Return _Layout
            End Get
        End Property

        Protected Overrides Function MeasureOverride(availableSize As SizeF) As SizeF
            _LayoutPanel.Measure(availableSize)
            _Layout.Measure(availableSize)
            Return _Layout.DesiredSize
        End Function
    End Class

    ''' <summary>
    ''' A popup menu: a popup Form whose element tree shows PopupElement; Items are the rows of its Layout. The items
    ''' are painted, get the mouse (hover, click) and place the controls of host items on the popup.
    ''' </summary>
    Public Class RadDropDownMenu
        Inherits RadPopupControlBase

        Private ReadOnly _ElementTree As RadElementTree
        Private ReadOnly _PopupElement As New RadDropDownMenuElement()
        Private ReadOnly _Items As RadItemOwnerCollection

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            _ElementTree = New RadElementTree(Me)
            _ElementTree.RootElement.Children.Add(_PopupElement)
            _Items = New RadItemOwnerCollection(_PopupElement.Layout)
            BackColor = SystemColors.Menu
        End Sub

        Public ReadOnly Property ElementTree As RadElementTree
            Get
                Return _ElementTree
            End Get
        End Property

        Public ReadOnly Property PopupElement As RadDropDownMenuElement
            Get
                Return _PopupElement
            End Get
        End Property

        Public ReadOnly Property Items As RadItemOwnerCollection
            Get
                Return _Items
            End Get
        End Property

        ''' <summary>Sizes the popup to its items (at least piMinWidth wide).</summary>
        Public Sub FitToItems(piMinWidth As Integer)
            _PopupElement.Measure(New SizeF(Single.PositiveInfinity, Single.PositiveInfinity))
            Dim loWanted As SizeF = _PopupElement.DesiredSize
            ClientSize = New Size(Math.Max(piMinWidth, CInt(Math.Ceiling(loWanted.Width)) + 2), Math.Max(8, CInt(Math.Ceiling(loWanted.Height)) + 2))
        End Sub

        ''' <summary>Opens at a screen point, sized to the items.</summary>
        Public Overloads Sub Show(poOpener As Control, poScreenLocation As Point, Optional piMinWidth As Integer = 0)
            FitToItems(piMinWidth)
            ShowPopup(poOpener, poScreenLocation)
            _ElementTree.InvalidateLayout()
        End Sub

        ''' <summary>Closes unless the info says otherwise.</summary>
        Public Overloads Sub ClosePopup(poInfo As PopupCloseInfo)
            If poInfo Is Nothing Then ClosePopup(RadPopupCloseReason.CloseCalled) Else If poInfo.Closed Then ClosePopup(poInfo.CloseReason)
        End Sub

#Region "Element tree"
        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            If _ElementTree IsNot Nothing Then _ElementTree.PerformLayout()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            _ElementTree.Paint(e.Graphics)
            MyBase.OnPaint(e)
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            _ElementTree.OnMouseMove(e)
        End Sub

        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            MyBase.OnMouseLeave(e)
            _ElementTree.OnMouseLeave()
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            _ElementTree.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            _ElementTree.OnMouseUp(e)
        End Sub
#End Region

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _PopupElement.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>A menu bar control; its items are laid out by its element tree.</summary>
    Public Class RadMenu
        Inherits RadControl
    End Class

    ''' <summary>A context menu: Show opens its DropDown at a screen point.</summary>
    Public Class RadContextMenu
        Inherits Component

        Private ReadOnly _DropDown As New RadDropDownMenu()

        Public ReadOnly Property DropDown As RadDropDownMenu
            Get
                Return _DropDown
            End Get
        End Property

        Public ReadOnly Property Items As RadItemOwnerCollection
            Get
                Return _DropDown.Items
            End Get
        End Property

        Public Sub Show(piScreenX As Integer, piScreenY As Integer)
            _DropDown.Show(Form.ActiveForm, New Point(piScreenX, piScreenY))
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _DropDown.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class
#End Region

#Region "Drop-down button"
    ''' <summary>
    ''' The element of a drop-down button: fill (child 0), a dock panel with the arrow (its child 0) and the
    ''' ActionButtonElement with text and image (its child 1), border (child 2). A click anywhere opens DropDownMenu.
    ''' </summary>
    Public Class RadDropDownButtonElement
        Inherits RadButtonItem

        Private _DropDownMenu As RadDropDownMenu

        Public Event DropDownOpening As EventHandler

        Protected Overrides Sub CreateChildElements()
            Dim loFill As New FillPrimitive()
            loFill.SetDefaultValueOverride(BackColorProperty, SystemColors.Control)
            Dim loArrow As New RadButtonElement() With {.Text = "▼", .MinSize = New Size(16, 0), .ShowBorder = False}
            loArrow.ButtonFillElement.ShouldPaint = False
            loArrow.Font = New Font(SystemFonts.DefaultFont.FontFamily, 6)
            Dim loAction As New ActionButtonElement() With {.ShowBorder = False}
            loAction.ButtonFillElement.ShouldPaint = False
            loAction.BindProperty(TextProperty, Me, TextProperty, PropertyBindingOptions.OneWay)
            loAction.BindProperty(ImageProperty, Me, ImageProperty, PropertyBindingOptions.OneWay)
            Dim loPanel As New DockLayoutPanel()
            DockLayoutPanel.SetDock(loArrow, Layouts.Dock.Right)
            loPanel.Children.Add(loArrow)
            loPanel.Children.Add(loAction)
            Children.Add(loFill)
            Children.Add(loPanel)
            Children.Add(New BorderPrimitive())
            _DropDownMenu = New RadDropDownMenu()
        End Sub

        Public ReadOnly Property DropDownMenu As RadDropDownMenu
            Get
                Return _DropDownMenu
            End Get
        End Property

        Public ReadOnly Property Items As RadItemOwnerCollection
            Get
                Return _DropDownMenu.Items
            End Get
        End Property

        Private ReadOnly Property IsDropDownShown As Boolean
            Get
                Return _DropDownMenu.Visible
            End Get
        End Property

        ''' <summary>
        ''' Sizes the menu to the items (at least as wide as the button), raises DropDownOpening, sizes it again for
        ''' what the handlers changed and opens it under the button.
        ''' </summary>
        Public Sub ShowDropDown()
            If ElementTree Is Nothing OrElse IsDropDownShown OrElse _DropDownMenu.ClosedByPressJustNow Then Return
            _DropDownMenu.FitToItems(Bounds.Width)
            RaiseEvent DropDownOpening(Me, EventArgs.Empty)
            Dim loControl As Control = ElementTree.Control
            _DropDownMenu.Show(loControl, loControl.PointToScreen(New Point(Bounds.Left, Bounds.Bottom)), Bounds.Width)
        End Sub

        Public Sub HideDropDown()
            _DropDownMenu.ClosePopup(RadPopupCloseReason.CloseCalled)
        End Sub

        Protected Overrides Sub OnClick(e As EventArgs)
            MyBase.OnClick(e)
            If IsDropDownShown Then HideDropDown() Else ShowDropDown()
        End Sub

        Protected Overrides Sub PaintElement(g As Graphics)
        End Sub

        Protected Overrides Sub DisposeManagedResources()
            _DropDownMenu.Dispose()
            MyBase.DisposeManagedResources()
        End Sub
    End Class

    ''' <summary>A button that opens a menu of Items.</summary>
    Public Class RadDropDownButton
        Inherits RadControl

        Private ReadOnly _Element As New RadDropDownButtonElement()

        Public Event DropDownOpening As EventHandler

        Public Sub New()
            RootElement.Children.Add(_Element)
            AddHandler _Element.DropDownOpening, Sub(s, e) RaiseEvent DropDownOpening(Me, e)
        End Sub

        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(110, 24)
            End Get
        End Property

        Public ReadOnly Property DropDownButtonElement As RadDropDownButtonElement
            Get
                Return _Element
            End Get
        End Property

        Public ReadOnly Property Items As RadItemOwnerCollection
            Get
                Return _Element.Items
            End Get
        End Property

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            _Element.Text = Text
            MyBase.OnTextChanged(e)
        End Sub

        Public Sub HideDropDown()
            _Element.HideDropDown()
        End Sub

        ''' <summary>Releases the element and with it the menu.</summary>
        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _Element.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class
#End Region

    ''' <summary>A bar of elements laid out from left to right.</summary>
    Public Class RadCommandBarElement
        Inherits LightVisualElement

        Protected Overrides Function MeasureOverride(availableSize As SizeF) As SizeF
            Dim lnWidth, lnHeight As Single
            For Each loChild As RadElement In Children
                loChild.Measure(New SizeF(Math.Max(0, availableSize.Width - lnWidth), availableSize.Height))
                lnWidth += loChild.DesiredSize.Width
                lnHeight = Math.Max(lnHeight, loChild.DesiredSize.Height)
            Next
            Return New SizeF(lnWidth, lnHeight)
        End Function

        Protected Overrides Sub ArrangeChildren(poClient As RectangleF)
            Dim lnX As Single = poClient.X
            For Each loChild As RadElement In Children
                Dim lnWidth As Single = Math.Min(loChild.DesiredSize.Width, Math.Max(0, poClient.Right - lnX))
                loChild.Arrange(New RectangleF(lnX, poClient.Y, lnWidth, poClient.Height))
                lnX += lnWidth
            Next
        End Sub
    End Class

End Namespace
