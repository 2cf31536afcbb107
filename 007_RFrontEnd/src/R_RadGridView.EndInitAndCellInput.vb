' Finishes setting up a customized Telerik RadGridView and handles its cell-level input. EndInit
' makes navigator grids read-only and snapshots the add/edit/delete flags. It swaps in custom row
' behaviors and, at run time only, installs localization, key modes and a footer element in the
' paging panel whose button reloads data with _OldParameter. The cell and editor handlers move
' focus in the new row, return the current record from find and lookup forms, null out cleared
' date editors, block apostrophes, validate rows on arrow keys at the grid edges and raise
' R_Format per cell. Exceptions are gathered in an R_Exception and shown through the owning form.
Option Compare Text

Imports System.ComponentModel
Imports Telerik.WinControls
Imports Telerik.WinControls.UI
Imports R_Common

Partial Public Class R_RadGridView
    Inherits RadGridView
    Implements R_IFontType

    Public Overrides Sub EndInit()
        ' Navigator grids are forced read-only before the snapshot below, so the stored original
        ' flags already carry that restriction.
        Select Case _eGridType
            Case R_eGridType.Navigator
                AllowAddNewRow = False
                AllowDeleteRow = False
                AllowEditRow = False
        End Select

        ' These originals are copied into the run-time _lAllowGrid fields further down, and base
        ' EndInit runs only after the snapshot.
        _lOriginalAllowGridAdd = AllowAddNewRow
        _lOriginalAllowGridEdit = AllowEditRow
        _lOriginalAllowGridDelete = AllowDeleteRow

        MyBase.EndInit()

        Dim loEx As New R_Exception
        Try
            ' Each default behavior is unregistered before the custom one is registered, so
            ' new-row and data-row input is routed through R_GridNewRowBehavior and
            ' R_GridDataRowBehavior.
            GridBehavior = New R_BaseGridBehavior
            CType(GridBehavior, R_BaseGridBehavior).UnregisterBehavior(GetType(GridViewNewRowInfo))
            CType(GridBehavior, R_BaseGridBehavior).RegisterBehavior(GetType(GridViewNewRowInfo), New R_GridNewRowBehavior)
            CType(GridBehavior, R_BaseGridBehavior).UnregisterBehavior(GetType(GridViewDataRowInfo))
            CType(GridBehavior, R_BaseGridBehavior).RegisterBehavior(GetType(GridViewDataRowInfo), New R_GridDataRowBehavior)

            ' FindForm returns Nothing when the grid has no form yet, which leaves _oForm Nothing
            ' and suppresses the error display at the end.
            _oForm = DirectCast(FindForm, R_FormBase)
            ' In the designer only the behavior swap happens; everything below needs a running
            ' form.
            If DesignMode = False Then

                ' CurrentProvider is a shared setting, so this localization applies to every
                ' RadGridView in the process, not just this one.
                Telerik.WinControls.Localization.LocalizationProvider(Of Telerik.WinControls.UI.Localization.RadGridLocalizationProvider).CurrentProvider = New R_RadGridViewLocalization()

                TableElement.UpdateView()

                _eGridMode = R_eGridMode.Normal

                _lAllowGridAdd = _lOriginalAllowGridAdd
                _lAllowGridEdit = _lOriginalAllowGridEdit
                _lAllowGridDelete = _lOriginalAllowGridDelete

                _SetTextLanguageBaseGrid(Me)

                BeginEditMode = 1
                EnterKeyMode = RadGridViewEnterKeyMode.EnterMovesToNextRow
                NewRowEnterKeyMode = RadGridViewNewRowEnterKeyMode.EnterMovesToLastAddedRow

                ' The conductor is told the grid is back in its initial state before any pending
                ' edit or half-added row is discarded below.
                If _ConductorGrid IsNot Nothing Then
                    _ConductorGrid.R_NotifyAll(R_eGridStatus.Init)
                End If

                ' Cancelling both the cell edit and the add-new row leaves the grid with no
                ' uncommitted input when it is first shown.
                CancelEdit()
                MasterView.TableAddNewRow.CancelAddNewRow()

                With GridViewElement.PagingPanelElement
                    .MaxSize = New Size(Me.Width, 20)

                    ' The built-in paging items in the first command bar element are removed and
                    ' the custom footer element is added in their place.
                    With DirectCast(.Children(0), RadCommandBarElement)
                        .Children.Clear()
                    End With

                    _PanelElement = New R_FooterGridViewElement(Me)
                    _PanelElement.Size = New Size(Me.Width, 30)
                    DirectCast(.Children(0), RadCommandBarElement).Children.Add(_PanelElement)


                    With _PanelElement.Button
                        .ButtonFillElement.BackColor = Color.Transparent
                        .ButtonFillElement.GradientStyle = GradientStyles.Solid
                        .ShowBorder = False

                        ' The footer button reloads data through _ButtonElement_Click.
                        AddHandler .Click, AddressOf _ButtonElement_Click
                    End With

                    _PanelElement.ProgressBar.Maximum = 100


                    ' The flag depends on grid width: at Width 100 the paging element is refreshed
                    ' with False, at 115 or more with True.
                    If Me.Width < 115 Then
                        _RefreshPagingElement(False)
                    Else
                        _RefreshPagingElement(True)
                    End If

                    ' A single multiline column is enough to raise the row height to 60 for all
                    ' rows.
                    Dim ldcolumn = Columns.Where(Function(x) x.GetType Is GetType(R_GridViewTextBoxMultilineColumn)).FirstOrDefault()
                    If ldcolumn IsNot Nothing Then
                        TableElement.RowHeight = 60
                    End If

                End With

                ClipboardPasteMode = GridViewClipboardPasteMode.EnableWithNotifications
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' Errors are shown only when the grid sits on an R_FormBase; otherwise they are dropped.
        If loEx.Haserror AndAlso _oForm IsNot Nothing Then
            _oForm.R_DisplayException(loEx)
        End If
    End Sub

    ''' <summary>
    ''' Does nothing until _OldParameter has been set. It requires DataSource to be a BindingSource,
    ''' empties it, resets the conductor and paging element, reloads with the last parameter and
    ''' selects the first row.
    ''' </summary>
    Private Sub _ButtonElement_Click(sender As Object, e As EventArgs)

        If _OldParameter IsNot Nothing Then
            DirectCast(Me.DataSource, BindingSource).Clear()
            If _ConductorGrid IsNot Nothing Then
                _ConductorGrid.R_NotifyAll(R_eGridStatus.Init)
            End If
            _RefreshPagingElement(True)

            R_RefreshGrid(_OldParameter)

            Me.GridNavigator.SelectFirstRow()
        End If
    End Sub

    ''' <summary>
    ''' When the new row is clicked on its first add, or a read-only column in it is clicked, the
    ''' current column moves to the first column that is not read-only.
    ''' </summary>
    Private Sub R_RadGridView_CellClick(sender As Object, e As GridViewCellEventArgs) Handles Me.CellClick
        If TypeOf e.Row Is GridViewNewRowInfo Then
            If _lFirstAdd = True OrElse e.Column.ReadOnly = True Then
                ' The exact-type comparison admits only GridViewNewRowInfo itself, not subclasses
                ' that the TypeOf test above would accept.
                If e.Row.GetType.Equals(GetType(Telerik.WinControls.UI.GridViewNewRowInfo)) Then
                    'Seleksi first cell editable
                    For Each ldcellinfo As Telerik.WinControls.UI.GridViewCellInfo In e.Row.Cells
                        If ldcellinfo.ColumnInfo.ReadOnly = False Then
                            ldcellinfo.ColumnInfo.IsCurrent = True
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    Private Sub R_RadGridView_CellDoubleClick(sender As Object, e As GridViewCellEventArgs) Handles Me.CellDoubleClick
        Dim loEx As New R_Exception
        Try
            ' Only Find, LookUp and LookUpGrid forms react to double-click; other form models
            ' ignore it.
            If CType(Me.FindForm(), R_IFormBase)._getFormModel() = R_eFormModel.Find Or
                    CType(Me.FindForm(), R_IFormBase)._getFormModel() = R_eFormModel.LookUp Then
                Dim loFind As R_IFormBase = DirectCast(Me.FindForm, R_IFormBase)
                ' The current item is read before the form closes, and the form is closed before
                ' the result is handed back to the caller.
                Dim loResult = Me.DataSource.Current
                Me.FindForm.Close()
                Dim loFind2 As R_ILookUpAndFindButton = DirectCast(loFind._getActionButton(), R_ILookUpAndFindButton)
                loFind2._ReturnLookUpAndFind(loResult)
            ElseIf CType(Me.FindForm, R_IFormBase)._getFormModel() = R_eFormModel.LookUpGrid Then
                Dim loFind As R_IFormBase = DirectCast(Me.FindForm, R_IFormBase)
                Dim loResult = Me.DataSource.Current
                Me.FindForm.Close()
                loFind._getGridLookUp().R_OnReturn_LookUp(loResult)
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If

    End Sub

    ''' <summary>
    ''' Sizes the dropdown to its best-fit columns. For example, columns of 80, 100 and 60 give a
    ''' popup width of 270.
    ''' </summary>
    Private Sub MultiColumnPopupForm_PopupOpening(sender As Object, args As CancelEventArgs)
        If sender Is Nothing Then
            Return
        End If

        Dim gridEdit As RadGridView = DirectCast(sender, MultiColumnComboPopupForm).EditorControl
        gridEdit.BestFitColumns()

        Dim PW As Integer = gridEdit.Columns.Sum(Function(x) x.Width) + 30
        CType(sender, MultiColumnComboPopupForm).Width = PW
    End Sub
    ''' <summary>
    ''' When the hosted text is blank and the active editor is a date editor whose own text box is
    ''' also blank, the editor is set to null instead of keeping its last date.
    ''' </summary>
    Private Sub TextBoxTextChanged(sender As Object, e As EventArgs)
        Dim txtbox As HostedTextBoxBase = TryCast(sender, HostedTextBoxBase)
        Dim loEx As New R_Exception
        Try
            If txtbox IsNot Nothing AndAlso String.IsNullOrWhiteSpace(txtbox.Text) Then

                Dim aa As RadDateTimeEditor = TryCast(ActiveEditor, RadDateTimeEditor)
                If aa IsNot Nothing Then
                    Dim ab As RadDateTimeEditorElement = TryCast(aa.EditorElement, RadDateTimeEditorElement)
                    If String.IsNullOrWhiteSpace(ab.TextBoxElement.TextBoxItem.TextBoxControl.Text) Then
                        ab.SetToNullValue()
                    End If

                End If


            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If

    End Sub

    ''' <summary>
    ''' CBool turns a Nothing check box value into False before the event is raised with the current
    ''' column.
    ''' </summary>
    Private Sub editor_ValueChanged(sender As Object, e As EventArgs)
        Dim editor = TryCast(sender, RadCheckBoxEditor)

        If editor IsNot Nothing Then
            RaiseEvent R_CheckBoxValueChanged(CBool(editor.Value), Me.CurrentColumn)
        End If
    End Sub

    ''' <summary>
    ''' Applies only to Original grids in Edit mode. An arrow key first commits the edit.
    ''' </summary>
    Private Sub tbElement_KeyDown(sender As Object, e As KeyEventArgs)
        Dim loEx As New R_Exception
        Try
            If Me.R_GridMode = R_eGridMode.Edit And Me.R_GridType = R_eGridType.Original Then
                If e.KeyCode = Keys.Down Then
                    Me.EndEdit()

                    ' On the last data row there is no next row to move to, so validation is
                    ' raised directly. RowValidated and the repaint follow only if no handler
                    ' cancels RowValidating.
                    If Me.GridNavigator.IsLastRow(Me.CurrentRow) = True And Me.CurrentRow.GetType.Equals(GetType(Telerik.WinControls.UI.GridViewDataRowInfo)) = True Then
                        Dim e1 As RowValidatingEventArgs = New RowValidatingEventArgs(Me.CurrentRow)
                        Dim e2 As RowValidatedEventArgs = New RowValidatedEventArgs(Me.CurrentRow)

                        MasterTemplate.EventDispatcher.RaiseEvent(Of RowValidatingEventArgs)(EventDispatcher.RowValidating, Me, e1)
                        If e1.Cancel = False Then
                            MasterTemplate.EventDispatcher.RaiseEvent(Of RowValidatedEventArgs)(EventDispatcher.RowValidated, Me, e2)
                            Me.CurrentRow.InvalidateRow()
                        End If
                    ElseIf TypeOf sender Is RadTextBoxEditorElement Then
                        Me.GridNavigator.SelectNextRow(1)
                    End If


                ElseIf e.KeyCode = Keys.Up Then
                    Me.EndEdit()

                    ' Mirrors the Down-key branch for the first row and upward movement.
                    If Me.GridNavigator.IsFirstRow(Me.CurrentRow) = True And Me.CurrentRow.GetType.Equals(GetType(Telerik.WinControls.UI.GridViewDataRowInfo)) = True Then
                        Dim e1 As RowValidatingEventArgs = New RowValidatingEventArgs(Me.CurrentRow)
                        Dim e2 As RowValidatedEventArgs = New RowValidatedEventArgs(Me.CurrentRow)

                        MasterTemplate.EventDispatcher.RaiseEvent(Of RowValidatingEventArgs)(EventDispatcher.RowValidating, Me, e1)
                        If e1.Cancel = False Then
                            MasterTemplate.EventDispatcher.RaiseEvent(Of RowValidatedEventArgs)(EventDispatcher.RowValidated, Me, e2)
                            Me.CurrentRow.InvalidateRow()
                        End If
                    ElseIf TypeOf sender Is RadTextBoxEditorElement Then
                        Me.GridNavigator.SelectPreviousRow(1)
                    End If
                End If
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If
    End Sub

    ''' <summary>
    ''' The sender's parent must be a GridDataCellElement. Only R_GridViewTextBoxColumn columns with
    ''' R_AllowSingleQuote False are checked, and for them the apostrophe key is swallowed.
    ''' </summary>
    Private Sub tbElement_KeyPress(sender As Object, e As KeyPressEventArgs)
        Dim lcCol = TryCast(CType(sender.parent, GridDataCellElement).ColumnInfo, R_GridViewTextBoxColumn)
        If lcCol IsNot Nothing AndAlso lcCol.R_AllowSingleQuote = False Then
            If CStr(e.KeyChar) = "'" Then
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs once per formatted cell and skips columns without a FieldName and rows without a bound
    ''' item. R_Format receives the result of R_Utility.Clone on the bound item, together with the
    ''' row's cells and the current grid mode.
    ''' </summary>
    Private Sub R_RadGridView_CellFormatting(sender As Object, e As CellFormattingEventArgs) Handles Me.CellFormatting
        Dim loEx As New R_Exception

        Try
            If Not DesignMode Then
                If Not String.IsNullOrEmpty(e.Column.FieldName) Then
                    If e.Row.DataBoundItem IsNot Nothing Then
                        Dim loCloneObject = R_Utility.Clone(e.Row.DataBoundItem)
                        RaiseEvent R_Format(loCloneObject, e.Row.Cells, R_GridMode)
                    End If
                End If
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If
    End Sub

End Class
