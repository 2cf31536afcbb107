' Stand-in for the labels, panels, group boxes and progress bars of the third-party WinForms UI library that
' R_FrontEnd is built on (namespace Telerik.WinControls.UI): RadControls that paint their element and hold
' ordinary WinForms child controls.
Imports Telerik.WinControls.Layouts
Imports Telerik.WinControls.Primitives

Namespace Telerik.WinControls.UI

#Region "Label"
    ''' <summary>A text element (no fill unless BackColor is set).</summary>
    Public Class RadLabelElement
        Inherits LightVisualElement
    End Class

    ''' <summary>A label; with AutoSize (the default) its size follows its text and font.</summary>
    Public Class RadLabel
        Inherits RadControl

        Private ReadOnly _LabelElement As New RadLabelElement()

        Public Sub New()
            RootElement.Children.Add(_LabelElement)
            AutoSize = True
        End Sub

        Public Overrides Function GetPreferredSize(proposedSize As Size) As Size
            Dim loText As Size = TextRenderer.MeasureText(If(Text, ""), Font)
            Return New Size(loText.Width + Padding.Horizontal + 2, Math.Max(loText.Height, Font.Height) + Padding.Vertical + 2)
        End Function

        Private Sub FitText()
            If AutoSize Then Size = GetPreferredSize(Size.Empty)
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            _LabelElement.Text = Text
            FitText()
            MyBase.OnTextChanged(e)
        End Sub

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            FitText()
        End Sub

        Protected Overrides Sub OnAutoSizeChanged(e As EventArgs)
            MyBase.OnAutoSizeChanged(e)
            FitText()
        End Sub
    End Class
#End Region

