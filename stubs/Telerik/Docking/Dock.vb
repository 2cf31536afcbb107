' Stand-in for the docking manager of the third-party WinForms UI library that R_FrontEnd is built on
' (namespace Telerik.WinControls.UI.Docking). The controls nest as the R_ code expects to find them through
' Parent: a window sits in a tab strip, the strip in a container (DocumentContainer or RadSplitContainer), the
' container in the RadDock. A tab strip shows its windows' tabs in a WinForms TabControl row and one window below.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Namespace Telerik.WinControls.UI.Docking

    Public Enum DockState
        Docked
        TabbedDocument
        Hidden
        AutoHide
        Floating
    End Enum

    <Flags>
    Public Enum AllowedDockState
        None = 0
        Docked = 1
        TabbedDocument = 2
        Hidden = 4
        AutoHide = 8
        Floating = 16
        All = 31
    End Enum

    Public Enum DockWindowCloseAction
        Close
        CloseAndDispose
        Hide
    End Enum

    <Flags>
    Public Enum DocumentStripButtons
        None = 0
        Close = 1
        ActiveWindowList = 2
        All = 3
    End Enum

    Public Enum SplitPanelSizeMode
        Auto
        Absolute
        Relative
        Fill
    End Enum

    Public Class DockWindowEventArgs
        Inherits EventArgs

        Public Sub New(poWindow As DockWindow)
            DockWindow = poWindow
        End Sub

        Public ReadOnly Property DockWindow As DockWindow
    End Class

    ''' <summary>Data of a window about to close; a handler may cancel.</summary>
    Public Class DockWindowCancelEventArgs
        Inherits CancelEventArgs

        Public Sub New(poWindow As DockWindow)
            DockWindow = poWindow
        End Sub

        Public ReadOnly Property DockWindow As DockWindow
    End Class

#Region "Windows"
    ''' <summary>A window of a RadDock: the control its content is added to, shown as a tab of its tab strip.</summary>
    Public Class DockWindow
        Inherits RadControl

        Private _DockState As DockState = DockState.Docked
        Private _ToolTipText As String

        Public Property AllowedDockState As AllowedDockState = AllowedDockState.All
        ''' <summary>What RadDock.CloseWindow does with the window.</summary>
        Public Property CloseAction As DockWindowCloseAction = DockWindowCloseAction.Close
        ''' <summary>The state a hidden window returns to when it is activated again.</summary>
        Public Property PreviousDockState As DockState

        Public ReadOnly Property DockState As DockState
            Get
                Return _DockState
            End Get
        End Property

        ''' <summary>Not empty: a form shown in a window that is not docked yet must not be of size zero (Mono loops then).</summary>
        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(200, 200)
            End Get
        End Property

        Friend Sub SetDockState(peState As DockState)
            _DockState = peState
            If TabStrip IsNot Nothing Then TabStrip.RefreshTabs()
        End Sub

        Public ReadOnly Property TabStrip As DockTabStrip
            Get
                Return TryCast(Parent, DockTabStrip)
            End Get
        End Property

        ''' <summary>Shown when the mouse rests on the window's tab.</summary>
        Public Property ToolTipText As String
            Get
                Return _ToolTipText
            End Get
            Set(value As String)
                _ToolTipText = value
                If TabStrip IsNot Nothing Then TabStrip.RefreshTabs()
            End Set
        End Property

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            If TabStrip IsNot Nothing Then TabStrip.RefreshTabs()
        End Sub
    End Class

    Public Class ToolWindow
        Inherits DockWindow

        Public Sub New()
            CloseAction = DockWindowCloseAction.Hide
        End Sub

        Public Property Caption As String
    End Class

    Public Class DocumentWindow
        Inherits DockWindow

        Public Sub New()
            CloseAction = DockWindowCloseAction.CloseAndDispose
            SetDockState(DockState.TabbedDocument)
        End Sub

        ''' <summary>With Close, the strip shows a close button while the window is selected.</summary>
        Public Property DocumentButtons As DocumentStripButtons = DocumentStripButtons.All
    End Class

    ''' <summary>The windows of a RadDock; the name indexer throws KeyNotFoundException for an unknown name.</summary>
    Public Class DockWindowCollection
        Inherits ReadOnlyCollection(Of DockWindow)

        Friend Sub New(poWindows As IList(Of DockWindow))
            MyBase.New(poWindows)
        End Sub

        Default Public Overloads ReadOnly Property Item(pcName As String) As DockWindow
            Get
                Dim loWindow As DockWindow = Items.FirstOrDefault(Function(x) x.Name = pcName)
                If loWindow Is Nothing Then Throw New KeyNotFoundException("No dock window is named '" & pcName & "'.")
                Return loWindow
            End Get
        End Property
    End Class
#End Region

