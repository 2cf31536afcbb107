' Stand-in for the control base of the third-party WinForms UI library that R_FrontEnd is built on
' (namespace Telerik.WinControls): RadControl is a plain WinForms ScrollableControl that owns an element tree.
Imports System.ComponentModel

Namespace Telerik.WinControls

    ''' <summary>
    ''' Connects a root element to the WinForms control that shows it: layout on the control's client area,
    ''' painting, mouse routing (enter/leave, down/up, click, tool tips) and the controls of RadHostItem elements.
    ''' Any control can own one (RadControl, RadForm, a popup form).
    ''' </summary>
    Public Class RadElementTree
        Private ReadOnly _Control As Control
        Private ReadOnly _RootElement As RootRadElement
        Private ReadOnly _HostedControls As New List(Of Control)
        Private _LayoutDirty As Boolean = True
        Private _InLayout As Boolean
        Private _HoveredItem As RadItem
        Private _PressedItem As RadItem
        Private _ToolTip As ToolTip

        Public Sub New(poControl As Control)
            _Control = poControl
            _RootElement = New RootRadElement()
            _RootElement._Tree = Me
        End Sub

        Public ReadOnly Property Control As Control
            Get
                Return _Control
            End Get
        End Property

        Public ReadOnly Property RootElement As RootRadElement
            Get
                Return _RootElement
            End Get
        End Property

#Region "Layout and painting"
        ''' <summary>Lays the tree out again now (element changes call this).</summary>
        Public Sub InvalidateLayout()
            _LayoutDirty = True
            PerformLayout()
        End Sub

        Public Sub PerformLayout()
            If LayoutCore() Then _Control.Invalidate()
        End Sub

        ''' <summary>Measures and arranges the root on the client area, then places the hosted controls.</summary>
        Private Function LayoutCore() As Boolean
            If _InLayout Then Return False
            _InLayout = True
            Try
                Dim loArea As Rectangle = _Control.ClientRectangle
                _RootElement.Measure(loArea.Size)
                _RootElement.Arrange(loArea)
                _LayoutDirty = False
                Dim loSeen As New List(Of Control)
                PlaceHostedControls(_RootElement, True, loSeen)
                For Each loOld As Control In _HostedControls.Except(loSeen).ToArray()
                    If loOld.Parent Is _Control Then _Control.Controls.Remove(loOld)
                Next
                _HostedControls.Clear()
                _HostedControls.AddRange(loSeen)
            Finally
                _InLayout = False
            End Try
            Return True
        End Function

        Private Sub PlaceHostedControls(poElement As RadElement, plVisible As Boolean, poSeen As List(Of Control))
            Dim llVisible As Boolean = plVisible AndAlso poElement.Visibility = ElementVisibility.Visible
            Dim loHost As RadHostItem = TryCast(poElement, RadHostItem)
            If loHost IsNot Nothing AndAlso loHost.HostedControl IsNot Nothing Then
                Dim loHosted As Control = loHost.HostedControl
                If loHosted.Parent IsNot _Control Then _Control.Controls.Add(loHosted)
                loHosted.Bounds = loHost.Bounds
                loHosted.Visible = llVisible
                poSeen.Add(loHosted)
            End If
            For Each loChild As RadElement In poElement.Children
                PlaceHostedControls(loChild, llVisible, poSeen)
            Next
        End Sub

        ''' <summary>Paints the tree (laying it out first when a change is pending).</summary>
        Public Sub Paint(g As Graphics)
            If _LayoutDirty Then LayoutCore()
            _RootElement.Paint(g)
        End Sub
#End Region