#Region "Panels"
    ''' <summary>The look of a panel: fill, text and border.</summary>
    Public Class RadPanelElement
        Inherits LightVisualElement

        Private _PanelFill As FillPrimitive
        Private _PanelBorder As BorderPrimitive

        Protected Overrides Sub CreateChildElements()
            _PanelFill = New FillPrimitive() With {.GradientStyle = GradientStyles.Solid}
            _PanelFill.BindProperty(BackColorProperty, Me, BackColorProperty, PropertyBindingOptions.OneWay)
            _PanelBorder = New BorderPrimitive()
            Children.Add(_PanelFill)
            Children.Add(_PanelBorder)
            Padding = New System.Windows.Forms.Padding(2)
            DrawFill = False
        End Sub

        Public ReadOnly Property PanelBorder As BorderPrimitive
            Get
                Return _PanelBorder
            End Get
        End Property

        Protected Overrides Sub ArrangeChildren(poClient As RectangleF)
            _PanelFill.Arrange(Bounds)
            _PanelBorder.Arrange(Bounds)
        End Sub

        ''' <summary>The fill and border children and the control (its text) paint the panel.</summary>
        Protected Overrides Sub PaintElement(g As Graphics)
        End Sub
    End Class

    ''' <summary>A container control that paints a PanelElement behind its child controls.</summary>
    Public Class RadPanel
        Inherits RadControl

        Private ReadOnly _PanelElement As New RadPanelElement()

        Public Sub New()
            RootElement.Children.Add(_PanelElement)
        End Sub

        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(200, 100)
            End Get
        End Property

        Public ReadOnly Property PanelElement As RadPanelElement
            Get
                Return _PanelElement
            End Get
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            TextRenderer.DrawText(e.Graphics, Text, Font, Rectangle.Inflate(ClientRectangle, -4, -2), If(Enabled, ForeColor, SystemColors.GrayText),
                                  TextFormatFlags.Left Or TextFormatFlags.Top Or TextFormatFlags.WordBreak)
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub
    End Class

    ''' <summary>A panel whose child controls scroll.</summary>
    Public Class RadScrollablePanel
        Inherits RadControl

        ''' <summary>
        ''' Child controls added here sit directly in this control, which scrolls them through
        ''' WinForms AutoScroll. In the library's scrollable panel they go into a separate
        ''' PanelContainer, which this stub does not have.
        ''' </summary>
        Public Sub New()
            AutoScroll = True
        End Sub
    End Class
#End Region

#Region "Group box"
    ''' <summary>The caption of a group box.</summary>
    Public Class GroupBoxHeaderElement
        Inherits LightVisualElement
    End Class

    ''' <summary>The framed area of a group box.</summary>
    Public Class GroupBoxContentElement
        Inherits LightVisualElement

        Private _Border As BorderPrimitive

        Protected Overrides Sub CreateChildElements()
            _Border = New BorderPrimitive()
            Children.Add(_Border)
        End Sub

        Public ReadOnly Property Border As BorderPrimitive
            Get
                Return _Border
            End Get
        End Property
    End Class

    ''' <summary>A frame (Content) whose top line the caption (Header) interrupts.</summary>
    Public Class RadGroupBoxElement
        Inherits LightVisualElement

        Private _Header As GroupBoxHeaderElement
        Private _Content As GroupBoxContentElement

        Protected Overrides Sub CreateChildElements()
            _Content = New GroupBoxContentElement()
            _Header = New GroupBoxHeaderElement() With {.Padding = New System.Windows.Forms.Padding(2, 0, 2, 0)}
            _Header.BindProperty(TextProperty, Me, TextProperty, PropertyBindingOptions.OneWay)
            Children.Add(_Content)
            Children.Add(_Header)
        End Sub

        Public ReadOnly Property Header As GroupBoxHeaderElement
            Get
                Return _Header
            End Get
        End Property

        Public ReadOnly Property Content As GroupBoxContentElement
            Get
                Return _Content
            End Get
        End Property

        Protected Overrides Sub ArrangeChildren(poClient As RectangleF)
            Dim loHeader As SizeF = _Header.DesiredSize
            _Header.Arrange(New RectangleF(poClient.X + 8, poClient.Y, Math.Min(loHeader.Width, Math.Max(0, poClient.Width - 16)), loHeader.Height))
            Dim lnTop As Single = loHeader.Height / 2
            _Content.Arrange(New RectangleF(poClient.X, poClient.Y + lnTop, poClient.Width, Math.Max(0, poClient.Height - lnTop)))
        End Sub

        Protected Overrides Sub PaintElement(g As Graphics)
        End Sub
    End Class

    ''' <summary>A container control with a captioned frame; HeaderText is its Text.</summary>
    Public Class RadGroupBox
        Inherits RadControl

        Private ReadOnly _GroupBoxElement As New RadGroupBoxElement()

        Public Sub New()
            RootElement.Children.Add(_GroupBoxElement)
            _GroupBoxElement.Header.BackColor = SystemColors.Control
            Padding = New Padding(4, 18, 4, 4)
        End Sub

        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(200, 100)
            End Get
        End Property

        Public ReadOnly Property GroupBoxElement As RadGroupBoxElement
            Get
                Return _GroupBoxElement
            End Get
        End Property

        Public Property HeaderText As String
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            _GroupBoxElement.Text = Text
            MyBase.OnTextChanged(e)
        End Sub

        Protected Overrides Sub OnBackColorChanged(e As EventArgs)
            MyBase.OnBackColorChanged(e)
            _GroupBoxElement.Header.BackColor = BackColor
        End Sub
    End Class
#End Region

#Region "Collapsible panel"
    ''' <summary>
    ''' A panel under a caption row; a click on the caption collapses it to the caption (keeping the expanded bounds in
    ''' OwnerBoundsCache) or expands it again. Child controls added to it go into PanelContainer, which sits in
    ''' Controls(0).
    ''' </summary>
    Public Class RadCollapsiblePanel
        Inherits RadControl

        Private Const HeaderHeight As Integer = 21

        Private ReadOnly _ControlsContainer As New Panel() With {.Dock = DockStyle.Fill}
        Private ReadOnly _PanelContainer As New Panel() With {.Dock = DockStyle.Fill}
        Private ReadOnly _Header As New LightVisualElement() With {.MinSize = New Size(0, HeaderHeight), .MaxSize = New Size(0, HeaderHeight), .DrawBorder = True}
        Private _IsExpanded As Boolean = True

        Public Event Expanded As EventHandler
        Public Event Collapsed As EventHandler

        ''' <summary>Puts the inner containers in, other controls into PanelContainer.</summary>
        Private Class PanelControlCollection
            Inherits ControlCollection

            Public Sub New(poOwner As RadCollapsiblePanel)
                MyBase.New(poOwner)
            End Sub

            Public Overrides Sub Add(value As Control)
                Dim loOwner As RadCollapsiblePanel = DirectCast(Owner, RadCollapsiblePanel)
                If value Is loOwner._ControlsContainer Then MyBase.Add(value) Else loOwner._PanelContainer.Controls.Add(value)
            End Sub
        End Class

        Public Sub New()
            Dim loLayout As New DockLayoutPanel() With {.LastChildFill = False}
            DockLayoutPanel.SetDock(_Header, Layouts.Dock.Top)
            _Header.BackColor = SystemColors.ControlLight
            loLayout.Children.Add(_Header)
            RootElement.Children.Add(loLayout)
            AddHandler _Header.Click, Sub(s, e) IsExpanded = Not IsExpanded
            Padding = New Padding(0, HeaderHeight, 0, 0)
            _ControlsContainer.Controls.Add(_PanelContainer)
            Controls.Add(_ControlsContainer)
            ShowState()
        End Sub

        Protected Overrides Function CreateControlsInstance() As ControlCollection
            Return New PanelControlCollection(Me)
        End Function

        Public ReadOnly Property PanelContainer As Panel
            Get
                Return _PanelContainer
            End Get
        End Property

        Public Property HeaderText As String
            Get
                ' Unlike the library, where HeaderText gives back the caption as it was set, this
                ' getter returns the header element's own text. ShowState has already put a ▼ or ►
                ' arrow and a space in front of it, so a caption set to "Tools" reads back as "▼
                ' Tools".
                Return _Header.Text
            End Get
            Set(value As String)
                _Header.Text = value
                ShowState()
            End Set
        End Property

        ''' <summary>The bounds the panel takes when expanded.</summary>
        Public Property OwnerBoundsCache As Rectangle

        Public Property IsExpanded As Boolean
            Get
                Return _IsExpanded
            End Get
            Set(value As Boolean)
                If value = _IsExpanded Then Return
                _IsExpanded = value
                If value Then
                    If OwnerBoundsCache.Height > HeaderHeight Then Height = OwnerBoundsCache.Height
                    ShowState()
                    RaiseEvent Expanded(Me, EventArgs.Empty)
                Else
                    OwnerBoundsCache = Bounds
                    Height = HeaderHeight
                    ShowState()
                    RaiseEvent Collapsed(Me, EventArgs.Empty)
                End If
            End Set
        End Property

        Private Sub ShowState()
            ' TrimStart removes an earlier arrow before the new one is added, so toggling does not
            ' stack prefixes. It also removes any leading arrows or spaces in the caller's own
            ' text, so a caption of " ► Tools" ends up as "▼ Tools".
            _Header.Text = If(_IsExpanded, "▼ ", "► ") & If(_Header.Text, "").TrimStart("▼"c, "►"c, " "c)
            _ControlsContainer.Visible = _IsExpanded
        End Sub
    End Class
