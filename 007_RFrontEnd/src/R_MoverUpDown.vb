' Moves data-bound items between a source grid and a target grid through four buttons, and records
' the net change in two pending lists. Each move goes through CollectAdd or CollectRemove. These
' suspend both grid refreshes, transfer the bound objects between data sources, update the lists
' and then recompute button state. Assigning a grid gives it a reference back to this mover. At
' runtime, EndInit configures both grids, hooks their binding-complete events to set button state,
' and loads button tooltips.
Option Compare Text
Imports System.ComponentModel
Imports Telerik.WinControls.UI
Public Class R_MoverUpDown
    Implements ISupportInitialize


    ''' <summary>
    ''' Objects moved into the target that were not previously moved out of it. Moving an object
    ''' back cancels its entry here instead of adding it to _oCollectionRemove. For example, moving
    ''' X down and then up leaves X in neither list.
    ''' </summary>
    Public _oCollectionAdd As New List(Of Object)
    ''' <summary>
    ''' Objects moved out of the target that were not first added through this control, so only
    ''' removals of originally bound items stay here.
    ''' </summary>
    Public _oCollectionRemove As New List(Of Object)
    Private _SourceGrid As R_RadGridViewDragDrop = Nothing
    Private _TargetGrid As R_RadGridViewDragDrop = Nothing
    Private _AddButton As R_RadButton = Me.rrbAdd
    Private _RemoveButton As R_RadButton = Me.rrbRemove
    Private _AddAllButton As R_RadButton = Me.rrbAddAll
    Private _RemoveAllButton As R_RadButton = Me.rrbRemoveAll

    <Category("Sollania FrontEnd Library")> _
    Public Property R_SourceGrid() As R_RadGridViewDragDrop
        Get
            Return _SourceGrid
        End Get
        Set(ByVal value As R_RadGridViewDragDrop)
            _SourceGrid = value
            ' The value must not be Nothing, because the back-reference is set on it immediately.
            _SourceGrid._MoverUpDown = Me
        End Set
    End Property

    <Category("Sollania FrontEnd Library")> _
    Public Property R_TargetGrid() As R_RadGridViewDragDrop
        Get
            Return _TargetGrid
        End Get
        Set(ByVal value As R_RadGridViewDragDrop)
            _TargetGrid = value
            ' The same precondition applies here: the back-reference requires a non-Nothing grid.
            _TargetGrid._MoverUpDown = Me
        End Set
    End Property

    <Browsable(False)> _
    Friend Sub CollectAdd(ByVal poListEntity As List(Of GridViewRowInfo))
        ' Refresh is suspended on both grids while items shuffle. The Finally block restores it
        ' even if a move throws.
        _SourceGrid.BeginUpdate()
        _TargetGrid.BeginUpdate()
        Try
        ' Rows are handled from last to first, so rows A, B, C are processed as C, then B, then A.
        For lcounter As Integer = poListEntity.Count - 1 To 0 Step -1
            Dim loTempGridRow As GridViewRowInfo
            loTempGridRow = poListEntity(lcounter)
            ' Only data rows move; rows of any other GridViewRowInfo type are skipped without
            ' touching either list.
            If TypeOf loTempGridRow Is GridViewDataRowInfo Then
                If _oCollectionRemove.Contains(loTempGridRow.DataBoundItem) Then
                    _oCollectionRemove.Remove(loTempGridRow.DataBoundItem)
                Else
                    _oCollectionAdd.Add(loTempGridRow.DataBoundItem)
                End If

                ' The bound object itself is moved between the two data sources, so both grids see
                ' the same instance.
                _SourceGrid.DataSource.Remove(loTempGridRow.DataBoundItem)
                _TargetGrid.DataSource.Add(loTempGridRow.DataBoundItem)
            End If
        Next
        Finally
            _SourceGrid.EndUpdate(True)
            _TargetGrid.EndUpdate(True)
        End Try
        ' Runs after EndUpdate so the counts reflect the completed move.
        EnableDisableButton()
    End Sub

    <Browsable(False)> _
    Friend Sub CollectRemove(ByVal poListEntity As List(Of GridViewRowInfo))
        _SourceGrid.BeginUpdate()
        _TargetGrid.BeginUpdate()
        Try
        ' Mirrors CollectAdd in the opposite direction, processing rows from last to first.
        For lcounter As Integer = poListEntity.Count - 1 To 0 Step -1
            Dim loTempGridRow As GridViewRowInfo
            loTempGridRow = poListEntity(lcounter)
            If TypeOf loTempGridRow Is GridViewDataRowInfo Then
                ' An object added earlier is simply dropped from the add list, so an add followed
                ' by a remove records nothing.
                If _oCollectionAdd.Contains(loTempGridRow.DataBoundItem) Then
                    _oCollectionAdd.Remove(loTempGridRow.DataBoundItem)
                Else
                    _oCollectionRemove.Add(loTempGridRow.DataBoundItem)
                End If

                _TargetGrid.DataSource.Remove(loTempGridRow.DataBoundItem)
                _SourceGrid.DataSource.Add(loTempGridRow.DataBoundItem)
            End If
        Next
        Finally
            _SourceGrid.EndUpdate(True)
            _TargetGrid.EndUpdate(True)
        End Try
        EnableDisableButton()
    End Sub

    Friend Sub EnableDisableButton()

        ' Does nothing until both grids have data sources, so the buttons keep whatever state they
        ' had.
        If _SourceGrid.DataSource IsNot Nothing AndAlso _TargetGrid.DataSource IsNot Nothing Then
            ' The add buttons are enabled only while the source has at least one item.
            If _SourceGrid.DataSource.Count <= 0 Then
                rrbAdd.Enabled = False
                rrbAddAll.Enabled = False
            Else
                rrbAdd.Enabled = True
                rrbAddAll.Enabled = True
            End If

            ' The remove buttons follow the target count the same way.
            If _TargetGrid.DataSource.Count <= 0 Then
                rrbRemove.Enabled = False
                rrbRemoveAll.Enabled = False
            Else
                rrbRemove.Enabled = True
                rrbRemoveAll.Enabled = True
            End If
        End If

    End Sub

    Private Sub rrbAddAll_Click(sender As System.Object, e As System.EventArgs) Handles rrbAddAll.Click

        Try
            ' Snapshots every source row, including non-data rows, which CollectAdd then filters
            ' out.
            CollectAdd(_SourceGrid.Rows.ToList)
        Catch ex As Exception
            ' Errors are reported in a message box and not rethrown.
            MsgBox("R_Mover - AddAll_Click - " & ex.Message.ToString.Trim, MsgBoxStyle.Critical, "R_Mover")
        End Try
    End Sub

    Private Sub rrbAdd_Click(sender As System.Object, e As System.EventArgs) Handles rrbAdd.Click

        Try
            Dim loSelectedList As List(Of GridViewRowInfo)
            ' The selection plus the current row, since the current row may not be selected. The
            ' Contains check keeps the current row from being processed twice.
            loSelectedList = _SourceGrid.SelectedRows.ToList
            If Not IsNothing(_SourceGrid.CurrentRow) Then
                Dim loCurrent As GridViewRowInfo
                loCurrent = _SourceGrid.CurrentRow
                If Not loSelectedList.Contains(loCurrent) Then
                    loSelectedList.Add(loCurrent)
                End If
            End If

            CollectAdd(loSelectedList)
        Catch ex As Exception
            MsgBox("R_Mover - Add_Click - " & ex.Message.ToString.Trim, MsgBoxStyle.Critical, "R_Mover")
        End Try

    End Sub

    Private Sub rrbRemove_Click(sender As System.Object, e As System.EventArgs) Handles rrbRemove.Click

        Try
            Dim loSelectedList As List(Of GridViewRowInfo)
            ' The same selection-plus-current-row rule is applied to the target grid.
            loSelectedList = _TargetGrid.SelectedRows.ToList
            If Not IsNothing(_TargetGrid.CurrentRow) Then
                Dim loCurrent As GridViewRowInfo
                loCurrent = _TargetGrid.CurrentRow
                If Not loSelectedList.Contains(loCurrent) Then
                    loSelectedList.Add(loCurrent)
                End If
            End If
            CollectRemove(loSelectedList)
        Catch ex As Exception
            MsgBox("R_Mover - Remove_Click - " & ex.Message.ToString.Trim, MsgBoxStyle.Critical, "R_Mover")
        End Try

    End Sub

    Private Sub rrbRemoveAll_Click(sender As System.Object, e As System.EventArgs) Handles rrbRemoveAll.Click

        Try
            ' Snapshots every target row and moves all data rows back to the source.
            CollectRemove(_TargetGrid.Rows.ToList)
        Catch ex As Exception
            MsgBox("R_Mover - RemoveAll_Click - " & ex.Message.ToString.Trim, MsgBoxStyle.Critical, "R_Mover")
        End Try
    End Sub


    ''' <summary>
    ''' Intentionally empty; all setup waits for EndInit, after the designer has assigned both grid
    ''' properties.
    ''' </summary>
    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit

    End Sub
    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        ' Setup is skipped in the designer. A missing grid only triggers a warning, and the other
        ' grid is still configured.
        If Not DesignMode Then

            If _SourceGrid Is Nothing Then
                MsgBox("You have to choose Source Grid for mover", MsgBoxStyle.Critical, "R_Mover")
            Else
                _SourceGrid.ShowGroupPanel = False
                _SourceGrid.AllowAddNewRow = False
                ' The group panel and the new-row line are hidden so every visible row is a
                ' movable data row.
                _SourceGrid.AutoSizeColumnsMode = Telerik.WinControls.UI.GridViewAutoSizeColumnsMode.Fill
            End If

            If _TargetGrid Is Nothing Then
                MsgBox("You have to choose Target Grid for mover", MsgBoxStyle.Critical, "R_Mover")
            Else
                _TargetGrid.AllowAddNewRow = False
                _TargetGrid.ShowGroupPanel = False
                _TargetGrid.AutoSizeColumnsMode = Telerik.WinControls.UI.GridViewAutoSizeColumnsMode.Fill
            End If

            ' Each handler refreshes only its own pair of buttons. This way, one grid rebinding
            ' updates state even if the other grid has no data source yet, which
            ' EnableDisableButton would not handle.
            If _SourceGrid IsNot Nothing Then AddHandler _SourceGrid.DataBindingComplete, AddressOf _DataBindingSourceComplete
            If _TargetGrid IsNot Nothing Then AddHandler _TargetGrid.DataBindingComplete, AddressOf _DataBindingTargetComplete

            ' Tooltip texts are looked up by key from the message resource.
            Me.rrbAddAll.ButtonElement.ToolTipText = R_Common.R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), "_BottomAll", Nothing, "R_FrontEnd_msgrsc")
            Me.rrbAdd.ButtonElement.ToolTipText = R_Common.R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), "_Bottom", Nothing, "R_FrontEnd_msgrsc")
            Me.rrbRemove.ButtonElement.ToolTipText = R_Common.R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), "_Top", Nothing, "R_FrontEnd_msgrsc")
            Me.rrbRemoveAll.ButtonElement.ToolTipText = R_Common.R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), "_TopAll", Nothing, "R_FrontEnd_msgrsc")


        End If


    End Sub
    Private Sub _DataBindingSourceComplete(sender As Object, e As GridViewBindingCompleteEventArgs)
        ' If the grid is bound to Nothing, the buttons keep their previous state.
        If _SourceGrid.DataSource Is Nothing Then Return
        If _SourceGrid.DataSource.Count <= 0 Then
            rrbAdd.Enabled = False
            rrbAddAll.Enabled = False
        Else
            rrbAdd.Enabled = True
            rrbAddAll.Enabled = True
        End If
    End Sub
    Private Sub _DataBindingTargetComplete(sender As Object, e As GridViewBindingCompleteEventArgs)
        ' The same rule applies for the target grid and the remove buttons.
        If _TargetGrid.DataSource Is Nothing Then Return
        If _TargetGrid.DataSource.Count <= 0 Then
            rrbRemove.Enabled = False
            rrbRemoveAll.Enabled = False
        Else
            rrbRemove.Enabled = True
            rrbRemoveAll.Enabled = True
        End If
    End Sub
End Class
