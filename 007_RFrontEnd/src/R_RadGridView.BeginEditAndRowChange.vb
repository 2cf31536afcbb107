' Runs the edit lifecycle of the grid through four event handlers that share the mode field
' _eGridMode, the first-add and first-edit flags, and three groups of permission flags: original,
' grid-level and access. DataBindingComplete resets the grid-level add, edit and delete
' permissions from their original values and asks handlers to narrow them. CurrentRowChanged
' combines those with row-level checks and sets column and cell read-only state for the row just
' entered. CellBeginEdit enters Add or Edit mode once per row, reloads an edited row from the
' service and takes a form lock for detail grids. On any failure it unlocks, cancels the edit and
' cleans up. Option Compare Text makes string comparisons here case-insensitive, including the
' "ExtensionData" property-name check.
Option Compare Text

Imports System.Reflection
Imports System.Windows.Forms
Imports System.ComponentModel
Imports Telerik.WinControls.Primitives
Imports Telerik.WinControls.UI
Imports R_Common

Partial Public Class R_RadGridView
    Inherits RadGridView
    Implements R_IFontType

#Region "Definition"

#Region "Variable"

    '=== Dihide jadi 2 variable untuk Keperluan Check Grid Mode, Add/Edit/Delete==
    'Tujuannya supaya bisa mengaktifkan kembali AllowAdd/Edit/Delete jika mode masih di Normal
    'Setelh ada fitur Method On Cell Edit, maka tidak perlu 2 variable, cukup gunakan masing-masing 1. Sementara tetap dipakai 2.  
    '=============================
    '=============================

    'Menyatakan bahwa apakah cell sedang hyperlink click atau tidak
    'Hal ini digunakan untuk melakukan pencegahan agar user tidak mengedit cell hyperlink

#End Region 'Variable

#Region "Property"

#End Region 'Property

#Region "Event"

    'Set AllowAdd karena databinding complete

    'Set AllowEdit karena databinding complete

    'Set AllowDelete karena databinding complete

    'Set AllowAdd karena perpindahan curowRow baris masih baru

    'Set AllowAdd karena perpindahan curowRow baris masih baru

    'Set AllowDelete karena perpindahan curowRow baris masih baru

    'Set Allow add sebelum data akan ditambahkan dari pencetan Tombol add di grid

    'Set Allow Edit sebelum data akan diedit dengan cara memencet cell di grid yang akan diedit

    'menentukan nilai pada Property browsable - ReadOnly  => Down 
    'ipObject => nilai yang sudah terpilih
    'ipCells => menampung Column - Cell di Grid

    'menentukan nilai pada Property browsable - ReadOnly  => Down 
    'ipCells => menampung Column - Cell di Grid
    'ipColumns => menampung Semua Column

    'menentukan nilai pada Property browsable - ReadOnly  => Down 
    'ipCells => menampung Column - Cell di Grid
    'ipColumns => menampung Semua Column

    'pada saat curowRow berubah (barisUp-Down) sambil menampilkan data
    'menentukan nilai pada Property browsable - ReadOnly  => Down 
    'custom menampilkan data
    'ipObject => nilai yang sudah terpilih
    'ipCells => menampung Column - Cell di Grid
    'ipColumns => menampung Semua Column        

    'Mengembalikan hasil kiriman dari service utnuk ditampilkan di dalam grid
    'ipParam => parameter 
    'ipResult => hasil data dari service

#End Region 'Event

#End Region 'Definition

