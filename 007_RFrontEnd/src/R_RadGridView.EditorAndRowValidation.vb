' Supplies custom cell editors for lookup, pop-up, date and auto-complete columns, and runs the
' save cycle of a grid row. When a row in Add or Edit mode is validated, RowValidating may ask the
' user to confirm, raises the validation, saving and service-save events, copies the service
' result into the bound item, and releases record locks through the owning form. In Add mode
' RowValidating leaves the saved entity in _oEntityResult, and UserAddedRow then copies it into
' the newly bound item, so that order of events is required. RowValidated returns Edit mode to
' Normal and recomputes per-row edit and delete rights. Errors are gathered in an R_Exception and
' shown through the form rather than rethrown. Option Compare Text makes the string comparisons
' here case-insensitive.
Option Compare Text

Imports Telerik.WinControls.UI
Imports LanreNixResources
Imports System.ComponentModel
Imports R_Common
Imports R_FrontEnd.DataCollectionExtension
Imports System.Drawing
Imports System.Data

Partial Public Class R_RadGridView
    Inherits RadGridView


#Region "EditorRequire Related"
    ''' <summary>
    ''' Cell Editor Required, pass parameter to this event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub R_RadGridView_EditorRequired(ByVal sender As Object, ByVal e As EditorRequiredEventArgs) Handles Me.EditorRequired
        ' Exceptions are collected here and displayed after the Try, so a failed editor setup
        ' never escapes the event.
        Dim lcError As New R_Exception
        Try
            Dim lGridViewEditManager As GridViewEditManager = TryCast(sender, GridViewEditManager)

            ' A branch is taken only when both the requested editor type and the exact current
            ' column type match, because GetType Is does not accept subclasses. And evaluates both
            ' operands, so sender must be a GridViewEditManager for every request. Any other
            ' pairing keeps the default editor.
            If e.EditorType Is GetType(GridBrowseEditor) And lGridViewEditManager.GridViewElement.CurrentColumn.GetType Is GetType(R_GridViewLookUpColumn) Then

                ' The request's sender and arguments are kept in fields shared with the rest of
                ' the class.
                _oEditorRequiredSender = sender
                _oEditorRequiredEventArguments = e

                e.Editor = New R_GridViewLookUpEditor()
                Dim oRadBrowseEditor As GridBrowseEditor = DirectCast(e.Editor, GridBrowseEditor)
                Dim _element As GridBrowseEditorElement = TryCast(oRadBrowseEditor.EditorElement, GridBrowseEditorElement)
                ' The lookup editor's text part is read-only, so the cell value comes from the
                ' browse action rather than typing; the pop-up editor below leaves it editable.
                _element.ReadOnly = True

            ElseIf e.EditorType Is GetType(RadDateTimeEditor) And lGridViewEditManager.GridViewElement.CurrentColumn.GetType Is GetType(R_GridViewDateTimeColumn) Then

                e.Editor = New R_GridViewDateTimeEditor

            ElseIf e.EditorType Is GetType(RadDropDownListEditor) And lGridViewEditManager.GridViewElement.CurrentColumn.GetType Is GetType(R_GridViewAutoCompleteColumn) Then

                Dim lcR_GridViewAutoCompleteColumn As R_GridViewAutoCompleteColumn
                ' The current column is read from the grid itself. If it is not an auto-complete
                ' column, TryCast yields Nothing, no editor is assigned, and the default editor
                ' stays.
                lcR_GridViewAutoCompleteColumn = TryCast(Me.CurrentColumn, R_GridViewAutoCompleteColumn)

                If Not lcR_GridViewAutoCompleteColumn Is Nothing Then

                    lcR_GridViewAutoCompleteColumn.AutoCompleteMode = AutoCompleteMode.Suggest

                    Dim lcFieldName As String = lcR_GridViewAutoCompleteColumn.R_FieldName
                    Dim loMergeDatatable As DataTable = Nothing
                    ' A handler may hand back extra rows through the ByRef table. If it leaves
                    ' Nothing, the column's own DataSource is used unchanged.
                    RaiseEvent R_SetAutoCompleteData(lcR_GridViewAutoCompleteColumn, loMergeDatatable)

                    If Not loMergeDatatable Is Nothing Then

                        ' Keying the column's table on R_FieldName makes Merge update rows with a
                        ' matching key instead of appending duplicates. For example, existing A
                        ' and B merged with B and C gives A, B and C. DataSource must be a
                        ' DataTable that contains that column.
                        lcR_GridViewAutoCompleteColumn.DataSource.PrimaryKey = New DataColumn() {lcR_GridViewAutoCompleteColumn.DataSource.Columns(lcFieldName)}
                        lcR_GridViewAutoCompleteColumn.DataSource.Merge(loMergeDatatable)

                    End If

                    ' The editor is built from the field name and the possibly merged table, so
                    ' suggestions include the merged rows.
                    e.Editor = New R_GridViewAutoCompleteEditor(lcFieldName, lcR_GridViewAutoCompleteColumn.DataSource)
                End If

            ElseIf e.EditorType Is GetType(GridBrowseEditor) And lGridViewEditManager.GridViewElement.CurrentColumn.GetType Is GetType(R_GridViewPopUpColumn) Then
                _oEditorRequiredSender = sender
                _oEditorRequiredEventArguments = e

                e.Editor = New R_GridViewPopUpEditor()
                Dim oRadBrowseEditor As GridBrowseEditor = DirectCast(e.Editor, GridBrowseEditor)
                Dim _element As GridBrowseEditorElement = TryCast(oRadBrowseEditor.EditorElement, GridBrowseEditorElement)
                _element.ReadOnly = False

            End If

        Catch ex As Exception
            lcError.Add(ex)
        End Try

        If lcError.Haserror Then
            _oForm.R_DisplayException(lcError)
        End If
    End Sub
    Protected Sub R_RadGridView_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Escape cancels the pending edit only while the grid is adding or editing; in other modes
        ' the key is ignored.
        If R_GridMode = R_eGridMode.Add OrElse R_GridMode = R_eGridMode.Edit Then
            Dim lcError As New R_Exception
            If e.KeyCode = Keys.Escape Then
                Me.R_CancelEdit()
            End If

            If lcError.Haserror Then
                _oForm.R_DisplayException(lcError)
            End If
        End If
    End Sub
