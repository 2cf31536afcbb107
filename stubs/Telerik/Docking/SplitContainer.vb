' Stand-in for the split container and split panels of the third-party WinForms UI library that R_FrontEnd is
' built on (namespace Telerik.WinControls.UI): panels side by side or stacked, with splitters the user can drag.
Namespace Telerik.WinControls.UI

    ''' <summary>How a split panel is sized along its container's orientation.</summary>
    Public Class SplitPanelSizeInfo
        Private ReadOnly _Owner As Control
        Private _AbsoluteSize As Size = New Size(200, 200)
        Private _SizeMode As Docking.SplitPanelSizeMode = Docking.SplitPanelSizeMode.Auto

        Friend Sub New(poOwner As Control)
            _Owner = poOwner
        End Sub

        ''' <summary>The panel's width (side by side) or height (stacked) unless SizeMode is Fill.</summary>
        Public Property AbsoluteSize As Size
            Get
                Return _AbsoluteSize
            End Get
            Set(value As Size)
                _AbsoluteSize = value
                If _Owner.Parent IsNot Nothing Then _Owner.Parent.PerformLayout()
            End Set
        End Property

        ''' <summary>Fill: the panel takes the space the other panels leave.</summary>
        Public Property SizeMode As Docking.SplitPanelSizeMode
            Get
                Return _SizeMode
            End Get
            Set(value As Docking.SplitPanelSizeMode)
                _SizeMode = value
                If _Owner.Parent IsNot Nothing Then _Owner.Parent.PerformLayout()
            End Set
        End Property

        ''' <summary>Kept as set by the designer; splitter moves change AbsoluteSize.</summary>
        Public Property SplitterCorrection As Size
    End Class

    ''' <summary>A panel of a RadSplitContainer.</summary>
    Public Class SplitPanel
        Inherits RadControl

        Private ReadOnly _SizeInfo As SplitPanelSizeInfo

        Public Sub New()
            _SizeInfo = New SplitPanelSizeInfo(Me)
        End Sub

        Public ReadOnly Property SizeInfo As SplitPanelSizeInfo
            Get
                Return _SizeInfo
            End Get
        End Property

        ''' <summary>Whether the container gives the panel room; a tab strip without windows to show gives none.</summary>
        Friend Overridable ReadOnly Property IsShown As Boolean
            Get
                Return True
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Lays its child SplitPanels out side by side (Orientation Vertical, the default) or stacked (Horizontal)
    ''' with a splitter between two panels: a panel takes SizeInfo.AbsoluteSize, a Fill panel (or else the last
    ''' one) the rest. Dragging a splitter resizes the panel next to it that is not Fill.
    ''' </summary>
    Public Class RadSplitContainer
        Inherits SplitPanel

        Private Const SplitterWidth As Integer = 4
        Private _Orientation As Orientation = Orientation.Vertical
        Private _DragIndex As Integer = -1
        Private _DragStart As Integer

        ''' <summary>Kept as set; empty tab strips are simply not shown.</summary>
        Public Property IsCleanUpTarget As Boolean

        Public Property Orientation As Orientation
            Get
                Return _Orientation
            End Get
            Set(value As Orientation)
                _Orientation = value
                PerformLayout()
            End Set
        End Property

        Private Function ShownPanels() As List(Of SplitPanel)
            Return Controls.OfType(Of SplitPanel)().Where(Function(x) x.IsShown).ToList()
        End Function

        Private Function AlongAxis(poSize As Size) As Integer
            Return If(_Orientation = Orientation.Vertical, poSize.Width, poSize.Height)
        End Function

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            Dim loPanels As List(Of SplitPanel) = ShownPanels()
            For Each loHidden As SplitPanel In Controls.OfType(Of SplitPanel)().Except(loPanels)
                loHidden.Visible = False
            Next
            If loPanels.Count = 0 Then Return
            Dim loArea As Rectangle = DisplayRectangle
            Dim loFill As List(Of SplitPanel) = loPanels.Where(Function(x) x.SizeInfo.SizeMode = Docking.SplitPanelSizeMode.Fill).ToList()
            If loFill.Count = 0 Then loFill.Add(loPanels.Last())
            Dim liRest As Integer = AlongAxis(loArea.Size) - SplitterWidth * (loPanels.Count - 1)
            For Each loPanel As SplitPanel In loPanels.Except(loFill)
                liRest -= AlongAxis(loPanel.SizeInfo.AbsoluteSize)
            Next
            Dim liPos As Integer = If(_Orientation = Orientation.Vertical, loArea.X, loArea.Y)
            For Each loPanel As SplitPanel In loPanels
                Dim liSize As Integer = If(loFill.Contains(loPanel), Math.Max(0, liRest \ loFill.Count), AlongAxis(loPanel.SizeInfo.AbsoluteSize))
                loPanel.Bounds = If(_Orientation = Orientation.Vertical, New Rectangle(liPos, loArea.Y, liSize, loArea.Height),
                                    New Rectangle(loArea.X, liPos, loArea.Width, liSize))
                loPanel.Visible = True
                liPos += liSize + SplitterWidth
            Next
        End Sub