#Region "Implement Event"

    ''' <summary>
    ''' Starts Add or Edit mode the first time a cell of a new or existing row enters edit. Grids in
    ''' design mode and Navigator grids are left to the base grid's default behaviour.
    ''' </summary>
    Protected Sub R_RadGridView_CellBeginEdit(ByVal sender As Object, ByVal e As Telerik.WinControls.UI.GridViewCellCancelEventArgs) Handles Me.CellBeginEdit
        If Me.DesignMode OrElse Me.R_GridType = R_eGridType.Navigator Then
            Exit Sub
        End If

        ' Errors are collected here and shown once at the end, and only if at least one was added.
        ' The checkbox path is the exception, because it reports its own errors before leaving.
        Dim loEx As New R_Exception

        Try
            ' Compares exact types, so only the grid's new-row placeholder takes the Add path;
            ' other row types fall through to the data or hierarchy test below.
            If e.Row.GetType.Equals(GetType(GridViewNewRowInfo)) Then

                ' The setup runs only for the first cell edited in a new row, because the flag is
                ' cleared right after. Later cells of the same new row skip the veto, locking and
                ' GUID steps until the flag is set True again elsewhere.
                If _lFirstAdd = True Then

                    e.Row.Tag = ""

                    _eGridMode = R_eGridMode.Add
                    _lFirstAdd = False

                    ' The permission is seeded with the grid-level value and read back after the
                    ' event, so a handler that clears it vetoes the add.
                    _lAllowBeforeAdd = _lAllowGridAdd
                    RaiseEvent R_BeforeAdd(_lAllowBeforeAdd)

                    'and also don't forget to cancel edit, if not, there will be nothing happen and just a scare error will show
                    'Alert-208
                    If Not _lAllowBeforeAdd Then
                        e.Cancel = True
                        _CleanUp()
                        Me.CancelEdit()
                        Exit Sub
                    End If

                    Select Case Me.R_GridType
                        Case R_eGridType.Detail
                            ' A detail grid whose conductor is not the header locks the header
                            ' conductor's current record, not the new row. This happens only when
                            ' the form did not already lock at find time. The record is cloned so
                            ' the lock call works on a copy of the header data.
                            If Not _ConductorGrid Is Nothing AndAlso (Not _ConductorGrid.R_IsHeader) Then
                                With _oForm
                                    If Not .R_FindWithLock Then

                                        Try
                                            Dim loLock As Boolean = False
                                            Dim loDataForLock As Object = Nothing

                                            If .R_ConductorHeader.R_GetCurrentData IsNot Nothing Then
                                                loDataForLock = .R_ConductorHeader.R_CloneCurrentData
                                            End If

                                            ' loLock receives the lock result: True marks the form
                                            ' as already locked, and False marks it unlocked and
                                            ' raises error EFC019.
                                            .R_LockUnlockSub(R_eLockUnlock.Lock, loDataForLock, loLock)

                                            If loLock = True Then
                                                .R_SetAlreadyLocked(True)
                                            Else
                                                .R_SetAlreadyLocked(False)
                                                Throw New Exception(R_ExternalException.R_GetClassError("EFC019", , , ).ErrDescp)
                                            End If
                                        Catch ex As Exception
                                            ' Cancels and cleans up, then rethrows so the outer
                                            ' Catch still runs its unlock, cancel and display
                                            ' steps.
                                            e.Cancel = True
                                            _CleanUp()
                                            Throw ex
                                        End Try
                                    End If
                                End With
                            End If
                    End Select

                    'message box column required
                    'ConductorGrid => buatan sendiri
                    If Not _ConductorGrid Is Nothing Then
                        ' Tells the conductor that the grid is now adding, so it can react to the
                        ' status change.
                        _ConductorGrid.R_NotifyAll(R_eGridStatus.Add)
                    End If

                    'ID Temp isi grid baru
                    _SetAddGUID()

                End If
            Else
                ' Existing data and hierarchy rows share this path; any other row type does
                ' nothing here apart from the predefined activation below.
                If e.Row.GetType.Equals(GetType(GridViewDataRowInfo)) Or e.Row.GetType.Equals(GetType(GridViewHierarchyRowInfo)) Then

                    ' A click on the checkbox select column toggles the value directly instead of
                    ' opening an editor, as long as the active editor is a checkbox editor.
                    If TypeOf (e.Column) Is R_GridViewCheckBoxSelectColumn Then
                        If TypeOf (e.ActiveEditor) Is RadCheckBoxEditor Then
                            ' Scroll positions are saved before BeginUpdate and restored in
                            ' Finally, so the view stays where the user clicked after the refresh.
                            Dim lVScrollValue As Integer = Me.TableElement.VScrollBar.Value
                            Dim lHScrollValue As Integer = TableElement.HScrollBar.Value
                            Me.BeginUpdate()
                            ' Cancelling keeps the editor closed; the toggle is applied by
                            ' assigning the cell value below.
                            e.Cancel = True

                            ' The new value is the inverse of the stored one: a cell holding True
                            ' becomes False, and one holding Nothing becomes True, since
                            ' CBool(Nothing) is False.
                            Dim lValue As Boolean = Not CBool(e.Row.Cells(e.ColumnIndex).Value)
                            Try
                                ' The Changing event can veto through R_Cancel. If it does not,
                                ' R_CheckBoxValueChanged is raised before the cell value is
                                ' actually written.
                                Dim ls As New R_CheckBoxValueChangingEventArgs(lValue, False, e.Row.Cells(e.ColumnIndex))

                                RaiseEvent R_CheckBoxValueChanging(sender, ls)

                                If Not ls.R_Cancel Then
                                    RaiseEvent R_CheckBoxValueChanged(lValue, Me.CurrentColumn)

                                    e.Row.Cells(e.ColumnIndex).Value = lValue
                                End If
                            Catch ex As Exception
                                ' Errors are shown here directly, because the Exit Sub below skips
                                ' the shared display at the end of the method.
                                loEx.Add(ex)
                                Me._oForm.R_DisplayException(loEx)
                            Finally
                                'RefreshGrid
                                Me.Invalidate()
                                ' EndUpdate runs in Finally, so the grid leaves update mode even
                                ' when a handler throws.
                                Me.EndUpdate()

                                Me.TableElement.VScrollBar.Value = lVScrollValue
                                Me.TableElement.HScrollBar.Value = lHScrollValue

                                Me._RefreshPagingElement(True)
                            End Try
                            ' Leaving here keeps a checkbox toggle from starting Edit mode or
                            ' reloading the row.
                            Exit Sub
                        End If
                    ElseIf TypeOf (e.Column) Is R_GridViewHyperlinkColumn Then
                        'Apabila sedang hyperlink click, maka jangan diperbolehkan untuk melakukan event "Begin Edit"
                        'Karena urgent, maka ditambal pencegahannya seperti ini dulu
                        'Alert-209
                        If _IsHyperlinkClick Then
                            ' The flag is reset, so only the one begin-edit that follows a
                            ' hyperlink click is blocked.
                            e.Cancel = True
                            _IsHyperlinkClick = False
                            Exit Sub
                        End If
                    End If

                    ' As with adding, the reload, veto and lock steps run only for the first cell
                    ' edited in a row; the flag is cleared right after the mode is set.
                    If _lFirstEdit Then
                        e.Row.Tag = ""

                        _eGridMode = R_eGridMode.Edit
                        '______________________________________________________________________________________________________________________

                        _lFirstEdit = False

                        'Untuk mendapatkan data  sebelum  before edit
                        Dim loClone As Object
                        Dim loResult As Object = Nothing
                        Dim loType As Type
                        Dim loTypeData As Type
                        Dim lsPropName As String = ""
                        Dim loGetProperty As PropertyInfo
                        Dim loGetValue As Object

                        ' The service handler gets a clone of the bound item and returns the fresh
                        ' record in loResult, which starts as Nothing.
                        loClone = DirectCast(R_Utility.Clone(e.Row.DataBoundItem), Object) 'Pecah referensi

                        RaiseEvent R_ServiceGetRecord(loClone, loResult)

                        ' The handler must return a single object: Nothing raises EFC017 and any
                        ' IList raises EFC023, and both end in the outer Catch, which cancels the
                        ' edit.
                        If loResult Is Nothing Then
                            Throw New Exception(R_ExternalException.R_GetClassError("EFC017", , , ).ErrDescp)
                        ElseIf TypeOf (loResult) Is IList Then
                            Throw New Exception(R_ExternalException.R_GetClassError("EFC023", , , ).ErrDescp)
                        End If

                        ' Copies the fresh record into the live bound item property by property,
                        ' matching by name through reflection. The result's type must expose each
                        ' property of the bound item's type other than ExtensionData, or
                        ' GetProperty returns Nothing and the lookup fails into the outer Catch.
                        loType = e.Row.DataBoundItem.GetType
                        loTypeData = loResult.GetType

                        For Each loGetProperty In loType.GetProperties
                            lsPropName = loGetProperty.Name.Trim

                            If lsPropName <> "ExtensionData" Then
                                loGetValue = loTypeData.GetProperty(lsPropName).GetValue(loResult, Nothing)

                                ' Null values are skipped. If the result has Name = Nothing, the
                                ' row keeps its current Name instead of being blanked.
                                If Not loGetValue Is Nothing Then
                                    loGetProperty.SetValue(e.Row.DataBoundItem, loGetValue, Nothing)
                                End If
                            End If

                        Next

                        'Before Edit (Keperluan untuk DataGrid)
                        _oBSOriginalBeforeEdit = DirectCast(R_Utility.Clone(e.Row.DataBoundItem), Object)  'Pecah referensi

                        ' The edit permission is seeded from the grid-level value, and the handler
                        ' below gets a clone of the refreshed row; clearing the flag vetoes the
                        ' edit.
                        _lAllowBeforeEdit = _lAllowGridEdit
                        '______________________________________________________________________________________________________________________

                        Dim loClone2 As Object = DirectCast(R_Utility.Clone(e.Row.DataBoundItem), Object)  'Pecah referensi
                        RaiseEvent R_BeforeEdit(loClone2, _lAllowBeforeEdit)

                        'and also don't forget to cancel edit, if not, there will be nothing happen and just a scare error will show
                        'Alert-208
                        If Not _lAllowBeforeEdit Then
                            ' Same veto handling as the add path: the event and the grid edit are
                            ' both cancelled and state is reset.
                            e.Cancel = True
                            _CleanUp()
                            Me.CancelEdit()
                            Exit Sub
                        Else
                            Select Case Me.R_GridType
                                Case R_eGridType.Detail
                                    If Not _ConductorGrid Is Nothing Then
                                        With _oForm
                                            If Not .R_FindWithLock Then
                                                Try
                                                    Dim loLock As Boolean = False
                                                    Dim loDataForLock As Object = Nothing
                                                    ' A header conductor locks the edited row itself. A
                                                    ' non-header conductor locks the header conductor's
                                                    ' current record, and only if one exists.
                                                    If _ConductorGrid.R_IsHeader = True Then
                                                        loDataForLock = DirectCast(R_Utility.Clone(e.Row.DataBoundItem), Object)  'Pecah referensi

                                                    Else
                                                        If .R_ConductorHeader.R_GetCurrentData IsNot Nothing Then
                                                            loDataForLock = .R_ConductorHeader.R_CloneCurrentData
                                                        End If
                                                    End If

                                                    ' A failed lock marks the form unlocked and raises
                                                    ' EFC020, which the inner Catch rethrows after
                                                    ' cancelling.
                                                    .R_LockUnlockSub(R_eLockUnlock.Lock, loDataForLock, loLock)

                                                    If loLock = True Then
                                                        .R_SetAlreadyLocked(True)
                                                    Else
                                                        .R_SetAlreadyLocked(False)
                                                        Throw New Exception(R_ExternalException.R_GetClassError("EFC020", , , ).ErrDescp)
                                                    End If
                                                Catch ex As Exception
                                                    ' Cancels and cleans up, then rethrows so the outer
                                                    ' Catch releases the lock and shows the error.
                                                    e.Cancel = True
                                                    _CleanUp()
                                                    Throw ex
                                                End Try
                                            End If
                                        End With
                                    End If
                            End Select

                        End If

                        'message box column required
                        'ConductorGrid => buatan sendiri 13
                        If Not _ConductorGrid Is Nothing Then
                            ' Tells the conductor that the grid is now editing, so it can react to
                            ' the status change.
                            _ConductorGrid.R_NotifyAll(R_eGridStatus.Edit)
                        End If

                    End If

                End If
            End If

            ' Predefined state on the conductor is switched on after any begin-edit that gets this
            ' far, including later cells where the first-add or first-edit block was skipped.
            If Not _ConductorGrid Is Nothing Then
                _ConductorGrid._SetActivePredefined(True)
            End If

        Catch ex As Exception
            ' Any failure above lands here. A lock is released only when the form reports one is
            ' held and locking was not done at find time, because a find-time lock belongs to row
            ' selection in CurrentRowChanged.
            loEx.Add(ex)

            With _oForm
                If .R_AlreadyLocked = True Then
                    If Not _ConductorGrid Is Nothing Then
                        If _ConductorGrid.R_IsHeader = True Then
                            If _oForm.R_FindWithLock Then
                            Else

                                ' New rows are not unlocked on the header branch, because the add
                                ' path only takes locks for non-header conductors. Existing data
                                ' and hierarchy rows release the lock on their own record.
                                If e.Row.GetType.Equals(GetType(GridViewNewRowInfo)) Then
                                Else
                                    If e.Row.GetType.Equals(GetType(GridViewDataRowInfo)) Or e.Row.GetType.Equals(GetType(GridViewHierarchyRowInfo)) Then
                                        Try
                                            Dim loLock As Boolean = False
                                            Dim loDataForLock As Object = Nothing

                                            loDataForLock = DirectCast(R_Utility.Clone(e.Row.DataBoundItem), Object)

                                            .R_LockUnlockSub(R_eLockUnlock.Unlock, loDataForLock, loLock)
                                            .R_SetAlreadyLocked(False)
                                        Catch ex2 As Exception
                                            ' A failed unlock is added beside the original error
                                            ' with its own code, so both appear in one display.
                                            loEx.Add("001", "GRIDVIEW.CellBeginEdit - Exception - " & ex2.Message)
                                        End Try
                                    End If

                                End If
                            End If
                        Else
                            If _oForm.R_FindWithLock Then
                            Else
                                Try
                                    Dim loLock As Boolean = False
                                    Dim loDataForLock As Object = Nothing
                                    ' A non-header conductor releases the lock on the header
                                    ' conductor's current record, which is what the add and edit
                                    ' paths locked.
                                    If .R_ConductorHeader.R_GetCurrentData IsNot Nothing Then
                                        loDataForLock = .R_ConductorHeader.R_CloneCurrentData
                                    End If
                                    .R_LockUnlockSub(R_eLockUnlock.Unlock, loDataForLock, loLock)
                                    .R_SetAlreadyLocked(False)
                                Catch ex2 As Exception
                                    loEx.Add("002", "GRIDVIEW.CellBeginEdit - Exception - " & ex2.Message)
                                End Try
                            End If
                        End If
                    End If
                Else
                End If
            End With


            ' On failure the conductor's predefined state is switched off, and both the begin-edit
            ' event and the grid edit are cancelled, so the grid returns to a non-editing state.
            If Not _ConductorGrid Is Nothing Then
                _ConductorGrid._SetActivePredefined(False)
            End If

            e.Cancel = True
            _CleanUp()
            Me.CancelEdit()


        End Try

        ' Collected errors, including unlock failures, are shown through the form once the edit
        ' has been cancelled.
        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If
    End Sub

    ''' <summary>
    ''' Recomputes row-level permissions and read-only state whenever the current row moves, and
    ''' loads the selected record into the conductor for Navigator grids.
    ''' </summary>
    Protected Sub R_RadGridView_CurrentRowChanged(ByVal sender As Object, ByVal e As CurrentRowChangedEventArgs) Handles Me.CurrentRowChanged
        ' Runs before the null check: landing on the new-row placeholder while the grid mode is
        ' None turns off adding. TypeOf on Nothing is False, so a null current row is not
        ' affected.
        If TypeOf (e.CurrentRow) Is GridViewNewRowInfo And Me.R_GridMode = R_eGridMode.None And (Not DesignMode) Then
            MasterTemplate.AllowAddNewRow = False
        End If

        If e.CurrentRow Is Nothing Then
            Exit Sub
        End If

        ' A grid in mode None, or one in design mode, gets no permission or lock handling on row
        ' change.
        If DesignMode OrElse R_GridMode = R_eGridMode.None Then
            Exit Sub
        End If

        Dim loEx As New R_Exception

        Try
            ' A Navigator grid reacts only to data rows and needs a conductor, or it raises
            ' EFC022.
            If Me.R_GridType = R_eGridType.Navigator Then
                If CType(sender, RadGridView).CurrentRow.GetType.Equals(GetType(GridViewDataRowInfo)) Then
                    If _Conductor Is Nothing Then
                        Throw New Exception(R_ExternalException.R_GetClassError("EFC022", , , ).ErrDescp)
                    Else
                        'ini untuk prevent apabila baru selesai klik redirect ke form detail
                        If Not _IsFromNavigator Then
                            ' The first selection, with no previous row and the conductor in
                            ' normal mode, does not load the entity. The _IsFromNavigator flag
                            ' suppresses exactly one load and is then reset.
                            If _Conductor.R_Mode = R_Conductor.e_Mode.NormalMode And e.OldRow Is Nothing Then

                            Else
                                _Conductor.R_GetEntity(e.CurrentRow.DataBoundItem, Me)
                            End If
                        Else
                            _IsFromNavigator = False
                        End If
                    End If
                End If
            Else
                ' Any row change on a non-Navigator grid puts the mode back to Normal, so a
                ' pending Add or Edit state does not carry over to the new row.
                _eGridMode = R_eGridMode.Normal
                If CType(sender, RadGridView).CurrentRow.GetType.Equals(GetType(GridViewNewRowInfo)) Then

                    ' Columns and cells are made read-only according to their add-enable setting,
                    ' using late binding on Object. Every cell's column must implement
                    ' R_IEnableGridViewColumn, or the cast throws and is reported through the
                    ' outer Catch.
                    For Each loCol As Object In Columns
                        loCol.ReadOnly = Not loCol.R_EnableADD
                    Next loCol
                    For Each loDataCell As Object In CurrentRow.Cells
                        loDataCell.ReadOnly = Not DirectCast(loDataCell.ColumnInfo, R_IEnableGridViewColumn).R_EnableADD
                    Next loDataCell

                    ' Adding is allowed only when the grid-level value, the row handler and the
                    ' access flag all agree. For example, True from the handler with access False
                    ' still gives AllowAddNewRow = False.
                    _lAllowCheckAdd = _lAllowGridAdd
                    RaiseEvent R_CheckAdd(_lAllowCheckAdd)

                    CType(sender, RadGridView).AllowAddNewRow = _lAllowCheckAdd And _lAccessAllowAddNewRow

                    RaiseEvent R_SetAddGridColumn(e.CurrentRow.Cells, Me.Columns)

                Else
                    If CType(sender, RadGridView).CurrentRow.GetType.Equals(GetType(GridViewDataRowInfo)) Then
                        ' Rows with no bound item skip all edit and delete handling.
                        If e.CurrentRow.DataBoundItem IsNot Nothing Then
                            ' Edit and delete are seeded from the grid-level values and checked
                            ' separately. Each handler gets its own fresh clone, so changes one
                            ' handler makes to its copy are not seen by the next.
                            _lAllowCheckEdit = _lAllowGridEdit
                            _lAllowCheckDelete = _lAllowGridDelete

                            Dim loClone As Object = DirectCast(R_Utility.Clone(e.CurrentRow.DataBoundItem), Object)

                            RaiseEvent R_CheckEdit(loClone, _lAllowCheckEdit)

                            loClone = DirectCast(R_Utility.Clone(e.CurrentRow.DataBoundItem), Object)

                            RaiseEvent R_CheckDelete(loClone, _lAllowCheckDelete)

                            ' As with adding, the final edit and delete permissions require both
                            ' the handler result and the matching access flag.
                            CType(sender, RadGridView).AllowEditRow = _lAllowCheckEdit And _lAccessAllowEditRow
                            CType(sender, RadGridView).AllowDeleteRow = _lAllowCheckDelete And _lAccessAllowDeleteRow

                            SetOldState()

                            ' Column and cell read-only state follows the edit-enable setting,
                            ' with the same late binding and interface cast as the add path.
                            For Each loCol As Object In Columns
                                loCol.ReadOnly = Not loCol.R_EnableEDIT
                            Next loCol
                            For Each loDataCell As Object In CurrentRow.Cells
                                loDataCell.ReadOnly = Not DirectCast(loDataCell.ColumnInfo, R_IEnableGridViewColumn).R_EnableEDIT
                            Next loDataCell

                            loClone = DirectCast(R_Utility.Clone(e.CurrentRow.DataBoundItem), Object) 'Pecah referensi

                            ' R_Display receives a clone of the data, the live cells of the
                            ' current row and the current mode, which is Normal at this point.
                            RaiseEvent R_Display(loClone, e.CurrentRow.Cells, R_GridMode)

                            loClone = DirectCast(R_Utility.Clone(e.CurrentRow.DataBoundItem), Object) 'Pecah referensi

                            RaiseEvent R_SetEditGridColumn(loClone, e.CurrentRow.Cells, Me.Columns)

                            Select Case Me.R_GridType
                                Case R_eGridType.Detail
                                    If Not _ConductorGrid Is Nothing Then
                                        ' A detail grid with a header conductor handles row locks
                                        ' here. With lock-at-find it locks the newly selected row;
                                        ' otherwise it releases the lock on the previous row, if
                                        ' there is one, and marks the form unlocked.
                                        If _ConductorGrid.R_IsHeader Then
                                            With _oForm
                                                Try
                                                    Dim loFindLock As Boolean = False
                                                    If .R_FindWithLock Then
                                                        .R_LockUnlockSub(R_eLockUnlock.Lock, DirectCast(R_Utility.Clone(e.CurrentRow.DataBoundItem), Object), loFindLock)

                                                        If loFindLock Then
                                                            .R_SetAlreadyLocked(True)
                                                            ' After a successful lock, the form's access value
                                                            ' is passed down to the conductor and its children.
                                                            CType(_ConductorGrid, R_IConductor).R_SetMeAndChildAccess(.R_Access)
                                                        Else
                                                            ' A failed lock raises EFC018. The Catch below then
                                                            ' marks the form unlocked and limits the conductor
                                                            ' and its children to access "V".
                                                            Throw New Exception(R_ExternalException.R_GetClassError("EFC018", , , ).ErrDescp)
                                                        End If
                                                    Else
                                                        If Not .R_FindWithLock Then
                                                            If e.OldRow IsNot Nothing AndAlso e.OldRow.DataBoundItem IsNot Nothing Then
                                                                .R_LockUnlockSub(R_eLockUnlock.Unlock, DirectCast(R_Utility.Clone(e.OldRow.DataBoundItem), Object), loFindLock)
                                                            End If
                                                            .R_SetAlreadyLocked(False)
                                                        End If
                                                    End If
                                                Catch ex As Exception
                                                    .R_SetAlreadyLocked(False)
                                                    CType(_ConductorGrid, R_IConductor).R_SetMeAndChildAccess("V")
                                                    loEx.Add(ex)
                                                End Try
                                            End With
                                        End If
                                    End If
                            End Select
                        End If
                    End If

                End If
            End If

        Catch ex As Exception
            loEx.Add(ex)

        End Try

        ' State is cleaned up before any collected error is shown.
        If loEx.Haserror Then
            _CleanUp()
            _oForm.R_DisplayException(loEx)
        End If

    End Sub

    ''' <summary>
    ''' Recomputes grid-level add, edit and delete permissions after each data bind. It starts from
    ''' the original values, so a restriction set by an earlier bind does not persist.
    ''' </summary>
    Protected Sub R_RadGridView_DataBindingComplete(ByVal sender As Object, ByVal e As GridViewBindingCompleteEventArgs) Handles Me.DataBindingComplete
        Dim loEx As New R_Exception

        Try
            If Not Me.DesignMode AndAlso (Not R_GridMode = R_eGridMode.None) Then
                Dim loClone As Object

                ' With a current bound row, handlers get a clone of the BindingSource's
                ' DataSource; otherwise they get a clone of its List. MyBase.DataSource must be a
                ' BindingSource, or the cast fails into the Catch.
                If Me.CurrentRow IsNot Nothing AndAlso Me.CurrentRow.DataBoundItem IsNot Nothing Then
                    loClone = DirectCast(R_Utility.Clone(CType(MyBase.DataSource, BindingSource).DataSource), Object)

                Else
                    loClone = DirectCast(R_Utility.Clone(CType(MyBase.DataSource, BindingSource).List), Object)

                End If

                ' The originals are restored before the three handlers run. Each result is then
                ' combined with its access flag, so access False keeps the grid locked for that
                ' action whatever the handler returns.
                _lAllowGridAdd = _lOriginalAllowGridAdd
                _lAllowGridEdit = _lOriginalAllowGridEdit
                _lAllowGridDelete = _lOriginalAllowGridDelete

                RaiseEvent R_CheckGridAdd(loClone, _lAllowGridAdd)

                CType(sender, RadGridView).AllowAddNewRow = _lAllowGridAdd And _lAccessAllowAddNewRow

                RaiseEvent R_CheckGridEdit(loClone, _lAllowGridEdit)

                CType(sender, RadGridView).AllowEditRow = _lAllowGridEdit And _lAccessAllowEditRow

                RaiseEvent R_CheckGridDelete(loClone, _lAllowGridDelete)

                CType(sender, RadGridView).AllowDeleteRow = _lAllowGridDelete And _lAccessAllowDeleteRow

                ''======================================

                If Not _ConductorGrid Is Nothing Then
                    ' Tells the conductor that the grid is back in Normal status after binding.
                    _ConductorGrid.R_NotifyAll(R_eGridStatus.Normal)
                End If
            End If
        Catch ex As Exception
            loEx.Add(ex)
        Finally
            ' Clean-up runs after every bind outside design mode, including when the mode is None
            ' or a handler throws.
            If Not Me.DesignMode Then
                _CleanUp()
            End If
        End Try

        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If

    End Sub

    ''' <summary>
    ''' Sets the grid to Add mode and passes the new row's live cells to R_AfterAdd, so handlers can
    ''' fill in default values. A handler error triggers clean-up before it is shown.
    ''' </summary>
    Protected Sub R_RadGridView_DefaultValuesNeeded(ByVal sender As Object, ByVal e As GridViewRowEventArgs) Handles Me.DefaultValuesNeeded
        Dim loEx As New R_Exception

        Try
            _eGridMode = R_eGridMode.Add

            RaiseEvent R_AfterAdd(e.Row.Cells)
        Catch ex As Exception
            loEx.Add(ex)
            _CleanUp()
        End Try

        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If
    End Sub

#End Region 'Implement Event

End Class