#End Region


    Private Sub R_RadGridView_RowValidated(ByVal sender As Object, ByVal e As Telerik.WinControls.UI.RowValidatedEventArgs) Handles Me.RowValidated
        ' Only non-Navigator grids that were in Edit mode react once a row has been validated.
        If Me.R_GridType <> R_eGridType.Navigator AndAlso Me.R_GridMode = R_eGridMode.Edit Then
            Dim lcError As New R_Exception
            Try
                If Me.R_GridType = R_eGridType.Original Then
                    ' The mode goes back to Normal before the row's rights are recomputed. A
                    ' new-row object matches the first branch and gets no changes.
                    _eGridMode = R_eGridMode.Normal

                    If e.Row.GetType.Equals(GetType(GridViewNewRowInfo)) Then
                    ElseIf e.Row.GetType.Equals(GetType(GridViewDataRowInfo)) Then
                        If e.Row.DataBoundItem IsNot Nothing Then
                            Dim loTempBoundItem As Object

                            ' The handlers below start from the grid-wide allow flags and may
                            ' narrow them through the ByRef arguments.
                            Me._lAllowCheckEdit = Me._lAllowGridEdit
                            Me._lAllowCheckDelete = Me._lAllowGridDelete

                            ' Each handler gets its own clone, so changes it makes reach neither
                            ' the bound item nor the next handler.
                            loTempBoundItem = R_Utility.Clone(e.Row.DataBoundItem)
                            RaiseEvent R_CheckEdit(loTempBoundItem, Me._lAllowCheckEdit)

                            loTempBoundItem = R_Utility.Clone(e.Row.DataBoundItem)
                            RaiseEvent R_CheckDelete(loTempBoundItem, Me._lAllowCheckDelete)

                            ' The final right is the handler result And the access right. For
                            ' example, a handler True with access False gives False.
                            CType(sender, RadGridView).AllowEditRow = Me._lAllowCheckEdit And Me._lAccessAllowEditRow
                            CType(sender, RadGridView).AllowDeleteRow = Me._lAllowCheckDelete And Me._lAccessAllowDeleteRow

                            SetOldState()

                            ' Columns are used late-bound, so every column must expose
                            ' R_EnableEDIT at run time. A column whose R_EnableEDIT is False
                            ' becomes read-only.
                            For Each lcGridViewDataColumn As Object In Me.Columns
                                With lcGridViewDataColumn
                                    .ReadOnly = Not .R_EnableEDIT
                                End With
                            Next


                            loTempBoundItem = R_Utility.Clone(e.Row.DataBoundItem)
                            ' Runs after the default read-only states are set, so
                            ' R_SetEditGridColumn can override them per cell or column for this
                            ' row.
                            RaiseEvent R_SetEditGridColumn(loTempBoundItem, e.Row.Cells, Me.Columns)

                        End If
                    End If
                End If


            Catch ex As Exception
                lcError.Add(ex)
            Finally
                ' Cleanup runs whether or not an exception occurred.
                _CleanUp()
            End Try

            If lcError.Haserror Then
                _oForm.R_DisplayException(lcError)
            End If
        End If
    End Sub
    Protected Sub R_RadGridView_RowValidating(ByVal sender As Object, ByVal e As Telerik.WinControls.UI.RowValidatingEventArgs) Handles Me.RowValidating
        Dim llOldNewEntity As Boolean
        ' Only real rows of non-Navigator grids in Add or Edit mode go through the save cycle.
        If e.Row IsNot Nothing AndAlso Me.R_GridType <> R_eGridType.Navigator AndAlso (Me.R_GridMode = R_eGridMode.Add OrElse Me.R_GridMode = R_eGridMode.Edit) Then

            Dim lcError As New R_Exception
            Dim lcMessage As String = ""

            Try
                Dim llCancel As Boolean

                If e.Row.DataBoundItem IsNot Nothing Then
                    Dim loChecker As Object = R_Utility.Clone(e.Row.DataBoundItem)
                    ' The snapshot taken before editing is compared with a clone of the current
                    ' item. When the check returns False, the lock may be released and every save
                    ' step is skipped.
                    llOldNewEntity = _CheckOldAndNewEntity(_oBSOriginalBeforeEdit, loChecker)
                    If Not llOldNewEntity Then
                        With _oForm
                            ' Unlocking happens only when the form is not in find-with-lock mode
                            ' and the grid has a conductor.
                            If Not .R_FindWithLock And _ConductorGrid IsNot Nothing Then
                                Try
                                    Dim llSuccess As Boolean = False
                                    Dim loDataForUnlock As Object = Nothing


                                    ' A header grid unlocks with its own row. A detail grid
                                    ' unlocks with the header's current data, or with Nothing if
                                    ' the header has none.
                                    If _ConductorGrid.R_IsHeader Then
                                        loDataForUnlock = R_Utility.Clone(e.Row.DataBoundItem)
                                    Else
                                        If .R_ConductorHeader.R_GetCurrentData IsNot Nothing Then
                                            loDataForUnlock = .R_ConductorHeader.R_CloneCurrentData
                                        End If
                                    End If
                                    .R_SetAlreadyLocked(False)
                                    .R_LockUnlockSub(R_eLockUnlock.Unlock, loDataForUnlock, llSuccess)
                                Catch ex As Exception
                                    ' An unlock failure is recorded with code 01 and does not stop
                                    ' the handler.
                                    lcError.Add("01", "GRIDVIEW.RowValidating - " & ex.Message)
                                End Try
                            End If
                        End With

                        ' Exit Try still runs the Finally block and the checks after the Try.
                        Exit Try
                    End If
                End If

                ' llCancel and lcMessage are filled ByRef by R_Validation handlers.
                llCancel = False
                If Me.R_GridMode = R_eGridMode.Edit Then
                    ' Confirmation is asked only when the global flag is set on an Original grid.
                    ' No cancels validation, which reopens the editor further down; Yes continues.
                    If R_GlobalVar.FlagSaveConfirmation And Me.R_GridType = R_eGridType.Original Then
                        Dim lcResult As DialogResult
                        Dim lcMsg As String = R_Utility.R_GetMessage(GetType(Resources_Dummy_Class), "SaveConf", Threading.Thread.CurrentThread.CurrentUICulture, "R_FrontEnd_msgrsc")
                        Dim Header As String = R_Utility.R_GetMessage(GetType(Resources_Dummy_Class), "SaveHeader", Threading.Thread.CurrentThread.CurrentUICulture, "R_FrontEnd_msgrsc")

                        lcResult = R_RadMessageBox.Show(lcMsg, Header, MessageBoxButtons.YesNo)

                        If lcResult = Windows.Forms.DialogResult.Yes Then
                        ElseIf lcResult = Windows.Forms.DialogResult.No Then
                            e.Cancel = True
                            Exit Try
                        End If
                    End If
                    ' A handler can veto the save through llCancel. lcMessage becomes the row's
                    ' ErrorText in the Finally block, and an empty message clears it.
                    RaiseEvent R_Validation(e.Row.Cells, Me.R_GridMode, llCancel, lcMessage)
                ElseIf Me.R_GridMode = R_eGridMode.Add Then
                    'check dirty validating'
                    If e.Row.Tag = "Dirty" Then
                        If R_GlobalVar.FlagSaveConfirmation And Me.R_GridType = R_eGridType.Original Then
                            Dim lcResult As DialogResult
                            Dim lcMsg As String = R_Utility.R_GetMessage(GetType(Resources_Dummy_Class), "SaveConf", Threading.Thread.CurrentThread.CurrentUICulture, "R_FrontEnd_msgrsc")
                            Dim Header As String = R_Utility.R_GetMessage(GetType(Resources_Dummy_Class), "SaveHeader", Threading.Thread.CurrentThread.CurrentUICulture, "R_FrontEnd_msgrsc")

                            lcResult = R_RadMessageBox.Show(lcMsg, Header, MessageBoxButtons.YesNo)

                            If lcResult = Windows.Forms.DialogResult.Yes Then
                            ElseIf lcResult = Windows.Forms.DialogResult.No Then
                                e.Cancel = True
                                Exit Try
                            End If
                        End If
                        RaiseEvent R_Validation(e.Row.Cells, Me.R_GridMode, llCancel, lcMessage)
                    Else
                        If Me._ConductorGrid IsNot Nothing Then
                            Me._ConductorGrid._SetActivePredefined(False)
                        End If


                        Me._CleanUp()
                        Exit Try
                    End If
                End If

                If llCancel Then
                    e.Cancel = llCancel
                    Exit Try
                End If

                If Me.R_GridMode = R_eGridMode.Edit Then

                    ' R_Saving receives the bound item itself, not a clone, so its changes persist
                    ' in the row and in the clone sent to the service.
                    Dim loTempBoundItem As Object = e.Row.DataBoundItem
                    RaiseEvent R_Saving(loTempBoundItem, e.Row.Cells, Me.R_GridMode)

                    If Me.R_GridType = R_eGridType.Original Then
                        Dim loTempEntity As Object
                        Dim loResult As Object = Nothing

                        loTempEntity = R_Utility.Clone(loTempBoundItem)
                        ' The service handler returns the saved entity through loResult. If it
                        ' returns Nothing, the save is treated as failed with error EFC046, and
                        ' the Catch cancels the row.
                        RaiseEvent R_ServiceSave(loTempEntity, Me.R_GridMode, loResult)

                        If loResult Is Nothing Then
                            Throw New Exception(R_ExternalException.R_GetClassError("EFC046").ErrDescp)
                        Else
                            Dim loSource As Type = loTempBoundItem.GetType
                            Dim loDestination As Type = loResult.GetType
                            Dim lcPropertyName As String = ""

                            ' Result values are copied back by property name, skipping
                            ' ExtensionData and any Nothing value. For example, a result with Id 5
                            ' and Name Nothing sets Id to 5 and keeps the row's Name. Each
                            ' property name of the bound type must exist on the result type.
                            For Each loPropertyInfo As Reflection.PropertyInfo In loSource.GetProperties
                                Dim loPropertyValue As Object
                                lcPropertyName = loPropertyInfo.Name.Trim

                                If lcPropertyName = "ExtensionData" Then
                                    Continue For
                                End If

                                loPropertyValue = loDestination.GetProperty(lcPropertyName).GetValue(loResult, Nothing)
                                If loPropertyValue IsNot Nothing Then
                                    loPropertyInfo.SetValue(loTempBoundItem, loPropertyValue, Nothing)
                                End If
                            Next
                        End If

                        If Me._ConductorGrid IsNot Nothing Then
                            ' The conductor is told about the save before the display and
                            ' after-save events run.
                            Me._ConductorGrid.R_NotifyAll(R_eGridStatus.Save)
                        End If

                        loTempEntity = R_Utility.Clone(loTempBoundItem)
                        ' R_Display and R_AfterSave each get a fresh clone of the updated item, so
                        ' one handler cannot change what the next one sees.
                        RaiseEvent R_Display(loTempEntity, e.Row.Cells, Me.R_GridMode)
                        loTempEntity = R_Utility.Clone(loTempBoundItem)
                        RaiseEvent R_AfterSave(loTempEntity, e.Row.Cells, Me.R_GridMode)

                        If Me.R_GridType = R_eGridType.Original Then
                            If Me._ConductorGrid IsNot Nothing Then
                                With _oForm
                                    If Me._ConductorGrid.R_IsHeader Then
                                        ' After a header save, the conductor's own access is reset
                                        ' to the form's R_Access and child access is set to an
                                        ' empty string.
                                        CType(Me._ConductorGrid, R_IConductor).R_SetMeAccess(.R_Access)
                                        CType(Me._ConductorGrid, R_IConductor).R_SetChildAccess("")
                                    End If
                                    If Not .R_FindWithLock Then
                                        Try
                                            Dim llSuccess As Boolean = False
                                            Dim loDataForUnlock As Object = Nothing

                                            If Me._ConductorGrid.R_IsHeader Then
                                                loDataForUnlock = R_Utility.Clone(loTempBoundItem)
                                            Else
                                                If .R_ConductorHeader.R_GetCurrentData IsNot Nothing Then
                                                    loDataForUnlock = .R_ConductorHeader.R_CloneCurrentData
                                                End If
                                            End If
                                            .R_SetAlreadyLocked(False)
                                            .R_LockUnlockSub(R_eLockUnlock.Unlock, loDataForUnlock, llSuccess)
                                        Catch ex As Exception
                                            lcError.Add("01", "GRIDVIEW.RowValidating - " & ex.Message)
                                        End Try
                                    End If
                                End With
                            End If
                        End If
                    End If
                ElseIf Me.R_GridMode = R_eGridMode.Add Then
                    ' A new instance of the binding source's item type is created, so that type
                    ' needs a parameterless constructor. Each non-Nothing cell value is copied
                    ' into the property named by its column's FieldName, and columns without a
                    ' FieldName are skipped.
                    Dim loTempEntity As Object = Activator.CreateInstance(Me._getBindingSourceType(Me.DataSource))
                    Dim lcType As Type = loTempEntity.GetType
                    Dim lcPropertyName As String = ""

                    For Each loDataCell As GridViewCellInfo In e.Row.Cells
                        If loDataCell.Value IsNot Nothing Then
                            lcPropertyName = loDataCell.ColumnInfo.FieldName.Trim
                            If Not String.IsNullOrEmpty(lcPropertyName) Then
                                lcType.GetProperty(lcPropertyName).SetValue(loTempEntity, loDataCell.Value, Nothing)
                            End If
                        End If
                    Next

                    ' R_Saving receives the working entity directly, so its changes go into the
                    ' clone sent to the service.
                    RaiseEvent R_Saving(loTempEntity, e.Row.Cells, Me.R_GridMode)

                    If Me.R_GridType = R_eGridType.Original Then ' Original
                        Dim loTempEntity2 = R_Utility.Clone(loTempEntity)

                        ' The auto-increment settings are placed in the internal context before
                        ' the service save.
                        R_Common.R_Context._SetInternalContext("AUTO_INCREMENT_IsAutoIncrement", _lAutoIncrement)
                        R_Common.R_Context._SetInternalContext("AUTO_INCREMENT_KeyGUID", _cAutoIncrementKeyGUID)

                        ' Clearing the field first means that if no handler sets a result, the
                        ' check below fails with EFC046.
                        _oEntityResult = Nothing
                        RaiseEvent R_ServiceSave(loTempEntity2, Me.R_GridMode, _oEntityResult)
                        If _oEntityResult Is Nothing Then
                            Throw New Exception(R_ExternalException.R_GetClassError("EFC046").ErrDescp)
                        End If
                    ElseIf Me.R_GridType = R_eGridType.BatchUpdating Then ' batch updating
                        ' Batch grids call no service. The clone stands in as the result for
                        ' UserAddedRow to copy.
                        _oEntityResult = Nothing
                        _oEntityResult = R_Utility.Clone(loTempEntity)
                    End If
                End If

                ' After a successful save, predefined mode on the conductor is switched off.
                If Me._ConductorGrid IsNot Nothing Then
                    Me._ConductorGrid._SetActivePredefined(False)
                End If



            Catch ex As Exception
                lcError.Add(ex)
                ' Any exception during the save keeps the user on the row by cancelling
                ' validation.
                e.Cancel = True
            Finally
                e.Row.ErrorText = lcMessage
            End Try

            ' When the entity check returned False, an Original grid whose mode field is still
            ' Edit discards the pending edit.
            If Not llOldNewEntity And Me.R_GridType = R_eGridType.Original And _eGridMode = R_eGridMode.Edit Then
                CType(sender, R_RadGridView).CancelEdit()
                If Me._ConductorGrid IsNot Nothing Then
                    Me._ConductorGrid._SetActivePredefined(False)
                End If
            End If
            If e.Cancel Then
                ' A cancelled validation reopens the editor, so the row stays in edit.
                CType(sender, R_RadGridView).BeginEdit()
            End If

            If lcError.Haserror Then
                _oForm.R_DisplayException(lcError)
            End If
        End If
    End Sub
    Protected Sub R_RadGridView_UserAddedRow(ByVal sender As Object, ByVal e As Telerik.WinControls.UI.GridViewRowEventArgs) Handles Me.UserAddedRow
        Dim lcError As New R_Exception
        Try

            Dim lcProperty As Reflection.PropertyInfo
            ' Reflection sets the non-public MoveToLastRow property of the grid's new-row object
            ' to True. If the property cannot be found, the call throws into the Catch.
            lcProperty = GetType(GridViewNewRowInfo).GetProperty("MoveToLastRow", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)

            lcProperty.SetValue(Me.MasterView.TableAddNewRow, True, Nothing)

            ' Marks that a row has been added during this session.
            Me._lDataAdded = True

            If Me.R_GridType = R_eGridType.Original Then
                ' The entity saved in RowValidating is copied into the newly bound item with the
                ' same rules as an edit save: ExtensionData and Nothing values are skipped.
                ' _oEntityResult must have been set by a completed Add save.
                Dim loTempEntityBoundItem = e.Row.DataBoundItem

                Dim loTempEntity As Object = loTempEntityBoundItem
                Dim loTempType As Type
                Dim loTempResultType As Type
                Dim lcPropertyName As String = ""
                Dim loTempObject As Object
                Dim loTempCloneObject As Object

                loTempType = loTempEntity.GetType
                loTempResultType = _oEntityResult.GetType

                For Each loPropertyInfo As Reflection.PropertyInfo In loTempType.GetProperties
                    lcPropertyName = loPropertyInfo.Name.Trim

                    If lcPropertyName = "ExtensionData" Then
                        Continue For
                    End If

                    loTempObject = loTempResultType.GetProperty(lcPropertyName).GetValue(_oEntityResult, Nothing)

                    If loTempObject IsNot Nothing Then
                        loPropertyInfo.SetValue(loTempEntity, loTempObject, Nothing)
                    End If
                Next

                If Me._ConductorGrid IsNot Nothing Then
                    Me._ConductorGrid.R_NotifyAll(R_eGridStatus.Save)
                End If

                loTempCloneObject = R_Utility.Clone(loTempEntity)
                RaiseEvent R_Display(loTempCloneObject, e.Row.Cells, Me.R_GridMode)
                loTempCloneObject = R_Utility.Clone(loTempEntity)
                RaiseEvent R_AfterSave(loTempCloneObject, e.Row.Cells, Me.R_GridMode)

                If Me.R_GridType = R_eGridType.Original Then
                    If Me._ConductorGrid IsNot Nothing Then
                        With _oForm
                            If Me._ConductorGrid.R_IsHeader Then
                                CType(Me._ConductorGrid, R_IConductor).R_SetMeAccess(.R_Access)
                                ' After a header row is added, the conductor's own access is reset
                                ' to R_Access and child access is set to the string A,U,D,P,V.
                                CType(Me._ConductorGrid, R_IConductor).R_SetChildAccess("A,U,D,P,V")

                                If .R_FindWithLock Then
                                    Try
                                        Dim llSuccess As Boolean = False
                                        ' In find-with-lock mode the new header record is locked
                                        ' at once. On failure the record is marked unlocked, the
                                        ' conductor and its children are limited to V, and error
                                        ' EFC040 is recorded under code 01.
                                        .R_LockUnlockSub(R_eLockUnlock.Lock, R_Utility.Clone(e.Row.DataBoundItem), llSuccess)

                                        If llSuccess Then
                                            .R_SetAlreadyLocked(True)
                                        Else
                                            'Gagal Untuk Lock melakukan find berarti masih ada yang lock  ini
                                            .R_SetAlreadyLocked(False)

                                            CType(Me._ConductorGrid, R_IConductor).R_SetMeAndChildAccess("V")

                                            Throw New Exception(R_ExternalException.R_GetClassError("EFC040").ErrDescp)
                                        End If
                                    Catch ex As Exception
                                        lcError.Add("01", "GRIDVIEW.UserAddedRow - " & ex.Message)
                                    End Try
                                End If
                            Else
                                'Saat row baru ditambah dan
                                'entry di Detil, perubahan data di Master yang mengakibatkan child
                                'object-nya terdispose seharusnya tidak dibolehkan.
                                'Setelah save akan di-unlock kayak biasa
                                If Not .R_FindWithLock Then
                                    Try
                                        Dim llSuccess As Boolean = False
                                        Dim loDataForUnlock As Object = Nothing

                                        ' The detail grid unlocks using the header's current data,
                                        ' or Nothing when the header has none.
                                        If .R_ConductorHeader.R_GetCurrentData IsNot Nothing Then
                                            loDataForUnlock = .R_ConductorHeader.R_CloneCurrentData
                                        End If
                                        .R_SetAlreadyLocked(False)
                                        .R_LockUnlockSub(R_eLockUnlock.Unlock, loDataForUnlock, llSuccess)
                                    Catch ex As Exception
                                        lcError.Add("01", "GRIDVIEW.UserAddedRow - " & ex.Message)
                                    End Try
                                End If
                            End If
                        End With
                    End If
                End If
                ' The row is redrawn so the copied result values appear.
                e.Row.InvalidateRow()
            ElseIf Me.R_GridType = R_eGridType.BatchUpdating Then
                ' Batch grids only copy the cloned result into the bound item, with no
                ' notification, display events or locking.
                Dim loTempEntityBoundItem = e.Row.DataBoundItem

                Dim loTempEntity As Object = loTempEntityBoundItem
                Dim loTempType As Type
                Dim loTempResultType As Type
                Dim lcPropertyName As String = ""
                Dim loTempObject As Object

                loTempType = loTempEntity.GetType
                loTempResultType = _oEntityResult.GetType

                For Each loPropertyInfo As Reflection.PropertyInfo In loTempType.GetProperties
                    lcPropertyName = loPropertyInfo.Name.Trim

                    If lcPropertyName = "ExtensionData" Then
                        Continue For
                    End If

                    loTempObject = loTempResultType.GetProperty(lcPropertyName).GetValue(_oEntityResult, Nothing)

                    If loTempObject IsNot Nothing Then
                        loPropertyInfo.SetValue(loTempEntity, loTempObject, Nothing)
                    End If
                Next

            End If

            ' The paging element is refreshed after every path that completes without an
            ' exception.
            Me._RefreshPagingElement(True)
        Catch ex As Exception
            lcError.Add(ex)
        Finally
            ' Cleanup runs even if copying or locking failed.
            _CleanUp()
        End Try

        If lcError.Haserror Then
            _oForm.R_DisplayException(lcError)
        End If
    End Sub
End Class
