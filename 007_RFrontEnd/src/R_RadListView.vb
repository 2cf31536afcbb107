' Extends the Telerik list view with two features: it links to a conductor, and it moves or swaps
' data-bound items by drag and drop between list views and an optional linked R_RadGridView.
' Either an R_Conductor or an R_ConductorGrid can be linked, but not both, and each enable flag
' set to True registers the control with that conductor. EndInit attaches the drag-drop handlers,
' so AllowDragDrop, R_ListViewDragDropMode and R_RadGridView must already hold their values when
' initialization ends. The preview handlers decide whether a drop is allowed and raise cancellable
' R_CanDrop, R_MoveItem or R_SwapItem events. They then edit the controls' DataSource lists
' through IList and raise the matching after-event. Option Compare Text makes every string
' comparison in the file case-insensitive, including the control Name checks that decide whether a
' drop stays within one list.
Option Compare Text

Imports Telerik.WinControls
Imports Telerik.WinControls.UI
Imports System.ComponentModel

<ToolboxBitmap(GetType(RadListView))>
Partial Public Class R_RadListView
    Inherits RadListView
    Implements R_IEnableConductor

    ''' <summary>
    ''' Linked conductor, held alongside _ConductorGrid. The property setters keep at most one of
    ''' the two set. The enable setters use whichever one is present and give _Conductor priority.
    ''' </summary>
    Public _Conductor As R_Conductor
    Public _ConductorGrid As R_ConductorGrid
    ''' <summary>
    ''' The enable flags. _ADD and _EDIT cannot become True while _OTHER is True, and _OTHER cannot
    ''' become True while either of them is True.
    ''' </summary>
    Private _ADD As Boolean = False
    Private _EDIT As Boolean = False
    Private _OTHER As Boolean = False
    Private _HASDATA As Boolean = False

    ''' <summary>
    ''' Linked grid that EndInit wires for drag and drop. The drop handlers read it at the moment of
    ''' each drop.
    ''' </summary>
    Private _RadGridView As R_RadGridView
    Private _ListViewDragDropMode As R_eListViewDragDropMode

    <Category("Sollania Conductor Source")>
    Public Property R_ConductorSource() As R_Conductor Implements R_IEnableConductor.R_ConductorSource
        Get
            Return _Conductor
        End Get
        Set(ByVal value As R_Conductor)
            ' A value is stored only while no grid conductor is set. Otherwise the assignment is
            ' dropped, and the warning shows when a conductor was being assigned.
            If _ConductorGrid Is Nothing Then
                _Conductor = value
            Else
                If Not value Is Nothing Then
                    MsgBox("Cannot set Conductor Source if Conductor Grid Source is set", MsgBoxStyle.Exclamation, "Warning")
                End If
            End If
        End Set
    End Property

    <Category("Sollania Conductor Source")>
    Public Property R_ConductorGridSource() As R_ConductorGrid Implements R_IEnableConductor.R_ConductorGridSource
        Get
            Return _ConductorGrid
        End Get
        Set(ByVal value As R_ConductorGrid)
            ' Mirrors R_ConductorSource: the value is stored only while no plain conductor is set,
            ' and clearing to Nothing is silently ignored in that case.
            If _Conductor Is Nothing Then
                _ConductorGrid = value
            Else
                If Not value Is Nothing Then
                    MsgBox("Cannot set Conductor Grid Source if Conductor Source is set", MsgBoxStyle.Exclamation, "Warning")
                End If
            End If
        End Set
    End Property

    <DefaultValue(False), Category("Sollania FrontEnd Library")>
    Public Property R_EnableADD() As Boolean Implements R_IEnableConductor.R_EnableADD
        Get
            Return _ADD
        End Get
        Set(ByVal Value As Boolean)
            ' loTemp is typed Object, so the CollectADD call below is late-bound and resolves at
            ' run time against whichever conductor type is held.
            Dim loTemp As Object = Nothing
            ' With no conductor linked, the value is discarded and a warning is shown. A conductor
            ' source must therefore be assigned before any enable flag, including in
            ' designer-generated initialization.
            If Not _Conductor Is Nothing OrElse Not _ConductorGrid Is Nothing Then
                If Not _Conductor Is Nothing Then
                    loTemp = _Conductor
                Else
                    loTemp = _ConductorGrid
                End If
                If Not loTemp Is Nothing Then
                    ' While OTHER is True, every assignment here is refused with a warning, even
                    ' one of False.
                    If Not Me.R_EnableOTHER Then
                        _ADD = Value
                        ' Only True registers with the conductor, and each True assignment calls
                        ' CollectADD again. Setting False just clears the local flag.
                        If _ADD = True Then
                            loTemp.CollectADD(Me)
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

    <DefaultValue(False), Category("Sollania FrontEnd Library")>
    Public Property R_EnableEDIT() As Boolean Implements R_IEnableConductor.R_EnableEDIT
        Get
            Return _EDIT
        End Get
        Set(ByVal Value As Boolean)
            Dim loTemp As Object = Nothing
            If Not _Conductor Is Nothing OrElse Not _ConductorGrid Is Nothing Then
                If Not _Conductor Is Nothing Then
                    loTemp = _Conductor
                Else
                    loTemp = _ConductorGrid
                End If
                If Not loTemp Is Nothing Then
                    ' Same exclusivity rule as R_EnableADD: EDIT cannot change while OTHER is
                    ' True.
                    If Not Me.R_EnableOTHER Then
                        _EDIT = Value
                        If _EDIT = True Then
                            loTemp.CollectEDIT(Me)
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

    <DefaultValue(False), Category("Sollania FrontEnd Library")>
    Public Property R_EnableOTHER() As Boolean Implements R_IEnableConductor.R_EnableOTHER
        Get
            Return _OTHER
        End Get
        Set(ByVal Value As Boolean)
            Dim loTemp As Object = Nothing
            If Not _Conductor Is Nothing OrElse Not _ConductorGrid Is Nothing Then
                If Not _Conductor Is Nothing Then
                    loTemp = _Conductor
                Else
                    loTemp = _ConductorGrid
                End If
                If Not loTemp Is Nothing Then
                    ' OTHER may change only when both ADD and EDIT are False. For example, with
                    ' ADD False and EDIT True, the assignment is refused.
                    If Not Me.R_EnableADD And Not Me.R_EnableEDIT Then
                        _OTHER = Value
                        If _OTHER = True Then
                            loTemp.CollectOTHER(Me)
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

    <DefaultValue(False), Category("Sollania FrontEnd Library")>
    Public Property R_EnableHASDATA() As Boolean Implements R_IEnableConductor.R_EnableHASDATA
        Get
            Return _HASDATA
        End Get
        Set(ByVal Value As Boolean)
            Dim loTemp As Object = Nothing
            If Not _Conductor Is Nothing OrElse Not _ConductorGrid Is Nothing Then
                If Not _Conductor Is Nothing Then
                    loTemp = _Conductor
                Else
                    loTemp = _ConductorGrid
                End If
                If Not loTemp Is Nothing Then
                    ' HASDATA has no exclusivity rule; it only needs a linked conductor.
                    _HASDATA = Value
                    If _HASDATA = True Then
                        loTemp.CollectHASDATA(Me)
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reports RadListControl's type name as the theme class, so themes apply the styles registered
    ''' under that name to this control. Assignments to the property are ignored.
    ''' </summary>
    Public Overrides Property ThemeClassName() As String
        Get
            Return GetType(RadListControl).FullName
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    <Category("Sollania Library")>
    Public Property R_RadGridView() As R_RadGridView
        Get
            Return _RadGridView
        End Get
        Set(ByVal value As R_RadGridView)
            _RadGridView = value
        End Set
    End Property

    ''' <summary>
    ''' Chooses between the Move and Swap branches of DragDropService_PreviewDragDrop. EndInit also
    ''' reads it once to configure Swap mode.
    ''' </summary>
    <Category("Sollania Library")>
    <DefaultValue(R_eListViewDragDropMode.Move)>
    Public Property R_ListViewDragDropMode() As R_eListViewDragDropMode
        Get
            Return _ListViewDragDropMode
        End Get
        Set(value As R_eListViewDragDropMode)
            _ListViewDragDropMode = value
        End Set
    End Property

    ''' <summary>
    ''' plCanDrop arrives holding the default decision, and handlers may overwrite it in either
    ''' direction.
    ''' </summary>
    Public Event R_CanDrop(ByVal poSelectedItems As Object, ByVal poTargetControl As Object, ByVal poSourceControl As Object, ByRef plCanDrop As Boolean)
    ''' <summary>
    ''' Handlers set plCancel to True to stop the move before any DataSource is changed.
    ''' </summary>
    Public Event R_MoveItem(ByRef poSelectedItems As Object, ByVal poTargetControl As Object, ByVal poSourceControl As Object, ByRef plCancel As Boolean)
    Public Event R_AfterMoveItem(ByVal poTargetControl As Object, ByVal poSourceControl As Object)
    ''' <summary>
    ''' R_TargetRow and R_TargetIndex describe the item at the drop position, and R_SelectedRow and
    ''' R_SourceIndex the dragged item. Setting R_Cancel stops the swap.
    ''' </summary>
    Public Event R_SwapItem(ByRef poSender As Object, ByRef e As R_SwapItemEventArgs)
    Public Event R_AfterSwapItem(ByRef poSender As Object, ByRef e As R_AfterSwapItemEventArgs)

    Public Overrides Sub EndInit()
        MyBase.EndInit()

        ' Hooks are added only at run time and only when AllowDragDrop is already True at this
        ' point.
        If Not Me.DesignMode Then
            If Me.AllowDragDrop = True Then
                AddHandler CType(Me.ListViewElement.DragDropService, RadDragDropService).PreviewDragOver, AddressOf DragDropService_PreviewDragOver
                AddHandler CType(Me.ListViewElement.DragDropService, RadDragDropService).PreviewDragDrop, AddressOf DragDropService_PreviewDragDrop

                ' Swap mode exchanges exactly one item, taken from SelectedItem. Multi-selection
                ' is therefore turned off and the drag hint removed.
                If Me._ListViewDragDropMode = R_eListViewDragDropMode.Swap Then
                    Me.ListViewElement.ViewElement.DragHint = Nothing
                    Me.MultiSelect = False
                End If

                ' Every list view linked to the same grid adds its own handlers to that grid's
                ' drag-drop service. The grid handlers below therefore check which list is under
                ' the cursor.
                If Not Me._RadGridView Is Nothing Then
                    AddHandler _RadGridView.GridViewElement.GetService(Of RadDragDropService).PreviewDragStart, AddressOf GridView_PreviewDragStartService
                    AddHandler _RadGridView.GridViewElement.GetService(Of RadDragDropService).PreviewDragOver, AddressOf GridView_PreviewDragOverService
                    AddHandler _RadGridView.GridViewElement.GetService(Of RadDragDropService).PreviewDragDrop, AddressOf GridView_PreviewDragDropService

                    ' Replaces the grid's data-row behavior with R_DragDropGridDataRowBehavior for
                    ' GridViewDataRowInfo rows.
                    Dim lo2 As BaseGridBehavior = TryCast(Me._RadGridView.GridBehavior, BaseGridBehavior)
                    lo2.UnregisterBehavior(GetType(GridViewDataRowInfo))
                    lo2.RegisterBehavior(GetType(GridViewDataRowInfo), New R_DragDropGridDataRowBehavior)

                    With Me._RadGridView
                        .AllowAddNewRow = False
                        .AllowEditRow = False
                        .AllowDeleteRow = False
                        .EnableGrouping = False
                    End With
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles a drag that starts in this list view. By default the drop is allowed over a grid
    ''' table, a grid data row, a list view body or a list view cell. R_CanDrop handlers may then
    ''' change that decision.
    ''' </summary>
    Private Sub DragDropService_PreviewDragOver(ByVal sender As Object, ByVal e As RadDragOverEventArgs)
        Dim loException As New R_Common.R_Exception
        Dim llDrop As Boolean = True
        Try
            Dim loDetail As DetailListViewElement = TryCast(e.HitTarget, DetailListViewElement)
            Dim loDetailCell As DetailListViewDataCellElement = TryCast(e.HitTarget, DetailListViewDataCellElement)
            ' Walks from the drag service's owner element to its element tree and then to the
            ' hosting control. The CType casts throw if that control is not an R_RadListView, and
            ' the Catch below collects the error.
            Dim loSourceListView As R_RadListView = CType(CType(CType(TryCast(sender, ListViewDragDropService).Owner, RadElement).ElementTree, RadElementTree).Control, R_RadListView)
            ' ToList copies the selection into a new list, so later removals from the DataSource
            ' do not change the sequence handed to handlers and move routines.
            Dim loSelected As List(Of ListViewDataItem) = loSourceListView.SelectedItems.ToList
            Dim loTargetListView As R_RadListView = Nothing
            e.CanDrop = (TypeOf e.HitTarget Is GridTableElement OrElse TypeOf e.HitTarget Is GridDataRowElement OrElse TypeOf e.HitTarget Is DetailListViewElement) OrElse TypeOf e.HitTarget Is DetailListViewDataCellElement

            ' The target list stays Nothing when the cursor is over the grid, so R_CanDrop
            ' receives Nothing as the target in that case.
            If Not loDetail Is Nothing Then
                loTargetListView = TryCast(CType(CType(loDetail.ViewElement, RadElement).ElementTree, RadElementTree).Control, R_RadListView)
            ElseIf Not loDetailCell Is Nothing Then
                loTargetListView = TryCast(CType(CType(loDetailCell.RowElement.Data.Owner, RadElement).ElementTree, RadElementTree).Control, R_RadListView)
            End If

            llDrop = e.CanDrop

            RaiseEvent R_CanDrop(loSelected, loTargetListView, loSourceListView, llDrop)

            e.CanDrop = llDrop
        Catch ex As Exception
            loException.Add(ex)
        End Try


        ' The host form must be an R_FormBase for the error to be displayed.
        If loException.Haserror Then
            CType(Me.FindForm, R_FormBase).R_DisplayException(loException)
        End If
    End Sub

    ''' <summary>
    ''' Appends each selected item's data object to the end of the target DataSource, in selection
    ''' order, after removing it from the source. Both DataSource values are late-bound and must be
    ''' IList. Example: source [A,B,C], target [X], selection B then C gives source [A] and target
    ''' [X,B,C].
    ''' </summary>
    Private Sub _MoveItem(ByVal poTargetListView As Object, ByVal poSourceListView As Object, ByVal poSelected As List(Of ListViewDataItem))
        For i As Integer = 0 To poSelected.Count - 1
            Dim loSelected As ListViewDataItem = poSelected(i)
            Dim loTargetItem As IList = poTargetListView.DataSource
            Dim loSourceItem As IList = poSourceListView.DataSource
            loSourceItem.Remove(loSelected.DataBoundItem)
            loTargetItem.Add(loSelected.DataBoundItem)
        Next
    End Sub

    ''' <summary>
    ''' Overload for a single data object. Errors are gathered into loEx and handed to
    ''' ThrowExceptionIfErrors after the Try, so they reach the calling handler's Catch.
    ''' </summary>
    Private Sub _MoveItem(ByVal poTargetListView As Object, ByVal poSourceListView As Object, ByVal poData As Object)
        Dim loEx As New R_Common.R_Exception

        Try
            Dim loTargetItem As IList = poTargetListView.DataSource
            Dim loSourceItem As IList = poSourceListView.DataSource
            loSourceItem.Remove(poData)
            loTargetItem.Add(poData)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()
    End Sub

    ''' <summary>
    ''' Both DataSource values are cast to IList. The target can be a list view or the linked grid.
    ''' </summary>
    Private Sub _InsertItem(ByVal poTargetListView As Object, ByVal poSourceListView As R_RadListView, ByVal poSelected As List(Of ListViewDataItem), ByVal piInsertIndex As Integer)
        Dim loTargetItem As IList = poTargetListView.DataSource
        Dim loSourceItem As IList = poSourceListView.DataSource

        ' A negative index leaves both lists untouched. Otherwise the items go in consecutively,
        ' e.g. index 2 with three items places them at 2, 3 and 4. Within one list, the index is
        ' shifted back for each item removed ahead of it.
        If piInsertIndex > -1 Then
            For i As Integer = 0 To poSelected.Count - 1
                Dim loSelected As ListViewDataItem = poSelected(i)
                ' The original position is read before Remove, because the same-list shift below
                ' needs it.
                Dim liRemoveIndex As Integer = loSourceItem.IndexOf(loSelected.DataBoundItem)
                loSourceItem.Remove(loSelected.DataBoundItem)
                ' Worked example: in list [A,B,C,D,E], dropping B on D gives index 3. B sat at 1,
                ' and 1 < 3, so the index becomes 2 after the removal, giving [A,C,B,D,E]. The
                ' next item would then go at 3.
                If loSourceItem Is loTargetItem AndAlso liRemoveIndex > -1 AndAlso liRemoveIndex < piInsertIndex Then piInsertIndex -= 1
                loTargetItem.Insert(piInsertIndex, loSelected.DataBoundItem)
                piInsertIndex += 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Handles a drop of list view items, branching on the mode and the hit element. In Move mode,
    ''' dropping on a list body appends, dropping on a list cell inserts at that row, dropping on
    ''' the grid table appends to the grid and dropping on a grid row inserts at that row. In Swap
    ''' mode, the single selected item is exchanged with the item under the cursor, or moved when
    ''' the drop is on a list body or grid table. Each path raises its cancellable event before
    ''' touching any DataSource. Cancelling sets e.Handled back to False.
    ''' </summary>
    Private Sub DragDropService_PreviewDragDrop(ByVal sender As Object, ByVal e As RadDropEventArgs)
        Dim loException As New R_Common.R_Exception
        ' Records whether BeginUpdate ran, so the Finally block calls EndUpdate exactly once. That
        ' also covers the Return statements inside the Try, because Finally runs on Return as
        ' well.
        Dim llBeginUpdate As Boolean = False
        Try
            Dim loRow As GridDataRowElement = TryCast(e.HitTarget, GridDataRowElement)
            Dim loTable As GridTableElement = TryCast(e.HitTarget, GridTableElement)
            Dim loDetail As DetailListViewElement = TryCast(e.HitTarget, DetailListViewElement)
            Dim loDetailCell As DetailListViewDataCellElement = TryCast(e.HitTarget, DetailListViewDataCellElement)

            If Me._ListViewDragDropMode = R_eListViewDragDropMode.Move Then

                If Not loDetailCell Is Nothing Or Not loDetail Is Nothing Then
                    'MOVE
                    e.Handled = True
                    ' Dropped on the empty area of a list view: the selection is appended to the
                    ' end of that list.
                    If Not loDetail Is Nothing Then
                        Dim loTargetListView As R_RadListView = TryCast(CType(CType(loDetail.ViewElement, RadElement).ElementTree, RadElementTree).Control, R_RadListView)
                        Dim loSourceListView As R_RadListView = CType(CType(CType(TryCast(sender, ListViewDragDropService).Owner, RadElement).ElementTree, RadElementTree).Control, R_RadListView)
                        Dim loSelected As List(Of ListViewDataItem) = loSourceListView.SelectedItems.ToList

                        Dim llCancel As Boolean = False
                        RaiseEvent R_MoveItem(loSelected, loTargetListView, loSourceListView, llCancel)
                        If llCancel Then
                            e.Handled = False
                            Return
                        End If

                        _MoveItem(loTargetListView, loSourceListView, loSelected)
                        RaiseEvent R_AfterMoveItem(loTargetListView, loSourceListView)
                    End If

                    ' Dropped on a list cell: the Items index of the row under the cursor becomes
                    ' the DataSource insert position.
                    If Not loDetailCell Is Nothing Then
                        Dim loTargetListView As R_RadListView = TryCast(CType(CType(loDetailCell.RowElement.Data.Owner, RadElement).ElementTree, RadElementTree).Control, R_RadListView)
                        Dim loSourceListView As R_RadListView = CType(CType(CType(TryCast(sender, ListViewDragDropService).Owner, RadElement).ElementTree, RadElementTree).Control, R_RadListView)

                        Dim loRule As BaseListViewVisualItem = loDetailCell.RowElement
                        Dim loSelected As List(Of ListViewDataItem) = loSourceListView.SelectedItems.ToList

                        ' The Name comparison is case-insensitive under Option Compare Text. Equal
                        ' names mean a reorder within one list.
                        If loTargetListView.Name = loSourceListView.Name Then
                            Dim liIndex As Integer = loDetailCell.Row.ListView.Items.IndexOf(loRule.Data)
                            Dim llCancel As Boolean = False
                            RaiseEvent R_MoveItem(loSelected, loTargetListView, loSourceListView, llCancel)
                            If llCancel Then
                                e.Handled = False
                                Return
                            End If

                            ' Passing the source as both target and source makes _InsertItem apply
                            ' its same-list index shift.
                            _InsertItem(loSourceListView, loSourceListView, loSelected, liIndex)
                            RaiseEvent R_AfterMoveItem(loTargetListView, loSourceListView)
                        Else
                            Dim liIndex As Integer = loDetailCell.Row.ListView.Items.IndexOf(loRule.Data)

                            Dim llCancel As Boolean = False
                            RaiseEvent R_MoveItem(loSelected, loTargetListView, loSourceListView, llCancel)
                            If llCancel Then
                                e.Handled = False
                                Return
                            End If

                            _InsertItem(loTargetListView, loSourceListView, loSelected, liIndex)
                            RaiseEvent R_AfterMoveItem(loTargetListView, loSourceListView)
                        End If

                    End If

                ElseIf Not loRow Is Nothing Or Not loTable Is Nothing Then
                    'MOVE
                    If Me._RadGridView Is Nothing Then Return
                    ' Without a linked grid, the method returns above before marking the drop
                    ' handled.
                    e.Handled = True

                    ' Suspends grid updates while several DataSource edits run. The Finally block
                    ' ends the update.
                    Me._RadGridView.BeginUpdate()
                    llBeginUpdate = True

                    Dim loSourceListView As R_RadListView = CType(CType(CType(TryCast(sender, ListViewDragDropService).Owner, RadElement).ElementTree, RadElementTree).Control, R_RadListView)
                    Dim loSelected As List(Of ListViewDataItem) = loSourceListView.SelectedItems.ToList

                    ' Dropped on the grid's table area: the selection is appended to the grid's
                    ' DataSource, with the grid passed as the late-bound target.
                    If Not loTable Is Nothing Then
                        Dim llCancel As Boolean = False
                        RaiseEvent R_MoveItem(loSelected, _RadGridView, loSourceListView, llCancel)
                        If llCancel Then
                            e.Handled = False
                            Return
                        End If
                        _MoveItem(_RadGridView, loSourceListView, loSelected)
                        RaiseEvent R_AfterMoveItem(_RadGridView, loSourceListView)
                    End If

                    If Not loRow Is Nothing Then
                        Dim loRowInfo As GridViewRowInfo = DirectCast(loRow, GridRowElement).RowInfo
                        ' A row not found in Rows yields -1. Nothing moves then, and e.Handled
                        ' stays True.
                        Dim liIndex As Integer = Me._RadGridView.Rows.IndexOf(loRowInfo)

                        If liIndex > -1 Then
                            Dim llCancel As Boolean = False
                            RaiseEvent R_MoveItem(loSelected, _RadGridView, loSourceListView, llCancel)
                            If llCancel Then
                                e.Handled = False
                                Return
                            End If

                            _InsertItem(_RadGridView, loSourceListView, loSelected, liIndex)
                            RaiseEvent R_AfterMoveItem(_RadGridView, loSourceListView)
                        End If
                    End If

                Else
                    e.Handled = False
                End If

            Else

                ' Swap onto a list cell. loTargetItem holds the dragged item, which is the
                ' source's single selection, and loSelectedItem holds the item under the cursor.
                If Not loDetailCell Is Nothing Then
                    'SWAP
                    e.Handled = True
                    Dim loTargetListView As R_RadListView = TryCast(CType(CType(loDetailCell.RowElement.Data.Owner, RadElement).ElementTree, RadElementTree).Control, R_RadListView)
                    Dim loSourceListView As R_RadListView = CType(CType(CType(TryCast(sender, ListViewDragDropService).Owner, RadElement).ElementTree, RadElementTree).Control, R_RadListView)
                    Dim loTargetItem As ListViewDataItem = loSourceListView.SelectedItem
                    Dim loSelectedItem As ListViewDataItem = CType(loDetailCell.RowElement, BaseListViewVisualItem).Data

                    Dim liTargetIndex As Integer = loSourceListView.Items.IndexOf(loTargetItem)
                    Dim liSourceIndex As Integer = loDetailCell.Row.ListView.Items.IndexOf(loSelectedItem)

                    ' The cursor item fills the target fields and the dragged item the selected
                    ' and source fields.
                    Dim loArg As New R_SwapItemEventArgs(loTargetListView, loSourceListView)
                    With loArg
                        .R_TargetRow = loSelectedItem.DataBoundItem
                        .R_SelectedRow = loTargetItem.DataBoundItem
                        .R_TargetIndex = liSourceIndex
                        .R_SourceIndex = liTargetIndex
                        .R_Cancel = False
                    End With

                    RaiseEvent R_SwapItem(sender, loArg)

                    If loArg.R_Cancel Then
                        e.Handled = False
                        Return
                    End If

                    ' Argument order matches _SwapItem: the cursor item and its index first, then
                    ' the dragged item and its index in the source.
                    _SwapItem(loTargetListView, loSourceListView, loSelectedItem.DataBoundItem, loTargetItem.DataBoundItem, liSourceIndex, liTargetIndex)

                    Dim loArgAfter As New R_AfterSwapItemEventArgs(loTargetListView, loSourceListView)
                    RaiseEvent R_AfterSwapItem(sender, loArgAfter)
                ElseIf Not loDetail Is Nothing Then
                    'SWAP
                    e.Handled = True
                    ' Swap onto a list body: with nothing to exchange, the dragged item is moved
                    ' to the end of the target. R_TargetIndex is the target's current count, the
                    ' position the item will take.
                    Dim loTargetListView As R_RadListView = TryCast(CType(CType(loDetail.ViewElement, RadElement).ElementTree, RadElementTree).Control, R_RadListView)
                    Dim loSourceListView As R_RadListView = CType(CType(CType(TryCast(sender, ListViewDragDropService).Owner, RadElement).ElementTree, RadElementTree).Control, R_RadListView)
                    Dim loTargetItem As ListViewDataItem = loSourceListView.SelectedItem
                    Dim loSelectedItem As ListViewDataItem = Nothing

                    Dim liTargetIndex As Integer = loSourceListView.Items.IndexOf(loTargetItem)
                    Dim liSourceIndex As Integer = loTargetListView.Items.Count

                    Dim loArg As New R_SwapItemEventArgs(loTargetListView, loSourceListView)
                    With loArg
                        .R_TargetRow = Nothing
                        .R_SelectedRow = loTargetItem.DataBoundItem
                        .R_TargetIndex = liSourceIndex
                        .R_SourceIndex = liTargetIndex
                        .R_Cancel = False
                    End With

                    RaiseEvent R_SwapItem(sender, loArg)

                    If loArg.R_Cancel Then
                        e.Handled = False
                        Return
                    End If

                    Dim loMoveItem As New List(Of ListViewDataItem)
                    loMoveItem.Add(loTargetItem)
                    ' The single item is wrapped in a list so the list overload of _MoveItem can
                    ' be used.
                    _MoveItem(loTargetListView, loSourceListView, loMoveItem)

                    Dim loArgAfter As New R_AfterSwapItemEventArgs(loTargetListView, loSourceListView)
                    RaiseEvent R_AfterSwapItem(sender, loArgAfter)
                ElseIf Not loTable Is Nothing Or Not loRow Is Nothing Then
                    'SWAP
                    If Me._RadGridView Is Nothing Then Return
                    e.Handled = True

                    Me._RadGridView.BeginUpdate()
                    llBeginUpdate = True

                    Dim loSourceListView As R_RadListView = CType(CType(CType(TryCast(sender, ListViewDragDropService).Owner, RadElement).ElementTree, RadElementTree).Control, R_RadListView)
                    Dim loTargetItem As ListViewDataItem = loSourceListView.SelectedItem
                    Dim liSourceIndex As Integer = loSourceListView.Items.IndexOf(loTargetItem)

                    ' One argument object serves both the table branch and the row branch, and
                    ' each branch resets all of its fields before raising the event.
                    Dim loArg As New R_SwapItemEventArgs(Me._RadGridView, loSourceListView)

                    If Not loTable Is Nothing Then
                        With loArg
                            .R_TargetRow = Nothing
                            .R_SelectedRow = loTargetItem.DataBoundItem
                            ' The row count is the position the appended item will take in the
                            ' grid.
                            .R_TargetIndex = Me._RadGridView.Rows.Count
                            .R_SourceIndex = liSourceIndex
                            .R_Cancel = False
                        End With

                        RaiseEvent R_SwapItem(sender, loArg)

                        If loArg.R_Cancel Then
                            e.Handled = False
                            Return
                        End If

                        ' The single-object overload is used here. Any error it throws reaches
                        ' this method's Catch.
                        _MoveItem(Me._RadGridView, loSourceListView, loTargetItem.DataBoundItem)

                    End If

                    If Not loRow Is Nothing Then
                        Dim loTargetRowInfo As GridViewRowInfo = DirectCast(loRow, GridRowElement).RowInfo

                        With loArg
                            .R_TargetRow = loTargetRowInfo.DataBoundItem
                            .R_SelectedRow = loTargetItem.DataBoundItem
                            .R_TargetIndex = loTargetRowInfo.Index
                            .R_SourceIndex = liSourceIndex
                            .R_Cancel = False
                        End With

                        RaiseEvent R_SwapItem(sender, loArg)

                        If loArg.R_Cancel Then
                            e.Handled = False
                            Return
                        End If

                        ' The grid and the list have different names, so _SwapItem removes each
                        ' item from its own list and inserts it at the other's freed index.
                        _SwapItem(Me._RadGridView, loSourceListView, loTargetRowInfo.DataBoundItem, loTargetItem.DataBoundItem, loTargetRowInfo.Index, liSourceIndex)
                    End If

                    Dim loArgAfter As New R_AfterSwapItemEventArgs(Me._RadGridView, loSourceListView)
                    RaiseEvent R_AfterSwapItem(sender, loArgAfter)

                End If
            End If

        Catch ex As Exception
            loException.Add(ex)
        Finally
            ' The True argument asks the grid to refresh when its update ends.
            If llBeginUpdate Then Me._RadGridView.EndUpdate(True)
        End Try

        ' On any error the drop is left unhandled and the collected exception is shown through the
        ' host form.
        If loException.Haserror Then
            e.Handled = False
            CType(Me.FindForm, R_FormBase).R_DisplayException(loException)
        End If
    End Sub

    ''' <summary>
    ''' Exchanges two data objects. When both controls have the same Name, the two positions are
    ''' swapped within one list and the object arguments are not used. Otherwise each object is
    ''' removed from its list and the other one is inserted at the freed index. Example: source
    ''' [A,B,C] with B at 1, and target [X,Y] with Y at 1, give source [A,Y,C] and target [X,B].
    ''' </summary>
    Private Sub _SwapItem(ByVal poTargetControl As Object, ByVal poSourceControl As Object, ByVal poTargetItem As Object, ByVal poSelectedItem As Object, ByVal piTargetIndex As Integer, ByVal piSourceIndex As Integer)
        Dim loTargetItem As IList = poTargetControl.DataSource
        Dim loSourceItem As IList = poSourceControl.DataSource

        ' Same-list example: [A,B,C,D] with piSourceIndex 0 and piTargetIndex 2 becomes [C,B,A,D].
        If poTargetControl.Name = poSourceControl.Name Then
            Dim loTemp As Object = loTargetItem(piSourceIndex)
            loTargetItem(piSourceIndex) = loTargetItem(piTargetIndex)
            loTargetItem(piTargetIndex) = loTemp
        Else
            loSourceItem.Remove(poSelectedItem)
            loTargetItem.Remove(poTargetItem)

            loSourceItem.Insert(piSourceIndex, poTargetItem)
            loTargetItem.Insert(piTargetIndex, poSelectedItem)
        End If

    End Sub

    ''' <summary>
    ''' Allows any drag started in the linked grid to begin.
    ''' </summary>
    Private Sub GridView_PreviewDragStartService(ByVal sender As Object, ByVal e As PreviewDragStartEventArgs)
        e.CanStart = True
    End Sub

    ''' <summary>
    ''' Handles a grid row dragged over a list view. The drop is allowed only over a list cell or a
    ''' list body. Only the list under the cursor decides further, because every linked list
    ''' attaches this handler to the same grid.
    ''' </summary>
    Private Sub GridView_PreviewDragOverService(ByVal sender As Object, ByVal e As RadDragOverEventArgs)
        ' The incoming decision is kept so that a list not under the cursor can restore it
        ' untouched.
        Dim llCanDrop As Boolean = e.CanDrop

        ' Drags of anything other than a data row leave CanDrop as it is.
        If TypeOf e.DragInstance Is GridDataRowElement Then
            e.CanDrop = (TypeOf e.HitTarget Is DetailListViewDataCellElement OrElse TypeOf e.HitTarget Is DetailListViewElement)

            If Not e.CanDrop Then Exit Sub

            Try
                Dim loDetailCell As DetailListViewDataCellElement = TryCast(e.HitTarget, DetailListViewDataCellElement)
                Dim loDetail As DetailListViewElement = TryCast(e.HitTarget, DetailListViewElement)

                Dim loTargetListView As R_RadListView = Nothing

                If Not loDetail Is Nothing Then
                    loTargetListView = TryCast(CType(CType(CType(loDetail, DetailListViewElement).ViewElement, RadElement).ElementTree, RadElementTree).Control, R_RadListView)
                End If
                If Not loDetailCell Is Nothing Then
                    loTargetListView = TryCast(CType(CType(loDetailCell.RowElement.Data.Owner, RadElement).ElementTree, RadElementTree).Control, R_RadListView)
                End If

                ' The cursor is over another list, so that list's handler decides. If the hit
                ' element is not inside an R_RadListView, loTargetListView is Nothing and reading
                ' Name throws, which the outer Catch turns into CanDrop False.
                If Me.Name <> loTargetListView.Name Then
                    e.CanDrop = llCanDrop
                    Exit Sub
                End If

                If loTargetListView.R_RadGridView Is Nothing Then
                    e.CanDrop = False
                    Exit Sub
                End If

                Dim loDragedRow As GridDataRowElement = TryCast(e.DragInstance, GridDataRowElement)
                If loDragedRow Is Nothing Then
                    e.CanDrop = False
                    Exit Sub
                End If

                'EXECUTE IF YOU NEED a lot of Validation,-Custom Validation-

                Dim loData As Object = Nothing
                ' A row whose DataBoundItem cannot be read cannot be dropped.
                Try
                    loData = DirectCast(loDragedRow, GridRowElement).RowInfo.DataBoundItem
                Catch ex As Exception
                    e.CanDrop = False
                    Exit Sub
                End Try

                llCanDrop = e.CanDrop
                ' This R_CanDrop call passes the row's single data object rather than a list of
                ' items, with the list view as target and the grid as source control.
                RaiseEvent R_CanDrop(loData, loTargetListView, loTargetListView.R_RadGridView, llCanDrop)
                e.CanDrop = llCanDrop

            Catch ex As Exception
                e.CanDrop = False
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Handles a grid row dropped on a list view. Dropping on a list body moves the row's data
    ''' object to the end of the list. Dropping on a cell swaps it with that cell's item. The grid's
    ''' CurrentRow index is taken as the dragged row's index.
    ''' </summary>
    Private Sub GridView_PreviewDragDropService(ByVal sender As Object, ByVal e As RadDropEventArgs)
        Dim loException As New R_Common.R_Exception
        Try

            Dim loDetailCell As DetailListViewDataCellElement = TryCast(e.HitTarget, DetailListViewDataCellElement)
            Dim loDetail As DetailListViewElement = TryCast(e.HitTarget, DetailListViewElement)
            Dim loDragedRow As GridDataRowElement = TryCast(e.DragInstance, GridDataRowElement)

            ' Only drops of grid data rows are handled here.
            If loDragedRow Is Nothing Then Exit Sub

            Dim loSourceListView As R_RadListView = Nothing

            Dim luData As Object = Nothing
            Try
                luData = DirectCast(loDragedRow, GridRowElement).RowInfo.DataBoundItem
            Catch ex As Exception
                e.Handled = False
                Exit Sub
            End Try

            If Not loDetail Is Nothing Then loSourceListView = TryCast(CType(CType(CType(loDetail, DetailListViewElement).ViewElement, RadElement).ElementTree, RadElementTree).Control, R_RadListView)
            If Not loDetailCell Is Nothing Then loSourceListView = TryCast(CType(CType(loDetailCell.RowElement.Data.Owner, RadElement).ElementTree, RadElementTree).Control, R_RadListView)

            ' Every list linked to this grid attaches its own handler. Only the list under the
            ' cursor handles the drop.
            If Not loSourceListView Is Nothing AndAlso Me.Name <> loSourceListView.Name Then Exit Sub

            ' The argument names the list view as target and the grid as source, the reverse of
            ' the list-to-grid case.
            Dim loArg As New R_SwapItemEventArgs(loSourceListView, Me._RadGridView)

            Dim loSourceItem As ListViewDataItem = Nothing
            Dim liSourceIndex As Integer = 0

            If Not loDetail Is Nothing Then
                loSourceListView = TryCast(CType(CType(CType(loDetail, DetailListViewElement).ViewElement, RadElement).ElementTree, RadElementTree).Control, R_RadListView)
                liSourceIndex = loSourceListView.Items.Count
                With loArg
                    .R_TargetRow = loSourceItem
                    .R_SelectedRow = luData
                    .R_TargetIndex = liSourceIndex
                    ' R_SourceIndex is read from CurrentRow, which is taken to be the dragged row.
                    .R_SourceIndex = Me._RadGridView.CurrentRow.Index
                    .R_Cancel = False
                End With

                RaiseEvent R_SwapItem(sender, loArg)
            End If

            If Not loDetailCell Is Nothing Then
                loSourceListView = TryCast(CType(CType(loDetailCell.RowElement.Data.Owner, RadElement).ElementTree, RadElementTree).Control, R_RadListView)
                loSourceItem = loDetailCell.RowElement.Data
                liSourceIndex = loDetailCell.Row.ListView.Items.IndexOf(loSourceItem)

                With loArg
                    .R_TargetRow = loSourceItem.DataBoundItem
                    .R_SelectedRow = luData
                    .R_TargetIndex = liSourceIndex
                    .R_SourceIndex = Me._RadGridView.CurrentRow.Index
                    .R_Cancel = False
                End With

                RaiseEvent R_SwapItem(sender, loArg)
            End If

            If loArg.R_Cancel Then
                e.Handled = False
                Exit Sub
            End If

            ' Dropped on a list body: the row's data object is removed from the grid's DataSource
            ' and appended to the list.
            If Not loDetail Is Nothing Then _MoveItem(loSourceListView, Me._RadGridView, luData)

            ' Dropped on a cell: the list and grid names differ, so _SwapItem performs the
            ' cross-list exchange, with the cell's item going to CurrentRow's index in the grid.
            If Not loDetailCell Is Nothing Then _SwapItem(loSourceListView, Me._RadGridView, loSourceItem.DataBoundItem, luData, liSourceIndex, Me._RadGridView.CurrentRow.Index)

            Dim loArgAfter As New R_AfterSwapItemEventArgs(loSourceListView, Me._RadGridView)
            RaiseEvent R_AfterSwapItem(sender, loArgAfter)

        Catch ex As Exception
            loException.Add(ex)
        End Try

        ' As in the other drop handler, an error leaves the drop unhandled and is shown through
        ' the host R_FormBase.
        If loException.Haserror Then
            e.Handled = False
            CType(Me.FindForm, R_FormBase).R_DisplayException(loException)
        End If

    End Sub

End Class
