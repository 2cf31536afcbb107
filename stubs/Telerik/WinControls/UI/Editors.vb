' Stand-in for the text editors of the third-party WinForms UI library that R_FrontEnd is built on
' (namespace Telerik.WinControls.UI): a WinForms TextBox carried by a RadTextBoxItem element, the text box element
' (fill, text box, border), the editor controls that show it, and the spin editor.
Imports System.ComponentModel
Imports System.Globalization
Imports Telerik.WinControls.Layouts
Imports Telerik.WinControls.Primitives

Namespace Telerik.WinControls.UI

    ''' <summary>The WinForms TextBox every text editor shows.</summary>
    Public Class HostedTextBoxBase
        Inherits TextBox

        Public Sub New()
            BorderStyle = BorderStyle.None
        End Sub
    End Class

    ''' <summary>
    ''' Carries a HostedTextBoxBase. Every change of the box's text (typed or set) raises TextChanging first;
    ''' a cancelled change puts the old text back. The accepted text is the element's Text and raises TextChanged.
    ''' </summary>
    Public Class RadTextBoxItem
        Inherits RadHostItem

        Private _Reverting As Boolean

        Public Event TextChanging As TextChangingEventHandler
        Public Event TextChanged As EventHandler
        Public Event KeyDown As KeyEventHandler
        Public Event KeyPress As KeyPressEventHandler
        Public Event KeyUp As KeyEventHandler
        Public Event LostFocus As EventHandler

        Public Sub New()
            MyBase.New(New HostedTextBoxBase())
            StretchVertically = False
            Dim loBox As HostedTextBoxBase = TextBoxControl
            AddHandler loBox.TextChanged, AddressOf TextBox_TextChanged
            AddHandler loBox.KeyDown, Sub(s, e) RaiseEvent KeyDown(Me, e)
            AddHandler loBox.KeyPress, Sub(s, e) RaiseEvent KeyPress(Me, e)
            AddHandler loBox.KeyUp, Sub(s, e) RaiseEvent KeyUp(Me, e)
            AddHandler loBox.LostFocus, Sub(s, e) RaiseEvent LostFocus(Me, e)
            AddHandler loBox.Click, Sub(s, e) PerformClick()
        End Sub

        Public ReadOnly Property TextBoxControl As HostedTextBoxBase
            Get
                Return DirectCast(HostedControl, HostedTextBoxBase)
            End Get
        End Property

        Private Sub TextBox_TextChanged(sender As Object, e As EventArgs)
            If _Reverting Then Return
            Dim lcOld As String = Text, lcNew As String = TextBoxControl.Text
            If lcOld = lcNew Then Return
            Dim loArgs As New TextChangingEventArgs(lcOld, lcNew)
            OnTextChanging(loArgs)
            If loArgs.Cancel Then
                Dim liCaret As Integer = Math.Max(0, TextBoxControl.SelectionStart - (lcNew.Length - lcOld.Length))
                _Reverting = True
                TextBoxControl.Text = lcOld
                TextBoxControl.SelectionStart = Math.Min(liCaret, lcOld.Length)
                _Reverting = False
                Return
            End If
            SetValue(TextProperty, lcNew)
        End Sub

        Protected Overridable Sub OnTextChanging(e As TextChangingEventArgs)
            RaiseEvent TextChanging(Me, e)
        End Sub

        ''' <summary>Puts Text, colours and font onto the box.</summary>
        Protected Overrides Sub OnPropertyChanged(e As RadPropertyChangedEventArgs)
            If e.Property Is TextProperty Then
                Dim lcText As String = If(CStr(e.NewValue), "")
                If TextBoxControl.Text <> lcText Then
                    _Reverting = True
                    TextBoxControl.Text = lcText
                    _Reverting = False
                End If
            ElseIf e.Property Is BackColorProperty Then
                TextBoxControl.BackColor = If(BackColor.IsEmpty OrElse BackColor.A = 0, SystemColors.Window, BackColor)
            ElseIf e.Property Is ForeColorProperty Then
                TextBoxControl.ForeColor = ForeColor
            ElseIf e.Property Is FontProperty Then
                TextBoxControl.Font = Font
            End If
            MyBase.OnPropertyChanged(e)
            If e.Property Is TextProperty Then RaiseEvent TextChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>Changes the text as typing would (TextChanging may refuse it).</summary>
        Public Shadows Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(value As String)
                TextBoxControl.Text = If(value, "")
            End Set
        End Property

        ''' <summary>Kept as set; the box is placed by the element's layout.</summary>
        Public Property Alignment As ContentAlignment = ContentAlignment.MiddleLeft

        Public Property MaxLength As Integer
            Get
                Return TextBoxControl.MaxLength
            End Get
            Set(value As Integer)
                TextBoxControl.MaxLength = value
            End Set
        End Property

        Public Property Multiline As Boolean
            Get
                Return TextBoxControl.Multiline
            End Get
            Set(value As Boolean)
                TextBoxControl.Multiline = value
                StretchVertically = value
                InvalidateMeasure()
            End Set
        End Property

        Public Property [ReadOnly] As Boolean
            Get
                Return TextBoxControl.ReadOnly
            End Get
            Set(value As Boolean)
                TextBoxControl.ReadOnly = value
            End Set
        End Property

        Public Property PasswordChar As Char
            Get
                Return TextBoxControl.PasswordChar
            End Get
            Set(value As Char)
                TextBoxControl.PasswordChar = value
            End Set
        End Property

        Public Property SelectionStart As Integer
            Get
                Return TextBoxControl.SelectionStart
            End Get
            Set(value As Integer)
                TextBoxControl.SelectionStart = value
            End Set
        End Property

        Public Sub SelectAll()
            TextBoxControl.SelectAll()
        End Sub

        Protected Overrides Sub DisposeManagedResources()
            TextBoxControl.Dispose()
            MyBase.DisposeManagedResources()
        End Sub
    End Class

    ''' <summary>
    ''' A text box element: fill (child 0), the RadTextBoxItem (child 1) and border (child 2). Its Text is the item's
    ''' text, so the item may be moved elsewhere in the element tree and still show it.
    ''' </summary>
    Public Class RadTextBoxElement
        Inherits LightVisualElement

        Private _Fill As FillPrimitive
        Private _TextBoxItem As RadTextBoxItem
        Private _Border As BorderPrimitive

        Protected Overrides Sub CreateChildElements()
            _Fill = New FillPrimitive() With {.GradientStyle = GradientStyles.Solid}
            _Fill.SetDefaultValueOverride(BackColorProperty, SystemColors.Window)
            _TextBoxItem = New RadTextBoxItem()
            _TextBoxItem.BindProperty(TextProperty, Me, TextProperty, PropertyBindingOptions.TwoWay)
            _Border = New BorderPrimitive()
            Children.Add(_Fill)
            Children.Add(_TextBoxItem)
            Children.Add(_Border)
            Padding = New System.Windows.Forms.Padding(3, 2, 2, 2)
            DrawFill = False
        End Sub

        Public ReadOnly Property Fill As FillPrimitive
            Get
                Return _Fill
            End Get
        End Property

        Public ReadOnly Property Border As BorderPrimitive
            Get
                Return _Border
            End Get
        End Property

        Public ReadOnly Property TextBoxItem As RadTextBoxItem
            Get
                Return _TextBoxItem
            End Get
        End Property

        ''' <summary>The fill and border take the whole element; the rest keep the padding.</summary>
        Protected Overrides Sub ArrangeChildren(poClient As RectangleF)
            For Each loChild As RadElement In Children
                loChild.Arrange(If(loChild Is _Fill OrElse loChild Is _Border, CType(Bounds, RectangleF), poClient))
            Next
        End Sub

        ''' <summary>Text is painted by the text box, not by the element.</summary>
        Protected Overrides Sub PaintElement(g As Graphics)
        End Sub
    End Class

    ''' <summary>A text box element used as an in-place editor.</summary>
    Public Class RadTextBoxEditorElement
        Inherits RadTextBoxElement
    End Class

    ''' <summary>
    ''' Base of the editor controls. Their focus is on a hosted child control (usually a text box): the control
    ''' hands focus on to it and reports the child's focus and key events as its own.
    ''' </summary>
    Public Class RadEditorControl
        Inherits RadControl

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            AddHandler e.Control.GotFocus, AddressOf Child_GotFocus
            AddHandler e.Control.LostFocus, AddressOf Child_LostFocus
            AddHandler e.Control.KeyDown, AddressOf Child_KeyDown
            AddHandler e.Control.KeyPress, AddressOf Child_KeyPress
            AddHandler e.Control.KeyUp, AddressOf Child_KeyUp
        End Sub

        Protected Overrides Sub OnControlRemoved(e As ControlEventArgs)
            RemoveHandler e.Control.GotFocus, AddressOf Child_GotFocus
            RemoveHandler e.Control.LostFocus, AddressOf Child_LostFocus
            RemoveHandler e.Control.KeyDown, AddressOf Child_KeyDown
            RemoveHandler e.Control.KeyPress, AddressOf Child_KeyPress
            RemoveHandler e.Control.KeyUp, AddressOf Child_KeyUp
            MyBase.OnControlRemoved(e)
        End Sub

        Private Function FocusTarget() As Control
            Return Controls.Cast(Of Control)().FirstOrDefault(Function(c) c.CanSelect)
        End Function

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            Dim loTarget As Control = FocusTarget()
            If loTarget Is Nothing Then MyBase.OnGotFocus(e) Else loTarget.Focus()
        End Sub

        Protected Overrides Sub OnLostFocus(e As EventArgs)
            If FocusTarget() Is Nothing Then MyBase.OnLostFocus(e)
        End Sub

        Private Sub Child_GotFocus(sender As Object, e As EventArgs)
            MyBase.OnGotFocus(e)
        End Sub

        Private Sub Child_LostFocus(sender As Object, e As EventArgs)
            MyBase.OnLostFocus(e)
        End Sub

        Private Sub Child_KeyDown(sender As Object, e As KeyEventArgs)
            OnKeyDown(e)
        End Sub

        Private Sub Child_KeyPress(sender As Object, e As KeyPressEventArgs)
            OnKeyPress(e)
        End Sub

        Private Sub Child_KeyUp(sender As Object, e As KeyEventArgs)
            OnKeyUp(e)
        End Sub
    End Class

    ''' <summary>A control that shows a text box element; Text is the text box's text.</summary>
    Public Class RadTextBoxBase
        Inherits RadEditorControl

        Private ReadOnly _TextBoxElement As RadTextBoxElement

        Public Event TextChanging As TextChangingEventHandler

        Public Sub New()
            _TextBoxElement = CreateTextBoxElement()
            RootElement.Children.Add(_TextBoxElement)
            AddHandler _TextBoxElement.TextBoxItem.TextChanging, Sub(s, e) RaiseEvent TextChanging(Me, e)
            AddHandler _TextBoxElement.TextBoxItem.TextChanged, Sub(s, e) OnTextChanged(e)
        End Sub

        Protected Overridable Function CreateTextBoxElement() As RadTextBoxElement
            Return New RadTextBoxElement()
        End Function

        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(100, 20)
            End Get
        End Property

        Public ReadOnly Property TextBoxElement As RadTextBoxElement
            Get
                Return _TextBoxElement
            End Get
        End Property

        Public Overrides Property Text As String
            Get
                Return _TextBoxElement.TextBoxItem.Text
            End Get
            Set(value As String)
                _TextBoxElement.TextBoxItem.Text = value
            End Set
        End Property

        Public Property Multiline As Boolean
            Get
                Return _TextBoxElement.TextBoxItem.Multiline
            End Get
            Set(value As Boolean)
                _TextBoxElement.TextBoxItem.Multiline = value
            End Set
        End Property

        Public Property AcceptsReturn As Boolean
            Get
                Return _TextBoxElement.TextBoxItem.TextBoxControl.AcceptsReturn
            End Get
            Set(value As Boolean)
                _TextBoxElement.TextBoxItem.TextBoxControl.AcceptsReturn = value
            End Set
        End Property

        Public Property PasswordChar As Char
            Get
                Return _TextBoxElement.TextBoxItem.PasswordChar
            End Get
            Set(value As Char)
                _TextBoxElement.TextBoxItem.PasswordChar = value
            End Set
        End Property

        Public Property MaxLength As Integer
            Get
                Return _TextBoxElement.TextBoxItem.MaxLength
            End Get
            Set(value As Integer)
                _TextBoxElement.TextBoxItem.MaxLength = value
            End Set
        End Property

        Public Property [ReadOnly] As Boolean
            Get
                Return _TextBoxElement.TextBoxItem.ReadOnly
            End Get
            Set(value As Boolean)
                If value = [ReadOnly] Then Return
                _TextBoxElement.TextBoxItem.ReadOnly = value
                OnReadOnlyChanged(EventArgs.Empty)
            End Set
        End Property

        ''' <summary>Called after ReadOnly changed.</summary>
        Protected Overridable Sub OnReadOnlyChanged(e As EventArgs)
        End Sub
    End Class

    Public Class RadTextBox
        Inherits RadTextBoxBase
    End Class

    ''' <summary>A text box for free text entry.</summary>
    Public Class RadAutoCompleteBox
        Inherits RadTextBoxBase
    End Class

    ''' <summary>
    ''' A number editor: a text box with up and down buttons. Typing is committed (parsed, limited to
    ''' 0..Maximum, formatted) on Enter and when the box loses focus; Up/Down keys, the buttons and the mouse
    ''' wheel step by 1.
    ''' </summary>
    Public Class RadSpinElement
        Inherits RadTextBoxElement

        Private _Value As Decimal
        Private _Maximum As Decimal = 100
        Private _DecimalPlaces As Integer
        Private _ThousandsSeparator As Boolean

        Public Event ValueChanged As EventHandler

        Protected Overrides Sub CreateChildElements()
            MyBase.CreateChildElements()
            Children.Remove(TextBoxItem)
            Dim loButtons As New DockLayoutPanel() With {.LastChildFill = False}
            For Each liStep As Integer In {1, -1}
                Dim loButton As New RadButtonElement() With {.Text = If(liStep > 0, "▲", "▼"), .MinSize = New Size(16, 0), .Font = New Font(SystemFonts.DefaultFont.FontFamily, 5)}
                DockLayoutPanel.SetDock(loButton, If(liStep > 0, Layouts.Dock.Top, Layouts.Dock.Bottom))
                AddHandler loButton.Click, Sub(s, e) PerformStep(liStep)
                loButtons.Children.Add(loButton)
            Next
            Dim loPanel As New DockLayoutPanel()
            DockLayoutPanel.SetDock(loButtons, Layouts.Dock.Right)
            loPanel.Children.Add(loButtons)
            loPanel.Children.Add(TextBoxItem)
            Children.Insert(1, loPanel)
            AddHandler TextBoxItem.KeyDown, AddressOf TextBox_KeyDown
            AddHandler TextBoxItem.LostFocus, Sub(s, e) CommitText()
            AddHandler TextBoxItem.TextBoxControl.MouseWheel, Sub(s, e) PerformStep(Math.Sign(e.Delta))
        End Sub

        Public Property Value As Decimal
            Get
                Return _Value
            End Get
            Set(value As Decimal)
                ' In this stub the lower bound is fixed at 0, while the library's spin element
                ' takes it from its Minimum property. A value outside 0..Maximum is clamped: -5
                ' with Maximum 100 stores 0, and 250 stores 100.
                value = Math.Max(0, Math.Min(_Maximum, value))
                Dim llChanged As Boolean = value <> _Value
                _Value = value
                ShowValue()
                If llChanged Then RaiseEvent ValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Maximum As Decimal
            Get
                Return _Maximum
            End Get
            Set(value As Decimal)
                _Maximum = value
                Me.Value = _Value
            End Set
        End Property

        Public Property DecimalPlaces As Integer
            Get
                Return _DecimalPlaces
            End Get
            Set(value As Integer)
                _DecimalPlaces = value
                ShowValue()
            End Set
        End Property

        Public Property ThousandsSeparator As Boolean
            Get
                Return _ThousandsSeparator
            End Get
            Set(value As Boolean)
                _ThousandsSeparator = value
                ShowValue()
            End Set
        End Property

        Private Sub ShowValue()
            TextBoxItem.Text = _Value.ToString(If(_ThousandsSeparator, "N", "F") & _DecimalPlaces, CultureInfo.CurrentCulture)
        End Sub

        ''' <summary>Takes the typed number as Value; text that is no number shows the value again.</summary>
        Public Sub CommitText()
            Dim lnValue As Decimal
            If Decimal.TryParse(TextBoxItem.Text, NumberStyles.Number, CultureInfo.CurrentCulture, lnValue) Then Value = lnValue Else ShowValue()
        End Sub

        Public Sub PerformStep(piDirection As Integer)
            CommitText()
            ' Each step here moves the value by exactly 1, whereas the library's spin element
            ' steps by its Step property.
            Value += piDirection
        End Sub

        Private Sub TextBox_KeyDown(sender As Object, e As KeyEventArgs)
            Select Case e.KeyCode
                Case Keys.Up, Keys.Down
                    PerformStep(If(e.KeyCode = Keys.Up, 1, -1))
                    e.Handled = True
                Case Keys.Enter
                    CommitText()
            End Select
        End Sub
    End Class

    ''' <summary>A control that shows a RadSpinElement.</summary>
    Public Class RadSpinEditor
        Inherits RadEditorControl

        Private ReadOnly _SpinElement As New RadSpinElement()

        Public Sub New()
            RootElement.Children.Add(_SpinElement)
            AddHandler _SpinElement.TextBoxItem.TextChanged, Sub(s, e) OnTextChanged(e)
            _SpinElement.Value = 0
        End Sub

        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(100, 20)
            End Get
        End Property

        Public ReadOnly Property SpinElement As RadSpinElement
            Get
                Return _SpinElement
            End Get
        End Property

        Public Overrides Property Font As Font
            Get
                Return MyBase.Font
            End Get
            Set(value As Font)
                MyBase.Font = value
            End Set
        End Property

        Public Overrides Property Text As String
            Get
                Return _SpinElement.TextBoxItem.Text
            End Get
            Set(value As String)
                _SpinElement.TextBoxItem.Text = value
                _SpinElement.CommitText()
            End Set
        End Property

        Public Property Value As Decimal
            Get
                Return _SpinElement.Value
            End Get
            Set(value As Decimal)
                _SpinElement.Value = value
            End Set
        End Property

        Public Property Maximum As Decimal
            Get
                Return _SpinElement.Maximum
            End Get
            Set(value As Decimal)
                _SpinElement.Maximum = value
            End Set
        End Property

        Public Property DecimalPlaces As Integer
            Get
                Return _SpinElement.DecimalPlaces
            End Get
            Set(value As Integer)
                _SpinElement.DecimalPlaces = value
            End Set
        End Property

        Public Property ThousandsSeparator As Boolean
            Get
                Return _SpinElement.ThousandsSeparator
            End Get
            Set(value As Boolean)
                _SpinElement.ThousandsSeparator = value
            End Set
        End Property
    End Class

End Namespace