#Region "Mouse"
        ''' <summary>The deepest RadItem at poPoint (client coordinates), Nothing when it or a parent is disabled.</summary>
        Public Function ItemFromPoint(poPoint As Point) As RadItem
            Dim loElement As RadElement = _RootElement.ElementAt(poPoint)
            Do While loElement IsNot Nothing AndAlso Not TypeOf loElement Is RadItem
                loElement = loElement.Parent
            Loop
            If loElement Is Nothing OrElse Not loElement.IsEnabledInTree() Then Return Nothing
            Return DirectCast(loElement, RadItem)
        End Function

        Public Sub OnMouseMove(e As MouseEventArgs)
            Dim loItem As RadItem = ItemFromPoint(e.Location)
            If loItem Is _HoveredItem Then Return
            If _HoveredItem IsNot Nothing Then _HoveredItem.DoMouseLeave()
            _HoveredItem = loItem
            If loItem IsNot Nothing Then loItem.DoMouseEnter()
            ShowToolTip(If(loItem Is Nothing, Nothing, loItem.ToolTipText))
        End Sub

        Public Sub OnMouseLeave()
            If _HoveredItem IsNot Nothing Then _HoveredItem.DoMouseLeave()
            _HoveredItem = Nothing
            ShowToolTip(Nothing)
        End Sub

        Public Sub OnMouseDown(e As MouseEventArgs)
            _PressedItem = ItemFromPoint(e.Location)
            If _PressedItem IsNot Nothing Then _PressedItem.DoMouseDown(e)
        End Sub

        ''' <summary>Raises MouseUp on the pressed item, and Click when a left button is released over it.</summary>
        Public Sub OnMouseUp(e As MouseEventArgs)
            Dim loPressed As RadItem = _PressedItem
            _PressedItem = Nothing
            If loPressed Is Nothing Then Return
            loPressed.DoMouseUp(e)
            If e.Button = MouseButtons.Left AndAlso ItemFromPoint(e.Location) Is loPressed Then loPressed.PerformClick()
        End Sub

        Private Sub ShowToolTip(pcText As String)
            If String.IsNullOrEmpty(pcText) Then
                If _ToolTip IsNot Nothing Then _ToolTip.SetToolTip(_Control, Nothing)
                Return
            End If
            If _ToolTip Is Nothing Then _ToolTip = New ToolTip()
            _ToolTip.SetToolTip(_Control, pcText)
        End Sub
#End Region
    End Class

    ''' <summary>
    ''' Base of the controls: a WinForms ScrollableControl with an element tree (RootElement) that it lays out,
    ''' paints and feeds with the mouse. Derived controls show their state through a WinForms child control
    ''' (added directly or carried by a RadHostItem) and keep it readable through their own properties.
    ''' Initialized is raised at the end of every BeginInit/EndInit pair (a control made in code without one does not
    ''' raise it, so what the code sets on it stays).
    ''' </summary>
    Public Class RadControl
        Inherits ScrollableControl
        Implements ISupportInitializeNotification

        Private ReadOnly _ElementTree As RadElementTree
        Private _ThemeClassName As String
        Private _InitCount As Integer

        Public Event Initialized As EventHandler Implements ISupportInitializeNotification.Initialized

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor, True)
            _ElementTree = New RadElementTree(Me)
        End Sub

        Public ReadOnly Property ElementTree As RadElementTree
            Get
                Return _ElementTree
            End Get
        End Property

        Public ReadOnly Property RootElement As RootRadElement
            Get
                Return _ElementTree.RootElement
            End Get
        End Property

        ''' <summary>The type name themes address the control by; the control's full type name unless set.</summary>
        Public Overridable Property ThemeClassName As String
            Get
                Return If(_ThemeClassName, Me.GetType().FullName)
            End Get
            Set(value As String)
                _ThemeClassName = value
            End Set
        End Property

        ''' <summary>Kept as set; there are no themes here.</summary>
        Public Property ThemeName As String

        ''' <summary>The element the drag-and-drop service treats as the target at poPoint (client coordinates).</summary>
        Public Overridable Function ElementFromPoint(poPoint As Point) As RadElement
            Return _ElementTree.ItemFromPoint(poPoint)
        End Function

#Region "ISupportInitialize"
        Public ReadOnly Property IsInitialized As Boolean Implements ISupportInitializeNotification.IsInitialized
            Get
                Return _InitCount = 0
            End Get
        End Property

        Public Overridable Sub BeginInit() Implements ISupportInitialize.BeginInit
            _InitCount += 1
        End Sub

        Public Overridable Sub EndInit() Implements ISupportInitialize.EndInit
            If _InitCount > 0 Then _InitCount -= 1
            If _InitCount = 0 Then OnInitialized(EventArgs.Empty)
        End Sub

        Protected Overridable Sub OnInitialized(e As EventArgs)
            RaiseEvent Initialized(Me, e)
        End Sub

#End Region

#Region "Element tree"
        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            ' The base constructor can lay out before the tree exists.
            If _ElementTree IsNot Nothing Then _ElementTree.PerformLayout()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            _ElementTree.Paint(e.Graphics)
        End Sub

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            If _ElementTree IsNot Nothing Then _ElementTree.InvalidateLayout()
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
    End Class

End Namespace
