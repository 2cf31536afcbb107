' Stand-in for the element model of the third-party WinForms UI library that R_FrontEnd is built on
' (namespace Telerik.WinControls): elements are light objects, not WinForms controls. A RadElementTree lays them
' out on its control's client area, paints them there, routes the mouse to them and places the WinForms controls
' that RadHostItem elements carry.
Imports System.Collections.ObjectModel

Namespace Telerik.WinControls

    ''' <summary>
    ''' Base of all elements: children, layout (Measure/Arrange in the owning control's client coordinates),
    ''' painting, hit testing and the mouse events the tree routes to it.
    ''' </summary>
    Public Class RadElement
        Inherits RadObject

        Public Shared ReadOnly VisibilityProperty As RadProperty = RegisterProperty("Visibility", GetType(ElementVisibility), GetType(RadElement), ElementVisibility.Visible)
        Public Shared ReadOnly EnabledProperty As RadProperty = RegisterProperty("Enabled", GetType(Boolean), GetType(RadElement), True)

        Private ReadOnly _Children As RadElementCollection
        Private _Parent As RadElement
        Friend _Tree As RadElementTree
        Private _Bounds As Rectangle
        Private _DesiredSize As SizeF
        Private _Size As Drawing.Size

        Public Event Click As EventHandler
        Public Event MouseDown As MouseEventHandler
        Public Event MouseUp As MouseEventHandler
        Public Event MouseEnter As EventHandler
        Public Event MouseLeave As EventHandler

        ''' <summary>
        ''' Calls CreateChildElements. That runs inside this constructor, so before the field initializers and the
        ''' constructor body of a derived class.
        ''' </summary>
        Public Sub New()
            _Children = New RadElementCollection(Me)
            CreateChildElements()
        End Sub

        ''' <summary>Registers a property whose default is poDefault (for derived elements too).</summary>
        Protected Shared Function RegisterProperty(pcName As String, poType As Type, poOwner As Type, poDefault As Object) As RadProperty
            Return RadProperty.Register(pcName, poType, poOwner, New RadElementPropertyMetadata(poDefault))
        End Function

        ''' <summary>Adds the element's own children; called from the constructor.</summary>
        Protected Overridable Sub CreateChildElements()
        End Sub

#Region "Tree"
        Public ReadOnly Property Children As RadElementCollection
            Get
                Return _Children
            End Get
        End Property

        Public ReadOnly Property Parent As RadElement
            Get
                Return _Parent
            End Get
        End Property

        Friend Sub SetParent(poParent As RadElement)
            _Parent = poParent
        End Sub

        ''' <summary>The tree of the root this element hangs under; Nothing while it is not attached.</summary>
        Public Overridable ReadOnly Property ElementTree As RadElementTree
            Get
                If _Tree IsNot Nothing Then Return _Tree
                Return If(_Parent Is Nothing, Nothing, _Parent.ElementTree)
            End Get
        End Property

        Public Property Name As String

        Public ReadOnly Property DesignMode As Boolean
            Get
                Dim loControl As Control = If(ElementTree Is Nothing, Nothing, ElementTree.Control)
                Return loControl IsNot Nothing AndAlso loControl.Site IsNot Nothing AndAlso loControl.Site.DesignMode
            End Get
        End Property

        ''' <summary>The type whose look the element takes; there are no themes here, so it is only reported.</summary>
        Protected Overridable ReadOnly Property ThemeEffectiveType As Type
            Get
                Return Me.GetType()
            End Get
        End Property

        ''' <summary>Called when a child was added or removed.</summary>
        Protected Overridable Sub OnChildrenChanged()
            InvalidateMeasure()
        End Sub

        Friend Sub NotifyChildrenChanged()
            OnChildrenChanged()
        End Sub

        ''' <summary>Enabled, and so are all its parents and the owning control.</summary>
        Friend Function IsEnabledInTree() As Boolean
            Dim loElement As RadElement = Me
            Do While loElement IsNot Nothing
                If Not loElement.Enabled Then Return False
                loElement = loElement.Parent
            Loop
            Return ElementTree Is Nothing OrElse ElementTree.Control.Enabled
        End Function

        Protected Overrides Sub OnPropertyChanged(e As RadPropertyChangedEventArgs)
            MyBase.OnPropertyChanged(e)
            InvalidateMeasure()
        End Sub

        Protected Overrides Sub DisposeManagedResources()
            For Each loChild As RadElement In _Children.ToArray()
                loChild.Dispose()
            Next
            MyBase.DisposeManagedResources()
        End Sub
#End Region

#Region "Layout properties"
        ''' <summary>
        ''' Visibility and Enabled take effect at once; the plain layout properties below at the next layout pass
        ''' (a property or child change, InvalidateMeasure, a resize of the control).
        ''' </summary>
        Public Property Visibility As ElementVisibility
            Get
                Return GetValue(VisibilityProperty)
            End Get
            Set(value As ElementVisibility)
                SetValue(VisibilityProperty, value)
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return GetValue(EnabledProperty)
            End Get
            Set(value As Boolean)
                SetValue(EnabledProperty, value)
            End Set
        End Property

        ''' <summary>False skips the element's own painting; its children still paint.</summary>
        Public Property ShouldPaint As Boolean = True
        Public Property Margin As System.Windows.Forms.Padding
        Public Property Padding As System.Windows.Forms.Padding
        Public Property MinSize As Drawing.Size
        ''' <summary>Upper size limit; a 0 part means no limit.</summary>
        Public Property MaxSize As Drawing.Size
        Public Property StretchHorizontally As Boolean = True
        Public Property StretchVertically As Boolean = True

        ''' <summary>Set: the fixed size (a 0 part stays free). Get: the arranged size, or the set size before layout.</summary>
        Public Property Size As Drawing.Size
            Get
                Return If(_Bounds.IsEmpty, _Size, _Bounds.Size)
            End Get
            Set(value As Drawing.Size)
                _Size = value
                InvalidateMeasure()
            End Set
        End Property
#End Region

#Region "Layout"
        ''' <summary>Position and size in the owning control's client coordinates, set by Arrange (or by the owner).</summary>
        Public Property Bounds As Rectangle
            Get
                Return _Bounds
            End Get
            Set(value As Rectangle)
                _Bounds = value
            End Set
        End Property

        Public ReadOnly Property ControlBoundingRectangle As Rectangle
            Get
                Return _Bounds
            End Get
        End Property

        ''' <summary>Size wanted by the last Measure, margin included.</summary>
        Public ReadOnly Property DesiredSize As SizeF
            Get
                Return _DesiredSize
            End Get
        End Property

        Public Sub Measure(poAvailable As SizeF)
            If Visibility = ElementVisibility.Collapsed Then
                _DesiredSize = SizeF.Empty
                Return
            End If
            Dim loMargin As System.Windows.Forms.Padding = Margin
            Dim loPadding As System.Windows.Forms.Padding = Padding
            Dim loSize As SizeF = MeasureOverride(New SizeF(Math.Max(0, poAvailable.Width - loMargin.Horizontal - loPadding.Horizontal),
                                                            Math.Max(0, poAvailable.Height - loMargin.Vertical - loPadding.Vertical)))
            loSize = Constrain(New SizeF(loSize.Width + loPadding.Horizontal, loSize.Height + loPadding.Vertical))
            _DesiredSize = New SizeF(loSize.Width + loMargin.Horizontal, loSize.Height + loMargin.Vertical)
        End Sub

        ''' <summary>
        ''' Takes the slot less the margin; a direction that does not stretch gets the desired size (centred vertically).
        ''' Then arranges the children inside the bounds less the padding.
        ''' </summary>
        Public Sub Arrange(poSlot As RectangleF)
            If Visibility = ElementVisibility.Collapsed Then
                _Bounds = Rectangle.Empty
                Return
            End If
            Dim loMargin As System.Windows.Forms.Padding = Margin
            Dim loSlot As New RectangleF(poSlot.X + loMargin.Left, poSlot.Y + loMargin.Top,
                                         Math.Max(0, poSlot.Width - loMargin.Horizontal), Math.Max(0, poSlot.Height - loMargin.Vertical))
            Dim loSize As SizeF = Constrain(New SizeF(If(StretchHorizontally, loSlot.Width, _DesiredSize.Width - loMargin.Horizontal),
                                                      If(StretchVertically, loSlot.Height, _DesiredSize.Height - loMargin.Vertical)))
            loSize = New SizeF(Math.Min(loSize.Width, loSlot.Width), Math.Min(loSize.Height, loSlot.Height))
            _Bounds = Rectangle.Round(New RectangleF(loSlot.X, loSlot.Y + (loSlot.Height - loSize.Height) / 2, loSize.Width, loSize.Height))
            Dim loPadding As System.Windows.Forms.Padding = Padding
            ArrangeChildren(New RectangleF(_Bounds.X + loPadding.Left, _Bounds.Y + loPadding.Top,
                                           Math.Max(0, _Bounds.Width - loPadding.Horizontal), Math.Max(0, _Bounds.Height - loPadding.Vertical)))
        End Sub

        ''' <summary>Applies Size (parts above 0), MaxSize (parts above 0) and MinSize.</summary>
        Private Function Constrain(poSize As SizeF) As SizeF
            Dim loFixed As Drawing.Size = _Size
            Dim loMax As Drawing.Size = MaxSize
            Dim lnWidth As Single = If(loFixed.Width > 0, loFixed.Width, poSize.Width)
            Dim lnHeight As Single = If(loFixed.Height > 0, loFixed.Height, poSize.Height)
            If loMax.Width > 0 Then lnWidth = Math.Min(lnWidth, loMax.Width)
            If loMax.Height > 0 Then lnHeight = Math.Min(lnHeight, loMax.Height)
            Return New SizeF(Math.Max(lnWidth, MinSize.Width), Math.Max(lnHeight, MinSize.Height))
        End Function

        ''' <summary>Content size for the available size (padding excluded); by default the largest child.</summary>
        Protected Overridable Function MeasureOverride(availableSize As SizeF) As SizeF
            Dim loResult As SizeF = SizeF.Empty
            For Each loChild As RadElement In _Children
                loChild.Measure(availableSize)
                loResult = New SizeF(Math.Max(loResult.Width, loChild.DesiredSize.Width), Math.Max(loResult.Height, loChild.DesiredSize.Height))
            Next
            Return loResult
        End Function

        ''' <summary>Places the children in the client rectangle; by default each child gets all of it.</summary>
        Protected Overridable Sub ArrangeChildren(poClient As RectangleF)
            For Each loChild As RadElement In _Children
                loChild.Arrange(poClient)
            Next
        End Sub

        ''' <summary>Asks the owning tree for a new layout pass.</summary>
        Public Sub InvalidateMeasure(Optional plRecursive As Boolean = False)
            If ElementTree IsNot Nothing Then ElementTree.InvalidateLayout()
        End Sub

        Public Sub UpdateLayout()
            If ElementTree IsNot Nothing Then ElementTree.PerformLayout()
        End Sub

        Public Sub Invalidate()
            If ElementTree IsNot Nothing Then ElementTree.Control.Invalidate(_Bounds)
        End Sub
#End Region

#Region "Painting and hit testing"
        ''' <summary>Paints the element, then its children, unless it is hidden or has no area.</summary>
        Public Sub Paint(g As Graphics)
            If Visibility <> ElementVisibility.Visible OrElse _Bounds.Width <= 0 OrElse _Bounds.Height <= 0 Then Return
            If ShouldPaint Then PaintElement(g)
            For Each loChild As RadElement In _Children
                loChild.Paint(g)
            Next
        End Sub

        ''' <summary>Paints the element itself inside Bounds.</summary>
        Protected Overridable Sub PaintElement(g As Graphics)
        End Sub

        ''' <summary>The deepest visible element at poPoint (later children first); Nothing outside the bounds.</summary>
        Public Function ElementAt(poPoint As Point) As RadElement
            If Visibility <> ElementVisibility.Visible OrElse Not _Bounds.Contains(poPoint) Then Return Nothing
            For liIndex As Integer = _Children.Count - 1 To 0 Step -1
                Dim loHit As RadElement = _Children(liIndex).ElementAt(poPoint)
                If loHit IsNot Nothing Then Return loHit
            Next
            Return Me
        End Function
#End Region

#Region "Events"
        ''' <summary>Raises Click, as a left click on the element does.</summary>
        Public Sub PerformClick()
            OnClick(EventArgs.Empty)
        End Sub

        Protected Overridable Sub OnClick(e As EventArgs)
            RaiseEvent Click(Me, e)
        End Sub

        Protected Overridable Sub OnMouseDown(e As MouseEventArgs)
            RaiseEvent MouseDown(Me, e)
        End Sub

        Protected Overridable Sub OnMouseUp(e As MouseEventArgs)
            RaiseEvent MouseUp(Me, e)
        End Sub

        Protected Overridable Sub OnMouseEnter(e As EventArgs)
            RaiseEvent MouseEnter(Me, e)
        End Sub

        Protected Overridable Sub OnMouseLeave(e As EventArgs)
            RaiseEvent MouseLeave(Me, e)
        End Sub

        Friend Sub DoMouseDown(e As MouseEventArgs)
            OnMouseDown(e)
        End Sub

        Friend Sub DoMouseUp(e As MouseEventArgs)
            OnMouseUp(e)
        End Sub

        Friend Sub DoMouseEnter()
            OnMouseEnter(EventArgs.Empty)
        End Sub

        Friend Sub DoMouseLeave()
            OnMouseLeave(EventArgs.Empty)
        End Sub
#End Region
    End Class

    ''' <summary>
    ''' Children of an element: adding sets the child's Parent (taking it from a former parent), removing clears it.
    ''' </summary>
    Public Class RadElementCollection
        Inherits Collection(Of RadElement)

        Private ReadOnly _Owner As RadElement

        Public Sub New(poOwner As RadElement)
            _Owner = poOwner
        End Sub

        Public ReadOnly Property Owner As RadElement
            Get
                Return _Owner
            End Get
        End Property

        Protected Overrides Sub InsertItem(index As Integer, item As RadElement)
            If item.Parent IsNot Nothing Then item.Parent.Children.Remove(item)
            MyBase.InsertItem(Math.Min(index, Count), item)
            item.SetParent(_Owner)
            _Owner.NotifyChildrenChanged()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Me(index).SetParent(Nothing)
            MyBase.RemoveItem(index)
            _Owner.NotifyChildrenChanged()
        End Sub

        Protected Overrides Sub ClearItems()
            For Each loItem As RadElement In Me
                loItem.SetParent(Nothing)
            Next
            MyBase.ClearItems()
            _Owner.NotifyChildrenChanged()
        End Sub
    End Class

    ''' <summary>
    ''' Items of a control or element (menu items, drop-down items). With an Owner, every item is also one of the
    ''' Owner's children. ItemsChanged tells the owning control to refresh what it shows.
    ''' </summary>
    Public Class RadItemOwnerCollection
        Inherits Collection(Of RadItem)

        Public Event ItemsChanged As EventHandler

        Public Sub New()
        End Sub

        Public Sub New(poOwner As RadElement)
            Owner = poOwner
        End Sub

        Public Property Owner As RadElement

        Public Sub AddRange(ParamArray paItems As RadItem())
            For Each loItem As RadItem In paItems
                Add(loItem)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As RadItem)
            MyBase.InsertItem(index, item)
            If Owner IsNot Nothing Then Owner.Children.Add(item)
            RaiseEvent ItemsChanged(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            If Owner IsNot Nothing Then Owner.Children.Remove(Me(index))
            MyBase.RemoveItem(index)
            RaiseEvent ItemsChanged(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub ClearItems()
            If Owner IsNot Nothing Then
                For Each loItem As RadItem In Me
                    Owner.Children.Remove(loItem)
                Next
            End If
            MyBase.ClearItems()
            RaiseEvent ItemsChanged(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>
    ''' An element with colours, font, text and image. Font and ForeColor, when not set, come from the nearest
    ''' visual parent, else from the owning control.
    ''' </summary>
    Public Class VisualElement
        Inherits RadElement

        Public Shared ReadOnly BackColorProperty As RadProperty = RegisterProperty("BackColor", GetType(Color), GetType(VisualElement), Color.Empty)
        Public Shared ReadOnly ForeColorProperty As RadProperty = RegisterProperty("ForeColor", GetType(Color), GetType(VisualElement), Color.Empty)
        Public Shared ReadOnly FontProperty As RadProperty = RegisterProperty("Font", GetType(Font), GetType(VisualElement), Nothing)
        Public Shared ReadOnly TextProperty As RadProperty = RegisterProperty("Text", GetType(String), GetType(VisualElement), "")
        Public Shared ReadOnly TextAlignmentProperty As RadProperty = RegisterProperty("TextAlignment", GetType(ContentAlignment), GetType(VisualElement), ContentAlignment.MiddleLeft)
        Public Shared ReadOnly ImageProperty As RadProperty = RegisterProperty("Image", GetType(Image), GetType(VisualElement), Nothing)
        Public Shared ReadOnly ImageIndexProperty As RadProperty = RegisterProperty("ImageIndex", GetType(Integer), GetType(VisualElement), -1)
        Public Shared ReadOnly ImageKeyProperty As RadProperty = RegisterProperty("ImageKey", GetType(String), GetType(VisualElement), "")

        Protected Overrides Function GetDefaultValue(poProperty As RadProperty) As Object
            If poProperty IsNot FontProperty AndAlso poProperty IsNot ForeColorProperty Then Return MyBase.GetDefaultValue(poProperty)
            Dim loAncestor As RadElement = Parent
            Do While loAncestor IsNot Nothing AndAlso Not TypeOf loAncestor Is VisualElement
                loAncestor = loAncestor.Parent
            Loop
            If loAncestor IsNot Nothing Then Return loAncestor.GetValue(poProperty)
            Dim loControl As Control = If(ElementTree Is Nothing, Nothing, ElementTree.Control)
            If poProperty Is FontProperty Then Return If(loControl Is Nothing, Control.DefaultFont, loControl.Font)
            Return If(loControl Is Nothing, SystemColors.ControlText, loControl.ForeColor)
        End Function

        Public Property BackColor As Color
            Get
                Return GetValue(BackColorProperty)
            End Get
            Set(value As Color)
                SetValue(BackColorProperty, value)
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return GetValue(ForeColorProperty)
            End Get
            Set(value As Color)
                SetValue(ForeColorProperty, value)
            End Set
        End Property

        ''' <summary>Setting Nothing returns to the inherited font.</summary>
        Public Property Font As Font
            Get
                Return GetValue(FontProperty)
            End Get
            Set(value As Font)
                If value Is Nothing Then ResetValue(FontProperty) Else SetValue(FontProperty, value)
            End Set
        End Property

        Public Property Text As String
            Get
                Return GetValue(TextProperty)
            End Get
            Set(value As String)
                SetValue(TextProperty, If(value, ""))
            End Set
        End Property

        Public Property TextAlignment As ContentAlignment
            Get
                Return GetValue(TextAlignmentProperty)
            End Get
            Set(value As ContentAlignment)
                SetValue(TextAlignmentProperty, value)
            End Set
        End Property

        Public Property Image As Image
            Get
                Return GetValue(ImageProperty)
            End Get
            Set(value As Image)
                SetValue(ImageProperty, value)
            End Set
        End Property

        ''' <summary>Shown by the owning tree while the mouse rests on the item.</summary>
        Public Property ToolTipText As String

#Region "Painting helpers"
        ''' <summary>Text size for an available width (wrapping when plWrap).</summary>
        Protected Function MeasureText(pnAvailableWidth As Single, plWrap As Boolean) As SizeF
            If String.IsNullOrEmpty(Text) Then Return SizeF.Empty
            Dim liWidth As Integer = If(plWrap AndAlso pnAvailableWidth > 0, CInt(pnAvailableWidth), Integer.MaxValue)
            Return TextRenderer.MeasureText(Text, Font, New Drawing.Size(liWidth, Integer.MaxValue), GetTextFlags(ContentAlignment.TopLeft, plWrap))
        End Function

        ''' <summary>Draws Text in poArea by TextAlignment, grey when the element or its control is disabled.</summary>
        Protected Sub PaintText(g As Graphics, poArea As Rectangle, plWrap As Boolean)
            If String.IsNullOrEmpty(Text) Then Return
            TextRenderer.DrawText(g, Text, Font, poArea, If(IsEnabledInTree(), ForeColor, SystemColors.GrayText), GetTextFlags(TextAlignment, plWrap))
        End Sub

        Protected Shared Function GetTextFlags(peAlignment As ContentAlignment, plWrap As Boolean) As TextFormatFlags
            Dim leFlags As TextFormatFlags = If(plWrap, TextFormatFlags.WordBreak, TextFormatFlags.SingleLine Or TextFormatFlags.EndEllipsis)
            If (peAlignment And (ContentAlignment.TopCenter Or ContentAlignment.MiddleCenter Or ContentAlignment.BottomCenter)) <> 0 Then leFlags = leFlags Or TextFormatFlags.HorizontalCenter
            If (peAlignment And (ContentAlignment.TopRight Or ContentAlignment.MiddleRight Or ContentAlignment.BottomRight)) <> 0 Then leFlags = leFlags Or TextFormatFlags.Right
            If (peAlignment And (ContentAlignment.MiddleLeft Or ContentAlignment.MiddleCenter Or ContentAlignment.MiddleRight)) <> 0 Then leFlags = leFlags Or TextFormatFlags.VerticalCenter
            If (peAlignment And (ContentAlignment.BottomLeft Or ContentAlignment.BottomCenter Or ContentAlignment.BottomRight)) <> 0 Then leFlags = leFlags Or TextFormatFlags.Bottom
            Return leFlags
        End Function

        ''' <summary>A rectangle of poSize placed in poArea by peAlignment.</summary>
        Protected Shared Function AlignRectangle(poSize As SizeF, poArea As RectangleF, peAlignment As ContentAlignment) As RectangleF
            Dim lnX As Single = poArea.X, lnY As Single = poArea.Y
            If (peAlignment And (ContentAlignment.TopCenter Or ContentAlignment.MiddleCenter Or ContentAlignment.BottomCenter)) <> 0 Then lnX += (poArea.Width - poSize.Width) / 2
            If (peAlignment And (ContentAlignment.TopRight Or ContentAlignment.MiddleRight Or ContentAlignment.BottomRight)) <> 0 Then lnX += poArea.Width - poSize.Width
            If (peAlignment And (ContentAlignment.MiddleLeft Or ContentAlignment.MiddleCenter Or ContentAlignment.MiddleRight)) <> 0 Then lnY += (poArea.Height - poSize.Height) / 2
            If (peAlignment And (ContentAlignment.BottomLeft Or ContentAlignment.BottomCenter Or ContentAlignment.BottomRight)) <> 0 Then lnY += poArea.Height - poSize.Height
            Return New RectangleF(lnX, lnY, poSize.Width, poSize.Height)
        End Function
#End Region
    End Class

    Public Class RadComponentElement
        Inherits VisualElement
    End Class

    ''' <summary>An element the user acts on: the tree routes clicks and mouse events to the deepest item hit.</summary>
    Public Class RadItem
        Inherits RadComponentElement

        Public Property UseDefaultDisabledPaint As Boolean
        Public Property AccessibleName As String
        Public Property AccessibleDescription As String
    End Class

    ''' <summary>The root element of a RadElementTree; it covers the control's client area.</summary>
    Public Class RootRadElement
        Inherits RadItem

        ''' <summary>Kept for the designer code; forms take their outline from ShapedForm.Shape.</summary>
        Public Property ApplyShapeToControl As Boolean
    End Class

    ''' <summary>
    ''' An element that shows a WinForms control: each layout pass of the owning tree puts the control into the
    ''' tree's control, on the element's bounds, visible while the element and its parents are.
    ''' </summary>
    Public Class RadHostItem
        Inherits RadItem

        Private ReadOnly _HostedControl As Control

        Public Sub New(poControl As Control)
            _HostedControl = poControl
        End Sub

        Public ReadOnly Property HostedControl As Control
            Get
                Return _HostedControl
            End Get
        End Property

        Protected Overrides Function MeasureOverride(availableSize As SizeF) As SizeF
            Dim loPreferred As Drawing.Size = _HostedControl.GetPreferredSize(Drawing.Size.Empty)
            Return New SizeF(Math.Min(loPreferred.Width, availableSize.Width), loPreferred.Height)
        End Function
    End Class

End Namespace