#Region "Splitters"
        ''' <summary>The index of the panel before the splitter at poPoint, or -1.</summary>
        Private Function SplitterAt(poPoint As Point) As Integer
            Dim loPanels As List(Of SplitPanel) = ShownPanels()
            For liIndex As Integer = 0 To loPanels.Count - 2
                Dim liEnd As Integer = If(_Orientation = Orientation.Vertical, loPanels(liIndex).Right, loPanels(liIndex).Bottom)
                Dim liAt As Integer = If(_Orientation = Orientation.Vertical, poPoint.X, poPoint.Y)
                If liAt >= liEnd AndAlso liAt < liEnd + SplitterWidth Then Return liIndex
            Next
            Return -1
        End Function

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            _DragIndex = If(e.Button = MouseButtons.Left, SplitterAt(e.Location), -1)
            _DragStart = If(_Orientation = Orientation.Vertical, e.X, e.Y)
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim llSplitter As Boolean = _DragIndex >= 0 OrElse SplitterAt(e.Location) >= 0
            Cursor = If(Not llSplitter, Cursors.Default, If(_Orientation = Orientation.Vertical, Cursors.VSplit, Cursors.HSplit))
            If _DragIndex < 0 Then Return
            Dim liAt As Integer = If(_Orientation = Orientation.Vertical, e.X, e.Y)
            Dim loPanels As List(Of SplitPanel) = ShownPanels()
            ' The panel before the splitter grows with the move, or else the one after it shrinks.
            Dim liDelta As Integer = liAt - _DragStart
            Dim loPanel As SplitPanel = loPanels(_DragIndex)
            If loPanel.SizeInfo.SizeMode = Docking.SplitPanelSizeMode.Fill Then
                loPanel = loPanels(_DragIndex + 1)
                liDelta = -liDelta
            End If
            Dim loSize As Size = loPanel.Bounds.Size
            If _Orientation = Orientation.Vertical Then loSize.Width = Math.Max(0, loSize.Width + liDelta) Else loSize.Height = Math.Max(0, loSize.Height + liDelta)
            loPanel.SizeInfo.AbsoluteSize = loSize
            _DragStart = liAt
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            _DragIndex = -1
        End Sub
#End Region
    End Class

    ''' <summary>
    ''' The row of tabs of a tab strip or page view: one tab per item control (its Text, a tool tip), the
    ''' selected item's tab selected. Only the tabs show; the owner places the items under it.
    ''' </summary>
    Friend Class StripHeader
        Inherits TabControl

        Private _Syncing As Boolean

        ''' <summary>Raised when the user picks a tab.</summary>
        Public Event ItemSelected(poItem As Control)

        Public Sub New()
            ShowToolTips = True
            TabStop = False
        End Sub

        Public ReadOnly Property HeaderHeight As Integer
            Get
                Return Font.Height + 10
            End Get
        End Property

        Public Sub ShowItems(poItems As IList(Of Control), poSelected As Control, poToolTips As IList(Of String))
            _Syncing = True
            Try
                Do While TabPages.Count > poItems.Count
                    TabPages.RemoveAt(TabPages.Count - 1)
                Loop
                For liIndex As Integer = 0 To poItems.Count - 1
                    If liIndex >= TabPages.Count Then TabPages.Add(New TabPage())
                    TabPages(liIndex).Text = poItems(liIndex).Text
                    TabPages(liIndex).ToolTipText = poToolTips(liIndex)
                    TabPages(liIndex).Tag = poItems(liIndex)
                Next
                If poItems.Contains(poSelected) Then SelectedIndex = poItems.IndexOf(poSelected)
            Finally
                _Syncing = False
            End Try
        End Sub

        Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            If Not _Syncing AndAlso SelectedTab IsNot Nothing Then RaiseEvent ItemSelected(DirectCast(SelectedTab.Tag, Control))
        End Sub
    End Class

End Namespace