#Region "Tab strips and containers"
    ''' <summary>
    ''' Shows one of its windows (the selected one) under a row of tabs, one tab per window that is not hidden.
    ''' Clicking a tab, or focusing a control inside a window, makes that window the RadDock's active window;
    ''' the close button at the end of the row closes the selected window through RadDock.CloseWindow, and so
    ''' does the Close item of a document tab's right-click menu for that tab's window.
    ''' </summary>
    Public Class DockTabStrip
        Inherits SplitPanel

        Private WithEvents _Header As StripHeader
        Private WithEvents _CloseButton As Label
        Private WithEvents _TabMenu As ContextMenuStrip
        Private _Selected As DockWindow
        Private _MenuWindow As DockWindow

        Public Sub New()
            _Header = New StripHeader()
            _CloseButton = New Label With {.Text = "x", .BorderStyle = BorderStyle.FixedSingle, .TextAlign = ContentAlignment.MiddleCenter}
            Controls.Add(_Header)
            Controls.Add(_CloseButton)
            If TypeOf Me Is DocumentTabStrip Then
                _TabMenu = New ContextMenuStrip()
                _TabMenu.Items.Add("Close", Nothing, AddressOf _TabMenuClose_Click)
                _Header.ContextMenuStrip = _TabMenu
            End If
        End Sub

        ''' <summary>Kept as set by the designer.</summary>
        Public Property CanUpdateChildIndex As Boolean

        Friend Function ShownWindows() As List(Of DockWindow)
            Return Controls.OfType(Of DockWindow)().Where(Function(x) x.DockState <> DockState.Hidden).ToList()
        End Function

        Friend Overrides ReadOnly Property IsShown As Boolean
            Get
                Return ShownWindows().Count > 0
            End Get
        End Property

        ''' <summary>Index of the selected window among the windows with a tab.</summary>
        Public Property SelectedIndex As Integer
            Get
                Return ShownWindows().IndexOf(_Selected)
            End Get
            Set(value As Integer)
                Dim loWindows As List(Of DockWindow) = ShownWindows()
                If value >= 0 AndAlso value < loWindows.Count Then SelectWindow(loWindows(value))
            End Set
        End Property

        Friend ReadOnly Property SelectedWindow As DockWindow
            Get
                Return _Selected
            End Get
        End Property

        Friend Sub SelectWindow(poWindow As DockWindow)
            _Selected = poWindow
            RefreshTabs()
        End Sub

        ''' <summary>The nearest RadDock above the strip.</summary>
        Friend Function OwnerDock() As RadDock
            Dim loControl As Control = Parent
            Do While loControl IsNot Nothing AndAlso Not TypeOf loControl Is RadDock
                loControl = loControl.Parent
            Loop
            Return DirectCast(loControl, RadDock)
        End Function

        Protected Overridable ReadOnly Property TabsVisible As Boolean
            Get
                Return True
            End Get
        End Property

        Friend Sub RefreshTabs()
            If _Header Is Nothing Then Return
            Dim loWindows As List(Of DockWindow) = ShownWindows()
            If Not loWindows.Contains(_Selected) Then _Selected = loWindows.FirstOrDefault()
            _Header.ShowItems(loWindows.Cast(Of Control)().ToList(), _Selected, loWindows.Select(Function(x) x.ToolTipText).ToList())
            PerformLayout()
            If Parent IsNot Nothing Then Parent.PerformLayout()
        End Sub

        Private Function CanClose(poWindow As DockWindow) As Boolean
            Return TypeOf poWindow Is ToolWindow OrElse
                   (TypeOf poWindow Is DocumentWindow AndAlso (DirectCast(poWindow, DocumentWindow).DocumentButtons And DocumentStripButtons.Close) <> 0)
        End Function

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            If _Header Is Nothing Then Return
            Dim loArea As Rectangle = DisplayRectangle
            Dim llTabs As Boolean = TabsVisible AndAlso _Selected IsNot Nothing
            Dim llClose As Boolean = llTabs AndAlso CanClose(_Selected)
            _Header.Visible = llTabs
            _CloseButton.Visible = llClose
            If llTabs Then
                Dim liHeight As Integer = _Header.HeaderHeight
                _Header.Bounds = New Rectangle(loArea.X, loArea.Y, loArea.Width - If(llClose, liHeight, 0), liHeight)
                _CloseButton.Bounds = New Rectangle(loArea.Right - liHeight + 2, loArea.Y + 2, liHeight - 4, liHeight - 4)
                loArea = New Rectangle(loArea.X, loArea.Y + liHeight, loArea.Width, Math.Max(0, loArea.Height - liHeight))
            End If
            For Each loWindow As DockWindow In Controls.OfType(Of DockWindow)()
                loWindow.Bounds = loArea
                loWindow.Visible = loWindow Is _Selected
            Next
        End Sub

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If Not TypeOf e.Control Is DockWindow Then Return
            AddHandler e.Control.Enter, AddressOf Window_Enter
            RefreshTabs()
        End Sub

        Protected Overrides Sub OnControlRemoved(e As ControlEventArgs)
            MyBase.OnControlRemoved(e)
            If Not TypeOf e.Control Is DockWindow Then Return
            RemoveHandler e.Control.Enter, AddressOf Window_Enter
            RefreshTabs()
        End Sub

        Private Sub Activate(poWindow As DockWindow)
            Dim loDock As RadDock = OwnerDock()
            If loDock Is Nothing Then SelectWindow(poWindow) Else loDock.ActiveWindow = poWindow
        End Sub

        Private Sub Window_Enter(sender As Object, e As EventArgs)
            Activate(DirectCast(sender, DockWindow))
        End Sub

        Private Sub _Header_ItemSelected(poItem As Control) Handles _Header.ItemSelected
            Activate(DirectCast(poItem, DockWindow))
        End Sub

        Private Sub _CloseButton_Click(sender As Object, e As EventArgs) Handles _CloseButton.Click
            Dim loDock As RadDock = OwnerDock()
            If loDock IsNot Nothing AndAlso _Selected IsNot Nothing Then loDock.CloseWindow(_Selected)
        End Sub

        ''' <summary>The menu opens on a tab only, for that tab's window.</summary>
        Private Sub _TabMenu_Opening(sender As Object, e As CancelEventArgs) Handles _TabMenu.Opening
            Dim loPoint As Point = _Header.PointToClient(MousePosition)
            _MenuWindow = Nothing
            For liIndex As Integer = 0 To _Header.TabCount - 1
                If _Header.GetTabRect(liIndex).Contains(loPoint) Then _MenuWindow = DirectCast(_Header.TabPages(liIndex).Tag, DockWindow)
            Next
            e.Cancel = _MenuWindow Is Nothing
        End Sub

        Private Sub _TabMenuClose_Click(sender As Object, e As EventArgs)
            Dim loDock As RadDock = OwnerDock()
            If loDock IsNot Nothing Then loDock.CloseWindow(_MenuWindow)
        End Sub
    End Class

    Public Class ToolTabStrip
        Inherits DockTabStrip

        ''' <summary>Kept as set; the tabs always show above the window here.</summary>
        Public Property TabStripAlignment As TabStripAlignment = TabStripAlignment.Bottom
    End Class

    Public Class DocumentTabStrip
        Inherits DockTabStrip

        Private _TabStripVisible As Boolean = True

        Public Property TabStripVisible As Boolean
            Get
                Return _TabStripVisible
            End Get
            Set(value As Boolean)
                _TabStripVisible = value
                PerformLayout()
            End Set
        End Property

        ''' <summary>Hidden by TabStripVisible, or by the owning RadDock's DocumentTabsVisible.</summary>
        Protected Overrides ReadOnly Property TabsVisible As Boolean
            Get
                Return _TabStripVisible AndAlso (OwnerDock() Is Nothing OrElse OwnerDock().DocumentTabsVisible)
            End Get
        End Property
    End Class

    ''' <summary>The container of the document tab strips.</summary>
    Public Class DocumentContainer
        Inherits RadSplitContainer
    End Class
#End Region

    ''' <summary>
    ''' The docking manager: a split container whose panels are tab strips of windows and containers of them.
    ''' AddDocument puts a window into the first document tab strip of MainDocumentContainer (created on first
    ''' use) and activates it. DockWindows lists every window of the dock (not those of a RadDock nested in a
    ''' window), hidden ones included. ActiveWindowChanged follows ActiveWindow, whether the code sets it or the
    ''' user clicks a tab or into a window.
    ''' </summary>
    Public Class RadDock
        Inherits RadSplitContainer

        Private _MainDocumentContainer As DocumentContainer
        Private ReadOnly _OwnDocumentContainer As DocumentContainer
        Private _ActiveWindow As DockWindow
        Private _DocumentTabsVisible As Boolean = True

        Public Event ActiveWindowChanged As EventHandler(Of DockWindowEventArgs)
        Public Event DockWindowClosing As EventHandler(Of DockWindowCancelEventArgs)
        Public Event DockWindowClosed As EventHandler(Of DockWindowEventArgs)

        Public Sub New()
            _OwnDocumentContainer = New DocumentContainer()
            _OwnDocumentContainer.SizeInfo.SizeMode = SplitPanelSizeMode.Fill
            Controls.Add(_OwnDocumentContainer)
            _MainDocumentContainer = _OwnDocumentContainer
        End Sub

        ''' <summary>Where AddDocument puts documents; setting another one drops the dock's own empty container.</summary>
        Public Property MainDocumentContainer As DocumentContainer
            Get
                Return _MainDocumentContainer
            End Get
            Set(value As DocumentContainer)
                If value Is _MainDocumentContainer Then Return
                If _MainDocumentContainer Is _OwnDocumentContainer AndAlso _OwnDocumentContainer.Controls.OfType(Of DocumentTabStrip)().Count = 0 Then
                    Controls.Remove(_OwnDocumentContainer)
                End If
                _MainDocumentContainer = value
            End Set
        End Property

        Public Property DocumentTabsVisible As Boolean
            Get
                Return _DocumentTabsVisible
            End Get
            Set(value As Boolean)
                _DocumentTabsVisible = value
                For Each loWindow As DockWindow In DockWindows
                    If loWindow.TabStrip IsNot Nothing Then loWindow.TabStrip.PerformLayout()
                Next
            End Set
        End Property

        ''' <summary>Kept as set; tool window tabs show above the window here.</summary>
        Public Property ToolTabsAlignment As TabStripAlignment = TabStripAlignment.Bottom

        Public ReadOnly Property DockWindows As DockWindowCollection
            Get
                Dim loWindows As New List(Of DockWindow)
                CollectWindows(Me, loWindows)
                Return New DockWindowCollection(loWindows)
            End Get
        End Property

        Private Shared Sub CollectWindows(poControl As Control, poWindows As List(Of DockWindow))
            For Each loChild As Control In poControl.Controls
                If TypeOf loChild Is DockWindow Then
                    poWindows.Add(DirectCast(loChild, DockWindow))
                ElseIf Not TypeOf loChild Is RadDock Then
                    CollectWindows(loChild, poWindows)
                End If
            Next
        End Sub

        Public Sub AddDocument(poWindow As DockWindow)
            Dim loStrip As DocumentTabStrip = _MainDocumentContainer.Controls.OfType(Of DocumentTabStrip)().FirstOrDefault()
            If loStrip Is Nothing Then
                loStrip = New DocumentTabStrip()
                loStrip.SizeInfo.SizeMode = SplitPanelSizeMode.Fill
                _MainDocumentContainer.Controls.Add(loStrip)
            End If
            poWindow.SetDockState(DockState.TabbedDocument)
            loStrip.Controls.Add(poWindow)
            ActiveWindow = poWindow
        End Sub

        ''' <summary>Setting it selects the window's tab, showing a hidden window again.</summary>
        Public Property ActiveWindow As DockWindow
            Get
                Return _ActiveWindow
            End Get
            Set(value As DockWindow)
                If value IsNot Nothing Then
                    If value.DockState = DockState.Hidden Then value.SetDockState(value.PreviousDockState)
                    If value.TabStrip IsNot Nothing Then value.TabStrip.SelectWindow(value)
                End If
                If value Is _ActiveWindow Then Return
                _ActiveWindow = value
                RaiseEvent ActiveWindowChanged(Me, New DockWindowEventArgs(value))
            End Set
        End Property

        ''' <summary>
        ''' Raises DockWindowClosing (a handler may cancel), then hides, removes or removes and disposes the window
        ''' by its CloseAction, raises DockWindowClosed and, when it was active, activates the window shown now.
        ''' </summary>
        Public Sub CloseWindow(poWindow As DockWindow)
            Dim loArgs As New DockWindowCancelEventArgs(poWindow)
            RaiseEvent DockWindowClosing(Me, loArgs)
            If loArgs.Cancel Then Return
            Dim loStrip As DockTabStrip = poWindow.TabStrip
            If poWindow.CloseAction = DockWindowCloseAction.Hide Then
                poWindow.PreviousDockState = poWindow.DockState
                poWindow.SetDockState(DockState.Hidden)
            ElseIf poWindow.Parent IsNot Nothing Then
                poWindow.Parent.Controls.Remove(poWindow)
            End If
            RaiseEvent DockWindowClosed(Me, New DockWindowEventArgs(poWindow))
            If poWindow.CloseAction = DockWindowCloseAction.CloseAndDispose Then poWindow.Dispose()
            If poWindow Is _ActiveWindow Then
                Dim loNext As DockWindow = If(loStrip IsNot Nothing, loStrip.SelectedWindow, Nothing)
                If loNext Is Nothing Then loNext = DockWindows.FirstOrDefault(Function(x) x.DockState <> DockState.Hidden)
                ActiveWindow = loNext
            End If
        End Sub

        ''' <summary>Selects the tab of the window the designer made active before the window was placed.</summary>
        Public Overrides Sub EndInit()
            MyBase.EndInit()
            If _ActiveWindow IsNot Nothing AndAlso _ActiveWindow.TabStrip IsNot Nothing Then _ActiveWindow.TabStrip.SelectWindow(_ActiveWindow)
        End Sub
    End Class

End Namespace
