' Stand-in for the tree view of the third-party WinForms UI library that R_FrontEnd is built on
' (namespace Telerik.WinControls.UI): RadTreeNodes shown through a WinForms TreeView, node drag and drop through
' the element drag-and-drop service.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Namespace Telerik.WinControls.UI

    Public Enum DropPosition
        None
        BeforeNode
        AfterNode
        AsChildNode
    End Enum

    ''' <summary>A node of a RadTreeView, shown through a WinForms TreeNode.</summary>
    Public Class RadTreeNode
        Friend ReadOnly TreeNode As TreeNode
        Friend OwnerCollection As RadTreeNodeCollection
        Private ReadOnly _Nodes As RadTreeNodeCollection
        Private _BackColor As Color

        Public Sub New()
            TreeNode = New TreeNode() With {.Tag = Me}
            _Nodes = New RadTreeNodeCollection(TreeNode.Nodes)
        End Sub

        Public Sub New(pcText As String)
            Me.New()
            Text = pcText
        End Sub

        Public Property Text As String
            Get
                Return TreeNode.Text
            End Get
            Set(value As String)
                TreeNode.Text = value
            End Set
        End Property

        Public Property Value As Object

        Public ReadOnly Property Nodes As RadTreeNodeCollection
            Get
                Return _Nodes
            End Get
        End Property

        ''' <summary>Position among its siblings; -1 while the node is in no collection.</summary>
        Public ReadOnly Property Index As Integer
            Get
                Return If(OwnerCollection Is Nothing, -1, OwnerCollection.IndexOf(Me))
            End Get
        End Property

        ''' <summary>A transparent colour gives the tree's own background.</summary>
        Public Property BackColor As Color
            Get
                Return _BackColor
            End Get
            Set(value As Color)
                _BackColor = value
                TreeNode.BackColor = If(value.A = 0, Color.Empty, value)
            End Set
        End Property

        ''' <summary>Kept as set; the node paints its background in one colour.</summary>
        Public Property GradientStyle As GradientStyles = GradientStyles.Solid

        ''' <summary>True for this node and the nodes under it.</summary>
        Friend Function Contains(poNode As RadTreeNode) As Boolean
            Return poNode Is Me OrElse _Nodes.Any(Function(x) x.Contains(poNode))
        End Function
    End Class

    ''' <summary>Child nodes; adding a node takes it from the collection it was in.</summary>
    Public Class RadTreeNodeCollection
        Inherits Collection(Of RadTreeNode)

        Private ReadOnly _TreeNodes As TreeNodeCollection

        Friend Sub New(poTreeNodes As TreeNodeCollection)
            _TreeNodes = poTreeNodes
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As RadTreeNode)
            If item.OwnerCollection IsNot Nothing Then item.OwnerCollection.Remove(item)
            index = Math.Min(index, Count)
            MyBase.InsertItem(index, item)
            _TreeNodes.Insert(index, item.TreeNode)
            item.OwnerCollection = Me
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Me(index).OwnerCollection = Nothing
            _TreeNodes.Remove(Me(index).TreeNode)
            MyBase.RemoveItem(index)
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As RadTreeNode)
            RemoveItem(index)
            InsertItem(index, item)
        End Sub

        Protected Overrides Sub ClearItems()
            For Each loNode As RadTreeNode In Me
                loNode.OwnerCollection = Nothing
            Next
            _TreeNodes.Clear()
            MyBase.ClearItems()
        End Sub
    End Class

    Public Class TreeNodeContentElement
        Inherits LightVisualElement
    End Class

    ''' <summary>The element standing for a node in drag and drop; Bounds is the node's row in the control.</summary>
    Public Class TreeNodeElement
        Inherits LightVisualElement

        Friend Sub New(poOwner As RadTreeViewElement, poNode As RadTreeNode)
            Owner = poOwner
            Data = poNode
            Children.Add(ContentElement)
        End Sub

        Friend ReadOnly Owner As RadTreeViewElement
        Public ReadOnly Property Data As RadTreeNode
        Public ReadOnly Property ContentElement As New TreeNodeContentElement()
    End Class

    Public Class RadTreeViewElement
        Inherits LightVisualElement

        Friend ReadOnly TreeView As RadTreeView
        Private ReadOnly _Elements As New Dictionary(Of RadTreeNode, TreeNodeElement)

        Friend Sub New(poTreeView As RadTreeView)
            TreeView = poTreeView
            DragDropService = New TreeViewDragDropService(Me)
        End Sub

        Public ReadOnly Property DragDropService As TreeViewDragDropService

        ''' <summary>Setting it raises SelectedNodeChanging, which may keep the old node.</summary>
        Public Property SelectedNode As RadTreeNode
            Get
                Dim loNode As TreeNode = TreeView.InnerTree.SelectedNode
                Return If(loNode Is Nothing, Nothing, DirectCast(loNode.Tag, RadTreeNode))
            End Get
            Set(value As RadTreeNode)
                TreeView.InnerTree.SelectedNode = If(value Is Nothing, Nothing, value.TreeNode)
            End Set
        End Property

        ''' <summary>The node's element, its Bounds set to where the node shows now.</summary>
        Public Function GetElement(poNode As RadTreeNode) As TreeNodeElement
            Dim loElement As TreeNodeElement = Nothing
            If Not _Elements.TryGetValue(poNode, loElement) Then
                loElement = New TreeNodeElement(Me, poNode)
                _Elements(poNode) = loElement
            End If
            Dim loTree As TreeView = TreeView.InnerTree
            Dim loTop As Point = TreeView.PointToClient(loTree.PointToScreen(New Point(0, poNode.TreeNode.Bounds.Y)))
            loElement.Bounds = New Rectangle(loTop.X, loTop.Y, loTree.ClientSize.Width, poNode.TreeNode.Bounds.Height)
            Return loElement
        End Function
    End Class

    Public Class RadTreeViewCancelEventArgs
        Inherits CancelEventArgs

        Public Sub New(poNode As RadTreeNode, poTreeElement As RadTreeViewElement)
            Node = poNode
            TreeElement = poTreeElement
        End Sub

        Public ReadOnly Property Node As RadTreeNode
        Public ReadOnly Property TreeElement As RadTreeViewElement
    End Class

    ''' <summary>Node is the dragged node, TargetNode the node under the mouse.</summary>
    Public Class RadTreeViewDragCancelEventArgs
        Inherits RadTreeViewCancelEventArgs

        Public Sub New(poNode As RadTreeNode, poTargetNode As RadTreeNode, peDropPosition As DropPosition, poTreeElement As RadTreeViewElement)
            MyBase.New(poNode, poTreeElement)
            TargetNode = poTargetNode
            DropPosition = peDropPosition
        End Sub

        Public ReadOnly Property TargetNode As RadTreeNode
        Public ReadOnly Property DropPosition As DropPosition
    End Class

    ''' <summary>
    ''' Drags a node (a TreeNodeElement) onto another node, of this tree or another: the upper third of the target
    ''' row drops before it, the lower third after it, the middle makes it a child. Each move over a target raises
    ''' the target tree's DragOverNode (a handler may refuse), then PreviewDragOver; a drop that no PreviewDragDrop
    ''' handler marks Handled moves the node.
    ''' </summary>
    Public Class TreeViewDragDropService
        Inherits RadDragDropService

        Private ReadOnly _Owner As RadTreeViewElement

        Friend Sub New(poOwner As RadTreeViewElement)
            _Owner = poOwner
        End Sub

        Private Shared Function PositionAt(poTarget As TreeNodeElement, piY As Integer) As DropPosition
            Dim liThird As Integer = poTarget.Bounds.Height \ 3
            If piY < liThird Then Return DropPosition.BeforeNode
            If piY >= poTarget.Bounds.Height - liThird Then Return DropPosition.AfterNode
            Return DropPosition.AsChildNode
        End Function

        Private Shared Function CanMove(poDragged As TreeNodeElement, poTarget As TreeNodeElement) As Boolean
            Return poDragged IsNot Nothing AndAlso poTarget IsNot Nothing AndAlso Not poDragged.Data.Contains(poTarget.Data)
        End Function

        Protected Overrides Sub OnPreviewDragOver(e As RadDragOverEventArgs)
            Dim loDragged As TreeNodeElement = TryCast(e.DragInstance, TreeNodeElement)
            Dim loTarget As TreeNodeElement = TryCast(e.HitTarget, TreeNodeElement)
            e.CanDrop = CanMove(loDragged, loTarget)
            If e.CanDrop Then
                Dim liY As Integer = loTarget.Owner.TreeView.PointToClient(Cursor.Position).Y - loTarget.Bounds.Y
                Dim loArgs As New RadTreeViewDragCancelEventArgs(loDragged.Data, loTarget.Data, PositionAt(loTarget, liY), loTarget.Owner)
                loTarget.Owner.TreeView.DoDragOverNode(loArgs)
                e.CanDrop = Not loArgs.Cancel
            End If
            MyBase.OnPreviewDragOver(e)
        End Sub

        Protected Overrides Sub OnPreviewDragDrop(e As RadDropEventArgs)
            MyBase.OnPreviewDragDrop(e)
            Dim loDragged As TreeNodeElement = TryCast(e.DragInstance, TreeNodeElement)
            Dim loTarget As TreeNodeElement = TryCast(e.HitTarget, TreeNodeElement)
            If e.Handled OrElse Not CanMove(loDragged, loTarget) Then Return
            Dim loNode As RadTreeNode = loDragged.Data
            Dim lePosition As DropPosition = PositionAt(loTarget, e.DropLocation.Y)
            If lePosition = DropPosition.AsChildNode Then
                loTarget.Data.Nodes.Add(loNode)
            Else
                If loNode.OwnerCollection IsNot Nothing Then loNode.OwnerCollection.Remove(loNode)
                Dim loSiblings As RadTreeNodeCollection = loTarget.Data.OwnerCollection
                loSiblings.Insert(loSiblings.IndexOf(loTarget.Data) + If(lePosition = DropPosition.AfterNode, 1, 0), loNode)
            End If
            loTarget.Owner.SelectedNode = loNode
        End Sub
    End Class

    ''' <summary>
    ''' A tree of RadTreeNodes shown through a WinForms TreeView. SelectedNodeChanging comes before a selection
    ''' change, by the user or the code (a handler may cancel). With AllowDragDrop, dragging a node starts
    ''' TreeViewElement.DragDropService.
    ''' </summary>
    Public Class RadTreeView
        Inherits RadControl

        Friend ReadOnly InnerTree As New TreeView With {.Dock = DockStyle.Fill, .HideSelection = False}
        Private ReadOnly _TreeViewElement As RadTreeViewElement
        Private ReadOnly _Nodes As RadTreeNodeCollection
        Private _DownNode As TreeNode
        Private _DownPoint As Point

        Public Event SelectedNodeChanging As EventHandler(Of RadTreeViewCancelEventArgs)
        Public Event DragOverNode As EventHandler(Of RadTreeViewDragCancelEventArgs)

        Public Sub New()
            _TreeViewElement = New RadTreeViewElement(Me)
            RootElement.Children.Add(_TreeViewElement)
            _Nodes = New RadTreeNodeCollection(InnerTree.Nodes)
            Controls.Add(InnerTree)
            AddHandler InnerTree.BeforeSelect, AddressOf InnerTree_BeforeSelect
            AddHandler InnerTree.MouseDown, AddressOf InnerTree_MouseDown
            AddHandler InnerTree.MouseMove, AddressOf InnerTree_MouseMove
        End Sub

        Public ReadOnly Property TreeViewElement As RadTreeViewElement
            Get
                Return _TreeViewElement
            End Get
        End Property

        Public ReadOnly Property Nodes As RadTreeNodeCollection
            Get
                Return _Nodes
            End Get
        End Property

        Public Property AllowDragDrop As Boolean

        Friend Sub DoDragOverNode(e As RadTreeViewDragCancelEventArgs)
            RaiseEvent DragOverNode(Me, e)
        End Sub

        ''' <summary>The element of the node at poPoint, Nothing off the nodes.</summary>
        Public Overrides Function ElementFromPoint(poPoint As Point) As RadElement
            Dim loNode As TreeNode = InnerTree.GetNodeAt(InnerTree.PointToClient(PointToScreen(poPoint)))
            Return If(loNode Is Nothing, Nothing, _TreeViewElement.GetElement(DirectCast(loNode.Tag, RadTreeNode)))
        End Function

        Private Sub InnerTree_BeforeSelect(sender As Object, e As TreeViewCancelEventArgs)
            Dim loArgs As New RadTreeViewCancelEventArgs(If(e.Node Is Nothing, Nothing, DirectCast(e.Node.Tag, RadTreeNode)), _TreeViewElement)
            RaiseEvent SelectedNodeChanging(Me, loArgs)
            e.Cancel = loArgs.Cancel
        End Sub

        Private Sub InnerTree_MouseDown(sender As Object, e As MouseEventArgs)
            _DownNode = If(e.Button = MouseButtons.Left, InnerTree.GetNodeAt(e.Location), Nothing)
            _DownPoint = e.Location
        End Sub

        Private Sub InnerTree_MouseMove(sender As Object, e As MouseEventArgs)
            If _DownNode Is Nothing OrElse (e.Button And MouseButtons.Left) = 0 OrElse Not AllowDragDrop Then Return
            If Math.Abs(e.X - _DownPoint.X) < SystemInformation.DragSize.Width AndAlso Math.Abs(e.Y - _DownPoint.Y) < SystemInformation.DragSize.Height Then Return
            Dim loNode As RadTreeNode = DirectCast(_DownNode.Tag, RadTreeNode)
            _DownNode = Nothing
            _TreeViewElement.DragDropService.Start(_TreeViewElement.GetElement(loNode))
        End Sub
    End Class

End Namespace
