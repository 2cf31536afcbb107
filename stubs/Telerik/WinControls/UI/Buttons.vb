' Stand-in for the buttons and toggles of the third-party WinForms UI library that R_FrontEnd is built on
' (namespace Telerik.WinControls.UI): painted button elements (fill, image and text, border) shown by RadControls.
Imports System.ComponentModel
Imports Telerik.WinControls.Enumerations
Imports Telerik.WinControls.Primitives

Namespace Telerik.WinControls.UI

    ''' <summary>Base of the clickable items (buttons, menu items); text and image properties come from its bases.</summary>
    Public Class RadButtonItem
        Inherits LightVisualElement

        Public Property DisplayStyle As DisplayStyle = DisplayStyle.ImageAndText
    End Class

    ''' <summary>
    ''' A painted button: children are the fill (0), the layout panel with image and text (1) and the border (2).
    ''' The border covers the whole element, so a click anywhere on it reaches the button itself.
    ''' </summary>
    Public Class RadButtonElement
        Inherits RadButtonItem

        Private _Fill As FillPrimitive
        Private _Layout As ImageAndTextLayoutPanel
        Private _ImagePrimitive As ImagePrimitive
        Private _Border As BorderPrimitive

        Protected Overrides Sub CreateChildElements()
            _Fill = New FillPrimitive()
            _Fill.SetDefaultValueOverride(BackColorProperty, SystemColors.Control)
            _ImagePrimitive = New ImagePrimitive()
            _ImagePrimitive.BindProperty(ImageProperty, Me, ImageProperty, PropertyBindingOptions.OneWay)
            Dim loText As New ButtonTextPrimitive()
            loText.BindProperty(TextProperty, Me, TextProperty, PropertyBindingOptions.OneWay)
            _Layout = New ButtonLayoutPanel()
            _Layout.Children.Add(_ImagePrimitive)
            _Layout.Children.Add(loText)
            _Border = New BorderPrimitive()
            Children.Add(_Fill)
            Children.Add(_Layout)
            Children.Add(_Border)
            SetDefaultValueOverride(TextAlignmentProperty, ContentAlignment.MiddleCenter)
            SetDefaultValueOverride(ImageAlignmentProperty, ContentAlignment.MiddleCenter)
        End Sub

        Public ReadOnly Property ButtonFillElement As FillPrimitive
            Get
                Return _Fill
            End Get
        End Property

        Public ReadOnly Property ImagePrimitive As ImagePrimitive
            Get
                Return _ImagePrimitive
            End Get
        End Property

        Public ReadOnly Property LayoutPanel As ImageAndTextLayoutPanel
            Get
                Return _Layout
            End Get
        End Property

        Protected ReadOnly Property BorderElement As BorderPrimitive
            Get
                Return _Border
            End Get
        End Property

        Public Property ShowBorder As Boolean
            Get
                Return _Border.ShouldPaint
            End Get
            Set(value As Boolean)
                _Border.ShouldPaint = value
                Invalidate()
            End Set
        End Property

        Public Property CanFocus As Boolean = True

        ''' <summary>The children paint the button.</summary>
        Protected Overrides Sub PaintElement(g As Graphics)
        End Sub

        ''' <summary>TextAlignment places the image-and-text group inside the button.</summary>
        Protected Overrides Sub OnPropertyChanged(e As RadPropertyChangedEventArgs)
            If e.Property Is TextAlignmentProperty Then _Layout.Alignment = CType(e.NewValue, ContentAlignment)
            MyBase.OnPropertyChanged(e)
        End Sub
    End Class

    ''' <summary>The text part of a button; wraps when the button's TextWrap is set.</summary>
    Friend Class ButtonTextPrimitive
        Inherits TextPrimitive

        Private ReadOnly Property Wrap As Boolean
            Get
                Dim loOwner As LightVisualElement = TryCast(If(Parent Is Nothing, Nothing, Parent.Parent), LightVisualElement)
                Return loOwner IsNot Nothing AndAlso loOwner.TextWrap
            End Get
        End Property

        Protected Overrides Function MeasureOverride(availableSize As SizeF) As SizeF
            Return MeasureText(availableSize.Width, Wrap)
        End Function

        Protected Overrides Sub PaintElement(g As Graphics)
            PaintText(g, Bounds, Wrap)
        End Sub
    End Class

    ''' <summary>Places a button's image (child 0) and text (child 1) by the button's TextImageRelation.</summary>
    Friend Class ButtonLayoutPanel
        Inherits ImageAndTextLayoutPanel

        Private Function Owner() As LightVisualElement
            Return TryCast(Parent, LightVisualElement)
        End Function

        Private Function Relation() As TextImageRelation
            Return If(Owner() Is Nothing, TextImageRelation.Overlay, Owner().TextImageRelation)
        End Function

        Private Function Combine(poImage As SizeF, poText As SizeF) As SizeF
            Select Case Relation()
                Case TextImageRelation.ImageBeforeText, TextImageRelation.TextBeforeImage
                    Return New SizeF(poImage.Width + poText.Width, Math.Max(poImage.Height, poText.Height))
                Case TextImageRelation.ImageAboveText, TextImageRelation.TextAboveImage
                    Return New SizeF(Math.Max(poImage.Width, poText.Width), poImage.Height + poText.Height)
            End Select
            Return New SizeF(Math.Max(poImage.Width, poText.Width), Math.Max(poImage.Height, poText.Height))
        End Function

        Protected Overrides Function MeasureOverride(availableSize As SizeF) As SizeF
            Children(0).Measure(availableSize)
            Dim lnWidth As Single = availableSize.Width
            If Relation() = TextImageRelation.ImageBeforeText OrElse Relation() = TextImageRelation.TextBeforeImage Then lnWidth = Math.Max(0, lnWidth - Children(0).DesiredSize.Width)
            Children(1).Measure(New SizeF(lnWidth, availableSize.Height))
            Return Combine(Children(0).DesiredSize, Children(1).DesiredSize)
        End Function

        Protected Overrides Sub ArrangeChildren(poClient As RectangleF)
            Dim loImage As SizeF = Children(0).DesiredSize, loText As SizeF = Children(1).DesiredSize
            Dim loGroupSize As SizeF = Combine(loImage, loText)
            Dim loGroup As RectangleF = AlignRectangle(New SizeF(Math.Min(loGroupSize.Width, poClient.Width), Math.Min(loGroupSize.Height, poClient.Height)), poClient, Alignment)
            Select Case Relation()
                Case TextImageRelation.ImageBeforeText
                    Children(0).Arrange(New RectangleF(loGroup.X, loGroup.Y, loImage.Width, loGroup.Height))
                    Children(1).Arrange(New RectangleF(loGroup.X + loImage.Width, loGroup.Y, loGroup.Width - loImage.Width, loGroup.Height))
                Case TextImageRelation.TextBeforeImage
                    Children(1).Arrange(New RectangleF(loGroup.X, loGroup.Y, loGroup.Width - loImage.Width, loGroup.Height))
                    Children(0).Arrange(New RectangleF(loGroup.Right - loImage.Width, loGroup.Y, loImage.Width, loGroup.Height))
                Case TextImageRelation.ImageAboveText
                    Children(0).Arrange(New RectangleF(loGroup.X, loGroup.Y, loGroup.Width, loImage.Height))
                    Children(1).Arrange(New RectangleF(loGroup.X, loGroup.Y + loImage.Height, loGroup.Width, loGroup.Height - loImage.Height))
                Case TextImageRelation.TextAboveImage
                    Children(1).Arrange(New RectangleF(loGroup.X, loGroup.Y, loGroup.Width, loGroup.Height - loImage.Height))
                    Children(0).Arrange(New RectangleF(loGroup.X, loGroup.Bottom - loImage.Height, loGroup.Width, loImage.Height))
                Case Else
                    Dim leImageAlignment As ContentAlignment = If(Owner() Is Nothing, ContentAlignment.MiddleCenter, Owner().ImageAlignment)
                    Children(0).Arrange(AlignRectangle(loImage, poClient, leImageAlignment))
                    Children(1).Arrange(loGroup)
            End Select
        End Sub
    End Class

    ''' <summary>The text part of a drop-down button.</summary>
    Public Class ActionButtonElement
        Inherits RadButtonElement
    End Class

    ''' <summary>Data of a toggle change that handlers may cancel.</summary>
    Public Class StateChangingEventArgs
        Inherits CancelEventArgs

        Public Sub New(peOldValue As ToggleState, peNewValue As ToggleState)
            OldValue = peOldValue
            NewValue = peNewValue
        End Sub

        Public ReadOnly Property OldValue As ToggleState
        Public ReadOnly Property NewValue As ToggleState
    End Class

    Public Delegate Sub StateChangingEventHandler(sender As Object, args As StateChangingEventArgs)

    ''' <summary>A button that keeps a ToggleState; a click turns it On or Off. The fill darkens while it is On.</summary>
    Public Class RadToggleButtonElement
        Inherits RadButtonElement

        Private _ToggleState As ToggleState

        Public Event ToggleStateChanging As StateChangingEventHandler
        Public Event ToggleStateChanged As StateChangedEventHandler

        ''' <summary>Setting raises ToggleStateChanging (which may cancel) and then ToggleStateChanged.</summary>
        Public Property ToggleState As ToggleState
            Get
                Return _ToggleState
            End Get
            Set(value As ToggleState)
                If value = _ToggleState Then Return
                Dim loArgs As New StateChangingEventArgs(_ToggleState, value)
                RaiseEvent ToggleStateChanging(Me, loArgs)
                If loArgs.Cancel Then Return
                _ToggleState = value
                OnToggleStateChanged()
                RaiseEvent ToggleStateChanged(Me, New StateChangedEventArgs(value))
            End Set
        End Property

        Protected Overridable Sub OnToggleStateChanged()
            ButtonFillElement.SetDefaultValueOverride(BackColorProperty, If(_ToggleState = ToggleState.On, SystemColors.ControlDark, SystemColors.Control))
        End Sub

        ''' <summary>The state a click moves to.</summary>
        Protected Overridable Function NextState() As ToggleState
            Return If(_ToggleState = ToggleState.On, ToggleState.Off, ToggleState.On)
        End Function

        Protected Overrides Sub OnClick(e As EventArgs)
            ' A click here only switches between On and Off. The library's IsThreeState option,
            ' which lets a click reach Indeterminate, has no counterpart in this stub.
            ToggleState = NextState()
            MyBase.OnClick(e)
        End Sub
    End Class

    ''' <summary>A check box: a check mark at the left and the text after it; no fill or border.</summary>
    Public Class RadCheckBoxElement
        Inherits RadToggleButtonElement

        Protected Overrides Sub CreateChildElements()
            MyBase.CreateChildElements()
            ButtonFillElement.ShouldPaint = False
            BorderElement.ShouldPaint = False
            Padding = New System.Windows.Forms.Padding(18, 0, 0, 0)
            SetDefaultValueOverride(TextAlignmentProperty, ContentAlignment.MiddleLeft)
        End Sub

        Protected Overrides Sub OnToggleStateChanged()
            Invalidate()
        End Sub

        Protected Overrides Sub PaintElement(g As Graphics)
            MyBase.PaintElement(g)
            Dim loBox As New Rectangle(Bounds.X + 2, Bounds.Y + (Bounds.Height - 13) \ 2, 13, 13)
            PaintMark(g, loBox, If(IsEnabledInTree(), ButtonState.Normal, ButtonState.Inactive))
        End Sub

        Protected Overridable Sub PaintMark(g As Graphics, poBox As Rectangle, peState As ButtonState)
            Select Case ToggleState
                Case ToggleState.On
                    peState = peState Or ButtonState.Checked
                Case ToggleState.Indeterminate
                    ControlPaint.DrawMixedCheckBox(g, poBox, peState Or ButtonState.Checked)
                    Return
            End Select
            ControlPaint.DrawCheckBox(g, poBox, peState Or ButtonState.Flat)
        End Sub
    End Class

    ''' <summary>A radio button: a click only turns it On.</summary>
    Public Class RadRadioButtonElement
        Inherits RadCheckBoxElement

        Protected Overrides Function NextState() As ToggleState
            Return ToggleState.On
        End Function

        Protected Overrides Sub PaintMark(g As Graphics, poBox As Rectangle, peState As ButtonState)
            ControlPaint.DrawRadioButton(g, poBox, peState Or ButtonState.Flat Or If(ToggleState = ToggleState.On, ButtonState.Checked, ButtonState.Normal))
        End Sub
    End Class

    ''' <summary>
    ''' Base of the button controls: shows its ButtonElement over the whole client area. A click on the element
    ''' (mouse, Space, PerformClick, the form's Accept/CancelButton) raises the control's Click and hands
    ''' DialogResult to the form.
    ''' </summary>
    Public Class RadButtonBase
        Inherits RadControl
        Implements IButtonControl

        Private ReadOnly _ButtonElement As RadButtonElement
        Private _IsDefault As Boolean

        Public Sub New()
            SetStyle(ControlStyles.StandardClick Or ControlStyles.StandardDoubleClick, False)
            SetStyle(ControlStyles.Selectable, True)
            _ButtonElement = CreateButtonElement()
            RootElement.Children.Add(_ButtonElement)
            AddHandler _ButtonElement.Click, AddressOf ButtonElement_Click
        End Sub

        ''' <summary>Creates the element the control shows; called once from the constructor.</summary>
        Protected Overridable Function CreateButtonElement() As RadButtonElement
            Return New RadButtonElement()
        End Function

        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(110, 24)
            End Get
        End Property

        Public ReadOnly Property ButtonElement As RadButtonElement
            Get
                Return _ButtonElement
            End Get
        End Property

