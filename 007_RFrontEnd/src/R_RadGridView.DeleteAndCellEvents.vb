' Handles this grid's row deletion, cell validation, cell value changes, focus loss and
' context-menu opening. A user delete runs through UserDeletingRow. It asks for confirmation,
' raises R_BeforeDelete so subscribers can veto, locks through the owning form when a conductor
' grid is attached, raises R_ServiceDelete and then unlocks. Any exception cancels the removal and
' releases a lock already taken. UserDeletedRow then raises R_AfterDelete and notifies the
' conductor. The Leave handler sets _lleave, which CellValidating uses once, and every handler
' collects errors in an R_Exception shown through _oForm.R_DisplayException.
Option Compare Text
Imports R_Common
Imports LanreNixResources
Imports Telerik.WinControls
Imports Telerik.WinControls.UI

Imports Telerik.WinControls.UI.Localization
Partial Public Class R_RadGridView
    Inherits Telerik.WinControls.UI.RadGridView


    Implements R_IFontType


#Region "Event"
#End Region

    ''' <summary>
    ''' Only the first row in e.Rows is examined, cloned, locked and passed to the delete events.
    ''' Setting e.Cancel keeps the row in the grid whenever a check, a veto, the lock or the service
    ''' delete fails.
    ''' </summary>
    Protected Sub R_RadGridView_UserDeletingRow(sender As Object, e As Telerik.WinControls.UI.GridViewRowCancelEventArgs) Handles Me.UserDeletingRow
        Dim loEx As R_Exception
        ' Snapshot taken before the confirmation and the R_BeforeDelete handlers run. For a header
        ' conductor it is the key used to unlock, both after a successful delete and in the Catch
        ' path.
        Dim lcValueGridBeforeDelete As Object
        ' Recloned before R_ServiceDelete, so the service receives a fresh copy rather than the
        ' object handed to R_BeforeDelete.
        Dim lcValueGridAfterDelete As Object

        Dim lcMsg As String
        Dim lcHeader As String

        ' Navigator grids return without setting e.Cancel, so the grid's own removal goes ahead
        ' with no confirmation, events or locking.
        If Me.R_GridType = R_eGridType.Navigator Then
            'Do Nothing
            Exit Sub
        End If

        loEx = New R_Exception()
        Try
            ' Deleting is refused while a row is being edited; Exit Try skips straight to the
            ' final error check, which finds nothing.
            If R_GridMode = R_eGridMode.Edit Then
                e.Cancel = True
                Exit Try
            End If

            'copy value to local variable
            lcValueGridBeforeDelete = R_Utility.Clone(e.Rows(0).DataBoundItem)

            'Setup lAllowBeforeDelete and lAllowDelete
            _lAllowBeforeDelete = _lOriginalAllowGridDelete

            ' Confirmation is skipped when _lDisableDeleteConfirmation is True. The text and
            ' caption come from the R_FrontEnd_msgrsc resources for the current UI culture.
            If _lDisableDeleteConfirmation = False Then

                lcMsg = R_Utility.R_GetMessage(GetType(Resources_Dummy_Class), "DelConf", Threading.Thread.CurrentThread.CurrentUICulture, "R_FrontEnd_msgrsc")

                lcHeader = R_Utility.R_GetMessage(GetType(Resources_Dummy_Class), "DelHeader", Threading.Thread.CurrentThread.CurrentUICulture, "R_FrontEnd_msgrsc")
                ' Answering No cancels the removal and runs _CleanUp before leaving the Try block.
                If R_RadMessageBox.Show(lcMsg, lcHeader, MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
                    e.Cancel = True
                    _CleanUp()
                    Exit Try
                End If
            End If

            'Begin User Define Delete
            'copy value to local variable
            lcValueGridAfterDelete = R_Utility.Clone(e.Rows(0).DataBoundItem)
            ' _lAllowBeforeDelete was just reset from _lOriginalAllowGridDelete and is tested
            ' right after this event, so a subscriber that leaves it False cancels the delete.
            RaiseEvent R_BeforeDelete(lcValueGridAfterDelete, _lAllowBeforeDelete)

            If _lAllowBeforeDelete = False Then
                e.Cancel = True
                _CleanUp()
                Exit Try
            End If
            'End User Define Delete

            If R_GridType = R_eGridType.Original Then

                'Create this lock when
                'Delete directly on the Child
                If Me.R_GridType <> 0 AndAlso Me._ConductorGrid IsNot Nothing Then
                    ' A lock is taken only when the form holds no find-lock. The lock key is the
                    ' row itself for a header conductor, or else the conductor header's current
                    ' data, which stays Nothing if the header has no current row.
                    With _oForm
                        If .R_FindWithLock = False Then
                            Try
                                Dim llRtn As Boolean = False
                                Dim lcValueForUnlock As Object = Nothing
                                If Me._ConductorGrid.R_IsHeader Then
                                    lcValueForUnlock = R_Utility.Clone(e.Rows(0).DataBoundItem)
                                Else
                                    If .R_ConductorHeader.R_GetCurrentData IsNot Nothing Then
                                        lcValueForUnlock = .R_ConductorHeader.R_CloneCurrentData
                                    End If
                                End If

                                ' llRtn reports whether the lock succeeded. A failure throws the
                                ' EFC021 description, so the outer Catch cancels the delete before
                                ' R_ServiceDelete is raised.
                                .R_LockUnlockSub(R_eLockUnlock.Lock, lcValueForUnlock, llRtn)

                                If llRtn Then
                                    ' Recording the lock lets the outer Catch know it must release
                                    ' it if R_ServiceDelete or a later step throws.
                                    .R_SetAlreadyLocked(True)
                                Else
                                    .R_SetAlreadyLocked(False)
                                    Throw New Exception(R_ExternalException.R_GetClassError("EFC021", "", "", "").ErrDescp)
                                End If
                            Catch ex As Exception
                                Throw ex
                            End Try
                        End If
                    End With
                End If

                'copy value to local variable
                lcValueGridAfterDelete = R_Utility.Clone(e.Rows(0).DataBoundItem)
                'begin - do the deleting data with database

                RaiseEvent R_ServiceDelete(lcValueGridAfterDelete)

                'end - do the deleting data with database
                If Me.R_GridType <> 0 Then
                    ' After the service delete, a header conductor is always unlocked, while a
                    ' child conductor is unlocked only when the form holds no find-lock, matching
                    ' the lock step above.
                    If Me._ConductorGrid IsNot Nothing Then
                        With _oForm
                            If Me._ConductorGrid.R_IsHeader = True OrElse (Me._ConductorGrid.R_IsHeader = False AndAlso .R_FindWithLock = False) Then
                                Try
                                    Dim llRtn As Boolean = False
                                    Dim lcValueForUnlock As Object = Nothing

                                    If Me._ConductorGrid.R_IsHeader = True Then
                                        'Must unlock use old data
                                        lcValueForUnlock = lcValueGridBeforeDelete
                                    Else
                                        If .R_ConductorHeader.R_GetCurrentData IsNot Nothing Then
                                            lcValueForUnlock = .R_ConductorHeader.R_CloneCurrentData
                                        End If
                                    End If

                                    ' The flag is cleared before unlocking, so an unlock failure
                                    ' cannot send the Catch path into a second release.
                                    .R_SetAlreadyLocked(False)
                                    .R_LockUnlockSub(R_eLockUnlock.Unlock, lcValueForUnlock, llRtn)

                                Catch ex As Exception
                                    ' An unlock failure is only recorded and not rethrown: the row
                                    ' is still removed, and the message is shown at the end.
                                    loEx.Add("01", "GRIDVIEW.UserDeletingRow - " & ex.Message)
                                End Try
                            End If
                        End With
                    End If
                End If
            End If
        Catch ex As Exception
            'Cancel deleting
            e.Cancel = True
            ' Every failure, including a refused lock or a throwing R_ServiceDelete, keeps the row
            ' and runs _CleanUp before any lock is released.
            _CleanUp()

            loEx.Add(ex)
            If R_GridType = R_eGridType.Original Then
                With _oForm
                    If .R_AlreadyLocked Then
                        If _ConductorGrid IsNot Nothing Then
                            If _ConductorGrid.R_IsHeader Then
                                ' With a header conductor and a find-lock, releasing is left to
                                ' the conductor header's own unlock service.
                                If .R_FindWithLock Then
                                    'GOT TO Conductor Header - Do in Conductor Header UnlockService
                                Else
                                    Try
                                        Dim llRtn As Boolean = False
                                        Dim lcValueForUnlock As Object = Nothing
                                        lcValueForUnlock = lcValueGridBeforeDelete
                                        .R_LockUnlockSub(R_eLockUnlock.Unlock, lcValueForUnlock, llRtn)

                                        .R_SetAlreadyLocked(False)
                                    Catch exx As Exception
                                        loEx.Add("001", "GRIDVIEW.UserDeletingRow - Exception - " & exx.Message)
                                    End Try
                                End If
                            Else
                                ' A child conductor unlocks with the conductor header's current
                                ' data, the same key used when locking.
                                If _oForm.R_FindWithLock = False Then
                                    Try
                                        Dim llRtn As Boolean = False
                                        Dim lcValueForUnlock As Object = Nothing
                                        If .R_ConductorHeader.R_GetCurrentData IsNot Nothing Then
                                            lcValueForUnlock = .R_ConductorHeader.R_CloneCurrentData
                                        End If
                                        .R_LockUnlockSub(R_eLockUnlock.Unlock, lcValueForUnlock, llRtn)

                                        .R_SetAlreadyLocked(False)

                                    Catch exx As Exception
                                        loEx.Add("002", "GRIDVIEW.UserDeletingRow - Exception - " & exx.Message)
                                    End Try
                                End If
                            End If
                        End If
                    Else
                        'Not Locking
                    End If
                End With
            End If
        End Try

        ' Errors from both the delete path and the release path are shown together in one display.
        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If
    End Sub

    ''' <summary>
    ''' Runs after the grid has removed the row. Only Original and BatchUpdating grids raise
    ''' R_AfterDelete and pass the Delete status to the conductor's R_NotifyAll.
    ''' </summary>
    Private Sub R_RadGridView_UserDeletedRow(sender As Object, e As Telerik.WinControls.UI.GridViewRowEventArgs) Handles Me.UserDeletedRow
        Dim loEx As R_Exception
        loEx = New R_Exception()
        Try

            If Me.R_GridType = R_eGridType.Original Or Me.R_GridType = R_eGridType.BatchUpdating Then

                RaiseEvent R_AfterDelete()
                ' The conductor is notified only after R_AfterDelete subscribers have run.
                If Me._ConductorGrid IsNot Nothing Then
                    _ConductorGrid.R_NotifyAll(R_eGridStatus.Delete)
                End If

                'Special case: when the children  redorw is removed, refresh currentrow.
                'then the children grid empty.
                If Me.CurrentRow IsNot Nothing AndAlso (Me.CurrentRow.RowElementType.Name = "GridNewRowElement" And CType(Me.DataSource, BindingSource).Count = 0) Then
                    ' When the only remaining current row is the new-row element and the bound
                    ' list is empty, the current row is cleared so the child grid shows as empty.
                    Me.CurrentRow = Nothing
                End If
            End If
            ' Paging is refreshed for every grid type, including those that skip the events above.
            _RefreshPagingElement(True)

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If
    End Sub

    ''' <summary>
    ''' Leaving the grid during Add or Edit sets a one-shot flag that CellValidating uses to cancel
    ''' the next validation.
    ''' </summary>
    Protected Sub R_RadGridView_Leave(sender As Object, e As EventArgs) Handles Me.Leave

        If _eGridMode = R_eGridMode.Add OrElse _eGridMode = R_eGridMode.Edit Then
            _lleave = True
        End If

    End Sub

    Private Sub R_RadGridView_CellValidating(sender As Object, e As CellValidatingEventArgs) Handles Me.CellValidating
        Dim loEx As New R_Exception

        Try

            ' The flag is cleared as it is used, so only the first validation after leaving the
            ' grid is cancelled.
            If _lleave Then
                e.Cancel = True
                _lleave = False
            End If

            ' For a date editor, the typed text is read from the inner WinForms TextBox. Blank or
            ' whitespace-only text marks the cell's Tag as "Clear".
            Dim loEditor As RadDateTimeEditor = TryCast(Me.ActiveEditor, RadDateTimeEditor)
            If loEditor IsNot Nothing Then
                Dim loEditorElement As RadDateTimeEditorElement = TryCast(loEditor.EditorElement, RadDateTimeEditorElement)

                Dim loTextBox As TextBox = DirectCast(DirectCast(loEditorElement.TextBoxElement, RadTextBoxElement).TextBoxItem.TextBoxControl, TextBox)

                If String.IsNullOrWhiteSpace(loTextBox.Text) Then
                    e.Row.Cells(e.Column.Name).Tag = "Clear"
                End If
            End If


            ' Columns flagged R_IsSingleByte reject any value that R_IsAscii fails, keeping the
            ' editor open and showing the EFC047 message. A Nothing value passes.
            If e.ActiveEditor IsNot Nothing And TypeOf e.Column Is R_GridViewTextBoxColumn Then
                If CType(e.Column, R_GridViewTextBoxColumn).R_IsSingleByte Then
                    If e.Value IsNot Nothing Then
                        If R_Common.R_Utility.R_IsAscii(e.Value.ToString) = False Then
                            e.Cancel = True
                            R_RadMessageBox.Show(R_ExternalException.R_GetClassError("EFC047", "", "", "").ErrDescp)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' Any exception in the checks also cancels validation, so the cell stays in edit mode
        ' while the error is shown.
        If loEx.Haserror Then
            e.Cancel = True

            _oForm.R_DisplayException(loEx)
        End If
    End Sub

    ''' <summary>
    ''' Only in Add mode is the edited row's Tag set to "Dirty". The one exception is a sender that
    ''' is a browse cell whose Value is Nothing, which leaves the row unmarked.
    ''' </summary>
    Private Sub R_RadGridView_CellValueChanged(sender As Object, e As GridViewCellEventArgs) Handles Me.CellValueChanged
        Dim loEx As R_Exception
        loEx = New R_Exception()
        Try
            If Me.R_GridMode = R_eGridMode.Add Then
                Dim loCell As GridBrowseCellElement = TryCast(sender, GridBrowseCellElement)
                If loCell IsNot Nothing Then
                    If loCell.Value Is Nothing Then
                        ' Exit Sub here bypasses the error display, which is safe because loEx is
                        ' still empty at this point.
                        Exit Sub
                    End If
                End If
                e.Row.Tag = "Dirty"
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then

            _oForm.R_DisplayException(loEx)
        End If
    End Sub

    ''' <summary>
    ''' Built-in menu items are found by their caption, and Option Compare Text makes these
    ''' comparisons ignore case. Custom items are rebuilt and appended each time the menu opens.
    ''' </summary>
    Private Sub R_RadGridView_ContextMenuOpening(sender As Object, e As ContextMenuOpeningEventArgs) Handles Me.ContextMenuOpening
        Dim loEx As R_Exception
        loEx = New R_Exception()
        Try
            Dim loMenuItem As RadMenuItem

            Dim loMenu As RadItem

            loMenuItem = CType(e.ContextMenu.Items.Where(Function(x) x.Text = "Clear Value").Select(Function(x) x).FirstOrDefault, RadMenuItem)
            If loMenuItem IsNot Nothing Then
                loMenuItem.Visibility = ElementVisibility.Collapsed
            End If

            loMenuItem = CType(e.ContextMenu.Items.Where(Function(x) x.Text = "Column Chooser").Select(Function(x) x).FirstOrDefault, RadMenuItem)
            If loMenuItem IsNot Nothing Then
                loMenuItem.Visibility = ElementVisibility.Collapsed
            End If

            loMenuItem = CType(e.ContextMenu.Items.Where(Function(x) x.Text = "Hide Column").Select(Function(x) x).FirstOrDefault, RadMenuItem)
            If loMenuItem IsNot Nothing Then
                loMenuItem.Visibility = ElementVisibility.Collapsed
            End If

            loMenuItem = CType(e.ContextMenu.Items.Where(Function(x) x.Text = "Conditional Formatting").Select(Function(x) x).FirstOrDefault, RadMenuItem)
            If loMenuItem IsNot Nothing Then
                loMenuItem.Visibility = ElementVisibility.Collapsed
            End If

            loMenuItem = CType(e.ContextMenu.Items.Where(Function(x) x.Text = "Pinned state").Select(Function(x) x).FirstOrDefault, RadMenuItem)
            If loMenuItem IsNot Nothing Then
                loMenuItem.Visibility = ElementVisibility.Collapsed
            End If

            loMenuItem = CType(e.ContextMenu.Items.Where(Function(x) x.Text = "Delete Row").Select(Function(x) x).FirstOrDefault, RadMenuItem)
            ' Delete Row is hidden only in Edit mode, matching UserDeletingRow, which cancels
            ' deletes in that mode.
            If loMenuItem IsNot Nothing And Me.R_GridMode = R_eGridMode.Edit Then
                loMenuItem.Visibility = ElementVisibility.Collapsed
            End If

            loMenuItem = CType(e.ContextMenu.Items.Where(Function(x) x.Text = "Cut").Select(Function(x) x).FirstOrDefault, RadMenuItem)
            ' Cut and Paste stay visible except in Normal mode.
            If loMenuItem IsNot Nothing And Me.R_GridMode = R_eGridMode.Normal Then
                loMenuItem.Visibility = ElementVisibility.Collapsed
            End If

            loMenuItem = CType(e.ContextMenu.Items.Where(Function(x) x.Text = "Paste").Select(Function(x) x).FirstOrDefault, RadMenuItem)
            If loMenuItem IsNot Nothing And Me.R_GridMode = R_eGridMode.Normal Then
                loMenuItem.Visibility = ElementVisibility.Collapsed
            End If

            ' FirstOrDefault finds only the first separator, so only that one is collapsed.
            loMenu = CType(e.ContextMenu.Items.Where(Function(x) x.GetType.Name = "RadMenuSeparatorItem").Select(Function(x) x).FirstOrDefault, RadItem)
            If loMenu IsNot Nothing Then
                loMenu.Visibility = ElementVisibility.Collapsed
            End If

            ' A new separator is added only when at least one custom item exists, dividing the
            ' custom items from the built-in ones.
            If Me.R_ContextMenuItem.Count > 0 Then
                Dim loMenuSep As New RadMenuSeparatorItem
                e.ContextMenu.Items.Add(loMenuSep)


                For Each loContextItem As R_ContextMenuItem In Me.R_ContextMenuItem
                    Dim loMnuItem As New RadMenuItem(loContextItem.Text)
                    loMnuItem.Name = loContextItem.Name

                    ' A non-blank R_ResourceId replaces the item's Text with the localized string
                    ' from _GetResources.
                    If Not String.IsNullOrWhiteSpace(loContextItem.R_ResourceId) Then
                        loMnuItem.Text = _GetResources(loContextItem.R_ResourceId)
                    End If

                    ' Subscribers get the new menu item and the configured Enabled value before it
                    ' is applied to the item on the next line.
                    RaiseEvent R_ContextMenuItemValidate(loMnuItem, loContextItem.Enabled)

                    loMnuItem.Enabled = loContextItem.Enabled

                    ' Every custom item is wired to RadMenuItem_Click, which can tell the items
                    ' apart by the Name copied from the R_ContextMenuItem.
                    AddHandler loMnuItem.Click, AddressOf RadMenuItem_Click
                    e.ContextMenu.Items.Add(loMnuItem)
                Next
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then

            _oForm.R_DisplayException(loEx)
        End If
    End Sub
End Class