#End Region

#Region "Progress bar"
    ''' <summary>A bar filled to Value1 of 0..Maximum, with Text in the middle.</summary>
    Public Class RadProgressBarElement
        Inherits LightVisualElement

        Private _Value1 As Integer
        Private _Maximum As Integer

        Protected Overrides Sub CreateChildElements()
            _Maximum = 100
            SetDefaultValueOverride(TextAlignmentProperty, ContentAlignment.MiddleCenter)
            DrawBorder = True
        End Sub

        Public Property Value1 As Integer
            Get
                Return _Value1
            End Get
            Set(value As Integer)
                _Value1 = Math.Max(0, Math.Min(_Maximum, value))
                Invalidate()
            End Set
        End Property

        Public Property Maximum As Integer
            Get
                Return _Maximum
            End Get
            Set(value As Integer)
                _Maximum = value
                Value1 = _Value1
            End Set
        End Property

        Protected Overrides Sub PaintElement(g As Graphics)
            g.FillRectangle(SystemBrushes.Window, Bounds)
            If _Maximum > 0 Then
                Dim liWidth As Integer = CInt((Bounds.Width - 2) * CDbl(_Value1) / _Maximum)
                g.FillRectangle(SystemBrushes.Highlight, Bounds.X + 1, Bounds.Y + 1, liWidth, Bounds.Height - 2)
            End If
            MyBase.PaintElement(g)
        End Sub
    End Class

    ''' <summary>A control that shows a RadProgressBarElement.</summary>
    Public Class RadProgressBar
        Inherits RadControl

        Private ReadOnly _ProgressBarElement As New RadProgressBarElement()

        Public Sub New()
            RootElement.Children.Add(_ProgressBarElement)
        End Sub

        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(130, 24)
            End Get
        End Property

        Public ReadOnly Property ProgressBarElement As RadProgressBarElement
            Get
                Return _ProgressBarElement
            End Get
        End Property

        Public Property Value1 As Integer
            Get
                Return _ProgressBarElement.Value1
            End Get
            Set(value As Integer)
                _ProgressBarElement.Value1 = value
            End Set
        End Property

        Public Property Maximum As Integer
            Get
                Return _ProgressBarElement.Maximum
            End Get
            Set(value As Integer)
                _ProgressBarElement.Maximum = value
            End Set
        End Property

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            _ProgressBarElement.Text = Text
            MyBase.OnTextChanged(e)
        End Sub
    End Class
#End Region

End Namespace