#Region "Look"
        Public Property Image As Image
            Get
                Return _ButtonElement.Image
            End Get
            Set(value As Image)
                _ButtonElement.Image = value
            End Set
        End Property

        Public Property ImageAlignment As ContentAlignment
            Get
                Return _ButtonElement.ImageAlignment
            End Get
            Set(value As ContentAlignment)
                _ButtonElement.ImageAlignment = value
            End Set
        End Property

        Public Property TextImageRelation As TextImageRelation
            Get
                Return _ButtonElement.TextImageRelation
            End Get
            Set(value As TextImageRelation)
                _ButtonElement.TextImageRelation = value
            End Set
        End Property

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            _ButtonElement.Text = Text
            MyBase.OnTextChanged(e)
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If Focused AndAlso ShowFocusCues Then ControlPaint.DrawFocusRectangle(e.Graphics, Rectangle.Inflate(ClientRectangle, -3, -3))
            If _IsDefault Then ControlPaint.DrawBorder(e.Graphics, ClientRectangle, SystemColors.Highlight, ButtonBorderStyle.Solid)
        End Sub

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnLostFocus(e As EventArgs)
            MyBase.OnLostFocus(e)
            Invalidate()
        End Sub
#End Region

#Region "Click"
        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            If e.Button = MouseButtons.Left AndAlso CanSelect Then Focus()
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
            MyBase.OnKeyUp(e)
            If e.KeyCode = Keys.Space AndAlso Not e.Handled Then PerformClick()
        End Sub

        Private Sub ButtonElement_Click(sender As Object, e As EventArgs)
            OnClick(e)
            Dim loForm As Form = FindForm()
            If DialogResult <> DialogResult.None AndAlso loForm IsNot Nothing Then loForm.DialogResult = DialogResult
        End Sub

        ''' <summary>Clicks the button element as the mouse would (nothing when the control is disabled).</summary>
        Public Sub PerformClick() Implements IButtonControl.PerformClick
            If Enabled AndAlso Visible Then _ButtonElement.PerformClick()
        End Sub

        Public Property DialogResult As DialogResult Implements IButtonControl.DialogResult

        Public Sub NotifyDefault(value As Boolean) Implements IButtonControl.NotifyDefault
            _IsDefault = value
            Invalidate()
        End Sub
#End Region
    End Class

    Public Class RadButton
        Inherits RadButtonBase
    End Class

    ''' <summary>A button that stays pressed (On) until clicked again.</summary>
    Public Class RadToggleButton
        Inherits RadButtonBase

        Public Event ToggleStateChanged As StateChangedEventHandler

        Public Sub New()
            AddHandler ToggleElement.ToggleStateChanging, Sub(s, e) OnToggleStateChanging(e)
            AddHandler ToggleElement.ToggleStateChanged, Sub(s, e) OnToggleStateChanged(e)
        End Sub

        Protected Overrides Function CreateButtonElement() As RadButtonElement
            Return New RadToggleButtonElement()
        End Function

        Private ReadOnly Property ToggleElement As RadToggleButtonElement
            Get
                Return DirectCast(ButtonElement, RadToggleButtonElement)
            End Get
        End Property

        Public Property ToggleState As ToggleState
            Get
                Return ToggleElement.ToggleState
            End Get
            Set(value As ToggleState)
                ToggleElement.ToggleState = value
            End Set
        End Property

        ''' <summary>Called before the state changes; setting e.Cancel keeps the old state.</summary>
        Protected Overridable Sub OnToggleStateChanging(e As StateChangingEventArgs)
        End Sub

        Protected Overridable Sub OnToggleStateChanged(e As StateChangedEventArgs)
            RaiseEvent ToggleStateChanged(Me, e)
            Invalidate()
        End Sub
    End Class

    ''' <summary>Data of a check change that handlers may cancel.</summary>
    Public Class CheckStateChangingEventArgs
        Inherits CancelEventArgs

        Public Sub New(peOldValue As CheckState, peNewValue As CheckState)
            OldValue = peOldValue
            NewValue = peNewValue
        End Sub

        Public ReadOnly Property OldValue As CheckState
        Public ReadOnly Property NewValue As CheckState
    End Class

    Public Delegate Sub CheckStateChangingEventHandler(sender As Object, args As CheckStateChangingEventArgs)

    ''' <summary>A check box; CheckState mirrors ToggleState (Off/Unchecked, On/Checked, Indeterminate).</summary>
    Public Class RadCheckBox
        Inherits RadToggleButton

        Public Event CheckStateChanging As CheckStateChangingEventHandler
        Public Event CheckStateChanged As EventHandler

        Protected Overrides Function CreateButtonElement() As RadButtonElement
            Return New RadCheckBoxElement()
        End Function

        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(100, 18)
            End Get
        End Property

        Public Property AllowShowFocusCues As Boolean

        Protected Overrides ReadOnly Property ShowFocusCues As Boolean
            Get
                Return AllowShowFocusCues
            End Get
        End Property

        Public Property Checked As Boolean
            Get
                Return ToggleState = ToggleState.On
            End Get
            Set(value As Boolean)
                ToggleState = If(value, ToggleState.On, ToggleState.Off)
            End Set
        End Property

        Protected Overrides Sub OnToggleStateChanging(e As StateChangingEventArgs)
            MyBase.OnToggleStateChanging(e)
            Dim loArgs As New CheckStateChangingEventArgs(CType(e.OldValue, CheckState), CType(e.NewValue, CheckState)) With {.Cancel = e.Cancel}
            RaiseEvent CheckStateChanging(Me, loArgs)
            e.Cancel = loArgs.Cancel
        End Sub

        Protected Overrides Sub OnToggleStateChanged(e As StateChangedEventArgs)
            MyBase.OnToggleStateChanged(e)
            RaiseEvent CheckStateChanged(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>A radio button; turning it On turns Off the other radio buttons of the same parent control.</summary>
    Public Class RadRadioButton
        Inherits RadToggleButton

        Protected Overrides Function CreateButtonElement() As RadButtonElement
            Return New RadRadioButtonElement()
        End Function

        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(110, 18)
            End Get
        End Property

        Protected Overrides Sub OnToggleStateChanged(e As StateChangedEventArgs)
            If e.ToggleState = ToggleState.On AndAlso Parent IsNot Nothing Then
                For Each loSibling As RadRadioButton In Parent.Controls.OfType(Of RadRadioButton)().ToArray()
                    If loSibling IsNot Me Then loSibling.ToggleState = ToggleState.Off
                Next
            End If
            MyBase.OnToggleStateChanged(e)
        End Sub
    End Class

End Namespace
