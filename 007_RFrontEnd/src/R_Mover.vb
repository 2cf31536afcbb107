' Moves data-bound items between a source grid and a target grid with four buttons, and keeps a
' net record of what the target gained and lost. Assigning either grid property stores this mover
' on that grid. Moves go through CollectAdd or CollectRemove, which ask both grids to validate,
' then move the bound objects between the two DataSource collections, update the two change lists
' and refresh the buttons. At runtime EndInit sets up both grids, hooks their binding-complete
' events and sets the button tooltips, so both grid properties must be set before it runs.
Option Compare Text
Imports Telerik.WinControls.UI
Public Class R_Mover
    Inherits System.Windows.Forms.UserControl
    Implements System.ComponentModel.ISupportInitialize
    ''' <summary>
    ''' Objects moved into the target that were not earlier taken out of it. Together with
    ''' _oCollectionRemove this is a net change set: an object moved right and then back left ends
    ''' up in neither list.
    ''' </summary>
    Friend _oCollectionAdd As New List(Of Object)
    ''' <summary>
    ''' Objects moved out of the target that were not earlier added by this mover; kept in step with
    ''' _oCollectionAdd by CollectAdd and CollectRemove.
    ''' </summary>
    Friend _oCollectionRemove As New List(Of Object)

    Private _SourceGrid As R_RadGridViewDragDrop = Nothing
    Private _TargetGrid As R_RadGridViewDragDrop = Nothing

    Private _AddButton As R_RadButton = rrbAdd
    Private _RemoveButton As R_RadButton = rrbRemove
    Private _AddAllButton As R_RadButton = rrbAddAll
    Private _RemoveAllButton As R_RadButton = rrbRemoveAll


    <ComponentModel.Category("Sollania FrontEnd Library")> _
     Public Property R_SourceGrid() As R_RadGridViewDragDrop
        Get
            Return _SourceGrid
        End Get
        Set(value As R_RadGridViewDragDrop)
            _SourceGrid = value
            ' Stores a back-reference to this mover on the assigned grid.
            _SourceGrid._Mover = Me
        End Set
    End Property


    <ComponentModel.Category("Sollania FrontEnd Library")> _
    Public Property R_TargetGrid() As R_RadGridViewDragDrop
        Get
            Return _TargetGrid
        End Get
        Set(value As R_RadGridViewDragDrop)
            _TargetGrid = value
            _TargetGrid._Mover = Me
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Friend Sub CollectAdd(poListEntity As List(Of GridViewRowInfo))
        ' The grid losing rows validates first with Remove, then the receiving grid validates with
        ' Insert. If either sets the cancel flag, nothing moves and the buttons are left as they
        ' are.
        Dim llCancel = False

        _SourceGrid.R_Validate(R_eMoverStatus.Remove, poListEntity, llCancel)

        If llCancel = True Then
            Return
        End If

        llCancel = False

        _TargetGrid.R_Validate(R_eMoverStatus.Insert, poListEntity, llCancel)

        If llCancel = True Then
            Return
        End If

        ' EndUpdate sits in Finally, so both grids resume updating even if a data source call
        ' throws during the move.
        _SourceGrid.BeginUpdate()
        _TargetGrid.BeginUpdate()
        Try
        ' Walks the list backwards, so for rows A, B, C the target receives C, then B, then A.
        For liidx = poListEntity.Count - 1 To 0 Step -1
            Dim loItemToMove As GridViewRowInfo
            loItemToMove = poListEntity(liidx)
            ' Only data rows move; rows of any other kind in the list are skipped.
            If TypeOf (loItemToMove) Is Telerik.WinControls.UI.GridViewDataRowInfo Then
                ' Moving back an object that an earlier remove took out cancels that removal
                ' instead of recording an addition. For example, remove X gives Remove = [X], then
                ' add X gives Remove = [] and Add = [].
                If _oCollectionRemove.Contains(loItemToMove.DataBoundItem) Then
                    _oCollectionRemove.Remove(loItemToMove.DataBoundItem)
                Else
                    _oCollectionAdd.Add(loItemToMove.DataBoundItem)
                End If
                ' The bound object itself is moved, so it leaves one collection and joins the
                ' other as the same reference.
                _SourceGrid.DataSource.Remove(loItemToMove.DataBoundItem)
                _TargetGrid.DataSource.Add(loItemToMove.DataBoundItem)

            End If
        Next
        Finally
            _SourceGrid.EndUpdate(True)
            _TargetGrid.EndUpdate(True)
        End Try

        EnableDisableButton()

    End Sub

    <System.ComponentModel.Browsable(False)> _
    Friend Sub CollectRemove(poListEntity As List(Of GridViewRowInfo))
        Dim llCancel = False

        ' Mirror of CollectAdd with the roles swapped: the target validates the removal, then the
        ' source validates the insert.
        _TargetGrid.R_Validate(R_eMoverStatus.Remove, poListEntity, llCancel)

        If llCancel = True Then
            Return
        End If

        llCancel = False

        _SourceGrid.R_Validate(R_eMoverStatus.Insert, poListEntity, llCancel)

        If llCancel = True Then
            Return
        End If

        _SourceGrid.BeginUpdate()
        _TargetGrid.BeginUpdate()
        Try
        For liidx = poListEntity.Count - 1 To 0 Step -1
            Dim loItemToMove As GridViewRowInfo
            loItemToMove = poListEntity(liidx)
            If TypeOf (loItemToMove) Is Telerik.WinControls.UI.GridViewDataRowInfo Then
                ' Taking out an object that this mover added only undoes that addition; otherwise
                ' the object is recorded as removed from the target.
                If _oCollectionAdd.Contains(loItemToMove.DataBoundItem) Then
                    _oCollectionAdd.Remove(loItemToMove.DataBoundItem)
                Else
                    _oCollectionRemove.Add(loItemToMove.DataBoundItem)
                End If
                _TargetGrid.DataSource.Remove(loItemToMove.DataBoundItem)
                _SourceGrid.DataSource.Add(loItemToMove.DataBoundItem)
            End If
        Next
        Finally
            _SourceGrid.EndUpdate(True)
            _TargetGrid.EndUpdate(True)
        End Try

        EnableDisableButton()
    End Sub

    Friend Sub EnableDisableButton()
        ' Does nothing until both grids have a data source. After that, Add and AddAll follow
        ' whether the source has items, and Remove and RemoveAll follow whether the target has
        ' items.
        If _SourceGrid.DataSource IsNot Nothing AndAlso _TargetGrid.DataSource IsNot Nothing Then
            If _SourceGrid.DataSource.Count <= 0 Then
                rrbAdd.Enabled = False
                rrbAddAll.Enabled = False
            Else
                rrbAdd.Enabled = True
                rrbAddAll.Enabled = True
            End If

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

            ' ToList takes a copy of the rows, so removing their objects from the data source
            ' during the move does not change the list being looped over.
            CollectAdd(_SourceGrid.ChildRows.ToList)

        Catch ex As Exception
            ' Any failure is shown in a message box instead of escaping the click handler.
            MsgBox("R_Mover - AddAll_Click - " & ex.Message.ToString.Trim, MsgBoxStyle.Critical, "R_Mover")
        End Try
    End Sub

    Private Sub rrbAdd_Click(sender As System.Object, e As System.EventArgs) Handles rrbAdd.Click

        Try
            Dim loRowToMoveList As List(Of GridViewRowInfo)
            ' Moves the selected rows plus the current row, which is added only if it is not
            ' already selected, so a focused row that is not selected still moves.
            loRowToMoveList = _SourceGrid.SelectedRows.ToList

            If Not IsNothing(_SourceGrid.CurrentRow) Then
                Dim loCurrRow = _SourceGrid.CurrentRow
                If Not loRowToMoveList.Contains(loCurrRow) Then
                    loRowToMoveList.Add(loCurrRow)
                End If
            End If

            CollectAdd(loRowToMoveList)
        Catch ex As Exception
            MsgBox("R_Mover - Add_Click - " & ex.Message.ToString.Trim, MsgBoxStyle.Critical, "R_Mover")
        End Try
    End Sub


    Private Sub rrbRemove_Click(sender As System.Object, e As System.EventArgs) Handles rrbRemove.Click
        Try
            Dim loRowToMoveList As List(Of GridViewRowInfo)
            loRowToMoveList = _TargetGrid.SelectedRows.ToList

            If Not IsNothing(_TargetGrid.CurrentRow) Then
                Dim loCurrRow = _TargetGrid.CurrentRow
                If Not loRowToMoveList.Contains(loCurrRow) Then
                    loRowToMoveList.Add(loCurrRow)
                End If
            End If

            CollectRemove(loRowToMoveList)
        Catch ex As Exception
            MsgBox("R_Mover - Remove_Click - " & ex.Message.ToString.Trim, MsgBoxStyle.Critical, "R_Mover")
        End Try
    End Sub
    Private Sub rrbRemoveAll_Click(sender As System.Object, e As System.EventArgs) Handles rrbRemoveAll.Click
        Try

            CollectRemove(_TargetGrid.ChildRows.ToList)

        Catch ex As Exception
            MsgBox("R_Mover - RemoveAll_Click - " & ex.Message.ToString.Trim, MsgBoxStyle.Critical, "R_Mover")
        End Try
    End Sub
    ''' <summary>
    ''' Left empty; all setup happens in EndInit, after the designer has set the grid properties.
    ''' </summary>
    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit

    End Sub
    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        ' Skipped in the designer. At runtime a missing grid is only reported in a message box,
        ' and setup still goes ahead for the other grid.
        If DesignMode = False Then
            If _SourceGrid Is Nothing Then
                MsgBox("You have to choose Source Grid for mover", MsgBoxStyle.Critical, "R_Mover")
            Else
                ' Hides the group panel, turns off the new-row line and makes the columns fill the
                ' grid width; the target gets the same settings below.
                _SourceGrid.ShowGroupPanel = False
                _SourceGrid.AllowAddNewRow = False
                _SourceGrid.AutoSizeColumnsMode = Telerik.WinControls.UI.GridViewAutoSizeColumnsMode.Fill
            End If

            If _TargetGrid Is Nothing Then
                MsgBox("You have to choose Target Grid for mover", MsgBoxStyle.Critical, "R_Mover")
            Else
                _TargetGrid.AllowAddNewRow = False
                _TargetGrid.ShowGroupPanel = False
                _TargetGrid.AutoSizeColumnsMode = Telerik.WinControls.UI.GridViewAutoSizeColumnsMode.Fill
            End If

            If _SourceGrid IsNot Nothing Then
                ' Rebinding a grid then refreshes its pair of buttons through the handlers at the
                ' end of the class.
                AddHandler _SourceGrid.DataBindingComplete, AddressOf _DataBindingSourceComplete
            End If
            If _TargetGrid IsNot Nothing Then
                AddHandler _TargetGrid.DataBindingComplete, AddressOf _DataBindingTargetComplete
            End If

            ' Each tooltip text comes from the message resource set, looked up by key.
            rrbAddAll.ButtonElement.ToolTipText = R_Common.R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), "_RightAll", Nothing, "R_FrontEnd_msgrsc")
            rrbAdd.ButtonElement.ToolTipText = R_Common.R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), "_Right", Nothing, "R_FrontEnd_msgrsc")
            rrbRemove.ButtonElement.ToolTipText = R_Common.R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), "_Left", Nothing, "R_FrontEnd_msgrsc")
            rrbRemoveAll.ButtonElement.ToolTipText = R_Common.R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), "_LeftAll", Nothing, "R_FrontEnd_msgrsc")
        End If
    End Sub

    Private Sub _DataBindingSourceComplete(ByVal sender As Object, ByVal e As GridViewBindingCompleteEventArgs)
        ' Covers the source half of EnableDisableButton. Unlike that method, it does not require
        ' the target to have a data source.
        If _SourceGrid.DataSource Is Nothing Then Return
        If _SourceGrid.DataSource.Count <= 0 Then
            rrbAdd.Enabled = False
            rrbAddAll.Enabled = False
        Else
            rrbAdd.Enabled = True
            rrbAddAll.Enabled = True
        End If
    End Sub
    Private Sub _DataBindingTargetComplete(ByVal sender As Object, ByVal e As GridViewBindingCompleteEventArgs)
        ' Target counterpart: an empty target turns off Remove and RemoveAll, and a missing data
        ' source leaves both as they are.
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
