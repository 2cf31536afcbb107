' Extends the Telerik tree view with conductor wiring, drag and selection highlighting, and a
' search by node value. The conductor properties follow the shared pattern: one source kind at a
' time, flags stored only once a source is set, and ADD and EDIT excluding OTHER. During a drag,
' the target node is painted a fixed orange when the drop would land after it. loLastNode
' remembers that node so the next drag-over or the drop can clear it, and a selection change moves
' the same color from the old node to the new one. R_FindNodeByValue walks every node depth first
' and returns the first whose Value equals the argument.
Imports Telerik.WinControls.UI
Imports Telerik.WinControls

<System.Drawing.ToolboxBitmap(GetType(RadTreeView))> _
Partial Public Class R_RadTreeView
    Inherits RadTreeView

    Implements R_IEnableConductor

    ''' <summary>
    ''' Public field: outside writes skip the exclusion against _ConductorGrid that the property
    ''' setters enforce.
    ''' </summary>
    Public _Conductor As R_Conductor = Nothing
    Public _ConductorGrid As R_ConductorGrid = Nothing
    Private _ADD As Boolean = False
    Private _EDIT As Boolean = False
    Private _OTHER As Boolean = False
    Private _HASDATA As Boolean = False
    ''' <summary>
    ''' The last node painted during a drag-over. DragOverNode sets and clears it, and
    ''' PreviewDragDrop only clears its color. It is never reset to Nothing, so it keeps pointing at
    ''' the last highlighted node after the drop.
    ''' </summary>
    Private loLastNode As Telerik.WinControls.UI.RadTreeNode = Nothing

#Region "Properties"

    <System.ComponentModel.Category("Sollania Conductor Source")> _
    Public Property R_ConductorSource() As R_Conductor Implements R_IEnableConductor.R_ConductorSource
        Get
            Return _Conductor
        End Get
        Set(ByVal value As R_Conductor)
            ' The value is stored only while no grid source is held. Otherwise it is dropped, and
            ' a warning shows if a non-empty value was given.
            If _ConductorGrid Is Nothing Then
                _Conductor = value
            Else
                If value IsNot Nothing Then
                    MsgBox("Cannot set Conductor Source if Conductor Grid Source is set", MsgBoxStyle.Exclamation, "Warning")
                End If
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Sollania Conductor Source")> _
    Public Property R_ConductorGridSource() As R_ConductorGrid Implements R_IEnableConductor.R_ConductorGridSource
        Get
            Return _ConductorGrid
        End Get
        Set(ByVal value As R_ConductorGrid)
            ' Mirror of R_ConductorSource: a grid source is taken only while no plain conductor is
            ' held.
            If _Conductor Is Nothing Then
                _ConductorGrid = value
            Else
                If value IsNot Nothing Then
                    MsgBox("Cannot set Conductor Grid Source if Conductor Source is set", MsgBoxStyle.Exclamation, "Warning")
                End If
            End If
        End Set
    End Property


    <System.ComponentModel.DefaultValue(False)> _
    <System.ComponentModel.Category("Sollania_Enable")> _
    Public Property R_EnableADD() As Boolean Implements R_IEnableConductor.R_EnableADD
        Get
            Return _ADD
        End Get
        Set(ByVal value As Boolean)
            Dim loConductor As Object = Nothing

            ' Assign a conductor source first; otherwise the value is discarded and a warning
            ' appears instead.
            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    loConductor = _Conductor

                Else
                    loConductor = _ConductorGrid
                End If

                If loConductor IsNot Nothing Then

                    ' While OTHER is True, ADD cannot change in either direction.
                    If R_EnableOTHER = False Then
                        _ADD = value

                        If _ADD = True Then
                            ' Runs only when True is stored; clearing ADD later does not reverse
                            ' this registration.
                            loConductor.CollectADD(Me)
                        End If
                    Else
                        MsgBox("You cannot set EnableADD Value as [TRUE] if you already set EnableOTHER property", MsgBoxStyle.Exclamation, "Warning")
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
    End Property

    <System.ComponentModel.DefaultValue(False)> _
    <System.ComponentModel.Category("Sollania_Enable")> _
    Public Property R_EnableEDIT() As Boolean Implements R_IEnableConductor.R_EnableEDIT
        Get
            Return _EDIT
        End Get
        Set(ByVal value As Boolean)
            Dim loConductor As Object = Nothing

            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    loConductor = _Conductor

                Else
                    loConductor = _ConductorGrid
                End If

                If loConductor IsNot Nothing Then
                    If R_EnableOTHER = False Then

                        _EDIT = value

                        If _EDIT = True Then
                            loConductor.CollectEDIT(Me)
                        End If
                    Else
                        MsgBox("You cannot set EnableEDIT Value as [TRUE] if you already set EnableOTHER property", MsgBoxStyle.Exclamation, "Warning")
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
    End Property

    <System.ComponentModel.DefaultValue(False)> _
    <System.ComponentModel.Category("Sollania_Enable")> _
    Public Property R_EnableOTHER() As Boolean Implements R_IEnableConductor.R_EnableOTHER
        Get
            Return _OTHER
        End Get
        Set(ByVal value As Boolean)
            Dim loConductor As Object = Nothing

            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    loConductor = _Conductor

                Else
                    loConductor = _ConductorGrid
                End If

                If loConductor IsNot Nothing Then
                    ' ADD and EDIT must both be False for OTHER to change, including a change to
                    ' False.
                    If R_EnableADD = False And R_EnableEDIT = False Then
                        _OTHER = value

                        If _OTHER = True Then
                            loConductor.CollectOTHER(Me)
                        End If
                    Else
                        MsgBox("You cannot set EnableOTHER Value as [TRUE] if you already set EnableADD or EnableEDIT", MsgBoxStyle.Exclamation, "Warning")
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
    End Property

    <System.ComponentModel.DefaultValue(False)> _
    <System.ComponentModel.Category("Sollania_Enable")> _
    Public Property R_EnableHASDATA() As Boolean Implements R_IEnableConductor.R_EnableHASDATA
        Get
            Return _HASDATA
        End Get
        Set(ByVal value As Boolean)
            Dim loConductor As Object = Nothing

            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    loConductor = _Conductor

                Else
                    loConductor = _ConductorGrid
                End If

                If loConductor IsNot Nothing Then
                    ' HASDATA needs only a conductor and is independent of ADD, EDIT and OTHER.
                    _HASDATA = value

                    If _HASDATA = True Then
                        loConductor.CollectHASDATA(Me)
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
    End Property

    Public Overrides Property ThemeClassName() As String
        Get
            ' Reports the stock RadTreeView type name so that base-control theme styling applies
            ' here. The setter discards assigned names.
            Return GetType(RadTreeView).FullName
        End Get
        Set(value As String)
        End Set
    End Property

    ''' <summary>
    ''' The handler is attached after MyBase.EndInit so that TreeViewElement and its drag-drop
    ''' service are set up. Each EndInit call adds one more subscription.
    ''' </summary>
    Public Overrides Sub EndInit()
        MyBase.EndInit()
        AddHandler TreeViewElement.DragDropService.PreviewDragDrop, AddressOf R_RadTreeView_PreviewDragDrop
    End Sub

    Private Sub R_RadTreeView_PreviewDragDrop(sender As Object, e As Telerik.WinControls.RadDropEventArgs)
        ' Clears the highlight left by the last drag-over before the drop is carried out,
        ' returning the node to a transparent solid fill.
        If loLastNode IsNot Nothing Then
            loLastNode.BackColor = Color.Transparent
            loLastNode.GradientStyle = Telerik.WinControls.GradientStyles.Solid
        End If
    End Sub

    ''' <summary>
    ''' Repaints on every drag-over event. It first clears the previous highlight, then marks the
    ''' target only when the drop position is AfterNode. For other drop positions nothing is painted
    ''' and loLastNode keeps the older node.
    ''' </summary>
    Private Sub R_RadTreeView_DragOverNode(sender As Object, e As RadTreeViewDragCancelEventArgs) Handles Me.DragOverNode
        Try
            If loLastNode IsNot Nothing Then
                loLastNode.BackColor = Color.Transparent
                loLastNode.GradientStyle = Telerik.WinControls.GradientStyles.Solid
            End If

            Dim loCurrentNode As RadTreeNode = e.TargetNode

            If loCurrentNode IsNot Nothing Then
                If e.DropPosition = Telerik.WinControls.UI.DropPosition.AfterNode Then
                    loCurrentNode.BackColor = Color.FromArgb(255, 212, 120)
                    loCurrentNode.GradientStyle = Telerik.WinControls.GradientStyles.Solid

                    ' Compares Index, the position among siblings, not node identity. A last node
                    ' at index 2 under one parent and a target at index 2 under another count as
                    ' the same, so the reset below is skipped.
                    If loLastNode IsNot Nothing AndAlso loLastNode.Index <> loCurrentNode.Index Then
                        ' GetElement can return Nothing when no visual element is currently shown
                        ' for the node, hence the check below.
                        Dim loElement As TreeNodeElement = e.TreeElement.GetElement(loLastNode)

                        If loElement IsNot Nothing Then
                            ' Clears locally set back colors on both the node element and its
                            ' content element so that theme colors show again for the old node.
                            loElement.ResetValue(VisualElement.BackColorProperty, Telerik.WinControls.ValueResetFlags.Local)
                            loElement.ContentElement.ResetValue(VisualElement.BackColorProperty, Telerik.WinControls.ValueResetFlags.Local)
                        End If
                    End If

                    ' Updated only for AfterNode targets, after painting, so an exception earlier
                    ' in the block leaves the previous node remembered.
                    loLastNode = loCurrentNode
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Raised before the selection moves, so e.TreeElement.SelectedNode is still the old node. The
    ''' new node is colored first and the old one cleared after, so when e.Node is already the
    ''' selected node it ends Transparent.
    ''' </summary>
    Private Sub R_RadTreeView_SelectedNodeChanging(ByVal sender As System.Object, ByVal e As Telerik.WinControls.UI.RadTreeViewCancelEventArgs) Handles Me.SelectedNodeChanging
        If DesignMode OrElse e.Node Is Nothing Then
            Return
        End If

        e.Node.BackColor = Color.FromArgb(255, 212, 120)

        If e.TreeElement.SelectedNode IsNot Nothing Then
            e.TreeElement.SelectedNode.BackColor = Color.Transparent
            e.TreeElement.SelectedNode.GradientStyle = Telerik.WinControls.GradientStyles.Solid
        End If

    End Sub

    ''' <summary>
    ''' Depth-first and pre-order: each root is checked, then its whole subtree, before the next
    ''' root. With roots A (children A1, A2) and B, a search for B's value checks A, A1 and A2
    ''' before B. Returns Nothing when no node matches or the tree is empty.
    ''' </summary>
    Public Function R_FindNodeByValue(ByVal poValue As Object) As RadTreeNode
        For Each loItem As RadTreeNode In Nodes
            ' Calls Equals on the node's Value, so a node whose Value is Nothing throws a
            ' NullReferenceException. Matching follows that value's type rules: a boxed Integer 5
            ' does not equal a Long 5.
            If loItem.Value.Equals(poValue) Then
                Return loItem
            End If

            Dim loNode As RadTreeNode = FindNodeByValue(poValue, loItem.Nodes)

            If loNode IsNot Nothing Then
                Return loNode
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Recursive helper over one collection, with recursion as deep as the tree. It returns the
    ''' first match from the subtree so the caller can stop scanning.
    ''' </summary>
    Private Function FindNodeByValue(ByVal poValue As Object, ByVal poNodes As RadTreeNodeCollection) As RadTreeNode
        For Each loItem As RadTreeNode In poNodes
            If loItem.Value.Equals(poValue) Then
                Return loItem
            End If

            Dim loNode As RadTreeNode = FindNodeByValue(poValue, loItem.Nodes)

            If loNode IsNot Nothing Then
                Return loNode
            End If
        Next

        Return Nothing
    End Function

#End Region

End Class
