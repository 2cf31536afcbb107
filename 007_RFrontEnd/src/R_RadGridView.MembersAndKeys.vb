' Extends the Telerik RadGridView with a mode-driven editing layer. Private fields hold the grid
' mode (None, Normal, Add, Edit), grid type, permission flags and confirmation switches, and the
' event handlers read the mode before acting. Row changes, the Escape key and R_CancelEdit work
' with the owning form (_oForm) and a conductor grid to unlock records, roll back edits and
' announce cancels. Failures are gathered in an R_Exception and shown through the form instead of
' being thrown. Smaller handlers adjust tooltips, paging panel width, pasting, row and header
' formatting, and status text.
Option Compare Text
Option Strict Off

Imports System.ComponentModel
Imports System.Drawing
Imports R_Common
Imports R_Deployment
Imports R_FrontEnd.Events
Imports Telerik.WinControls
Imports Telerik.WinControls.Data
Imports Telerik.WinControls.UI

''' <summary>
''' Radgridview
''' </summary>
''' <remarks></remarks>
Partial Public Class R_RadGridView
    Inherits Telerik.WinControls.UI.RadGridView
    Implements R_IFontType

#Region "Member"
    Private _ADD As Boolean = False
    Private _EDIT As Boolean = False
    Private _OTHER As Boolean = False
    Private _HASDATA As Boolean = False
    ''' <summary>
    ''' value dari properti access
    ''' </summary>
    ''' <remarks></remarks>
    Friend _lAccessAllowAddNewRow As Boolean = False
    ''' <summary>
    ''' value dari properti access
    ''' </summary>
    ''' <remarks></remarks>
    Friend _lAccessAllowEditRow As Boolean = False
    ''' <summary>
    ''' value dari properti access
    ''' </summary>
    ''' <remarks></remarks>
    Friend _lAccessAllowDeleteRow As Boolean = False
    ''' <summary>
    ''' value dari properti AllowAddNewRowGrid sebelum Filtering
    ''' </summary>
    ''' <remarks></remarks>
    Friend _lOriginalAllowGridAdd As Boolean = False
    ''' <summary>
    ''' value dari properti AllowEditRowGrid sebelum Filtering
    ''' </summary>
    ''' <remarks></remarks>
    Friend _lOriginalAllowGridEdit As Boolean = False
    ''' <summary>
    ''' value dari properti AllowDeleteRowGrid sebelum Filtering
    ''' </summary>
    ''' <remarks></remarks>
    Friend _lOriginalAllowGridDelete As Boolean = False
    ''' <summary>
    ''' mengatur bisa/tidaknya menambah baris baru di grid
    ''' </summary>
    ''' <remarks></remarks>
    Private _lAllowGridAdd As Boolean = False
    ''' <summary>
    ''' mengatur bisa/tidaknya mengedit baris di grid
    ''' </summary>
    ''' <remarks></remarks>
    Private _lAllowGridEdit As Boolean = False
    ''' <summary>
    ''' mengatur bisa/tidaknya menghapus baris di grid
    ''' </summary>
    ''' <remarks></remarks>
    Private _lAllowGridDelete As Boolean = False

    Friend _lAllowCheckAdd As Boolean = False

    Friend _lAllowCheckEdit As Boolean = False

    Friend _lAllowCheckDelete As Boolean = False

    Private _lAllowBeforeAdd As Boolean = False

    Private _lAllowBeforeEdit As Boolean = False

    Private _lAllowBeforeDelete As Boolean = False
    ''' <summary>
    ''' add firts properti 
    ''' </summary>
    ''' <remarks></remarks>
    Private _lFirstAdd As Boolean = True
    ''' <summary>
    ''' edit first properti 
    ''' </summary>
    ''' <remarks></remarks>
    Private _lFirstEdit As Boolean = True
    '' <summary>
    '' Entity Service Result (Object)
    '' </summary>
    '' <remarks></remarks>

    Private _eGridType As R_eGridType = R_eGridType.Original

    ''' <summary>
    ''' Starts at None. CurrentRowChanging, ValueChanged and the Escape handling test R_GridMode and
    ''' skip their work while it is None. Several cancel paths below reset it to Normal.
    ''' </summary>
    Private _eGridMode As R_eGridMode = R_eGridMode.None
#End Region

#Region "[License]"
#End Region

#Region "Property"

#Region "_DataAdded"
    ''' <summary>
    ''' Data Added (just for Detail)
    ''' </summary>
    ''' <remarks></remarks>
    Private _lDataAdded As Boolean = False

#End Region

    ''' <summary>
    ''' Delete confirmation is on by default. Cancel confirmation is off by default (True), so
    ''' Escape and R_CancelEdit roll back without asking unless this is set to False.
    ''' </summary>
    Private _lDisableDeleteConfirmation As Boolean = False
    Private _lDisableCancelConfirmation As Boolean = True

#Region "_lLeave"
    Private _lleave As Boolean = False
#End Region

    ''' <summary>
    ''' ingfo : In-Focus  Out-Focus
    ''' </summary>
    ''' <remarks></remarks>
    Private _FontType As R_FontTypeEnumeration.eFontType = R_FontTypeEnumeration.eFontType.Reguler

    ''' <summary>
    ''' true if telerik subcribe
    ''' </summary>
    ''' <remarks></remarks>
    Private tbSubscribed As Boolean = False
    ''' <summary>
    ''' Filtering Mode
    ''' </summary>
    ''' <remarks></remarks>
    Private _FilteringMode As R_eGridFilter = R_eGridFilter.Excel
    ''' <summary>
    ''' Direct Binding
    ''' </summary>
    ''' <remarks></remarks>
    Private _DirectBinding As Boolean = False
    ''' <summary>
    '''Show Progress Bar 
    ''' </summary>
    ''' <remarks></remarks>
    Private _ShowProgressBar As Boolean = False
    ''' <summary>
    '''Show Refresh Button
    ''' </summary>
    ''' <remarks></remarks>
    Private _ShowRefreshButton As Boolean = False

    ''' <summary>
    ''' Show Status Bar
    ''' </summary>
    ''' <remarks></remarks>
    Private _ShowStatusBar As Boolean = False

    ''' <summary>
    ''' Member untuk Context Menu Item
    ''' </summary>
    ''' <remarks></remarks>

    ''' <summary>
    ''' Member untuk cek apakah user klik pada hyperlink
    ''' </summary>
    ''' <remarks></remarks>

    Private _IsHyperlinkClick As Boolean = False
#End Region

#Region "Context Menu Item Click"
#End Region
#Region "_SetEditGridColumnEvent"
#End Region

#Region "_SetGridColumnEvent"
#End Region

#Region "R_Function"

#Region "Context Menu Item Click"
    ''' <summary>
    ''' Passes the clicked item's Name as the identifier. The sender must be a RadMenuItem, or
    ''' DirectCast throws InvalidCastException.
    ''' </summary>
    Private Sub RadMenuItem_Click(sender As Object, e As EventArgs)
        RaiseEvent R_ContextMenuItemClick(sender, DirectCast(sender, RadMenuItem).Name)
    End Sub

#End Region

#Region "_GridCurrentRowChanging"
    ''' <summary>
    ''' Runs before the current row moves away from an existing row. In an Original-type grid it
    ''' forces Normal mode. When the conductor is a header and the form finds with lock, it releases
    ''' the lock on the row being left. Any failure sets e.Cancel, so the user stays on the row
    ''' whose lock could not be released, and the error is shown.
    ''' </summary>
    Private Sub R_RadGridView_CurrentRowChanging(sender As Object, e As CurrentRowChangingEventArgs) Handles Me.CurrentRowChanging
        If e.CurrentRow IsNot Nothing AndAlso Not Me.DesignMode AndAlso Not R_GridMode = R_eGridMode.None Then
            Dim loEx As New R_Exception
            Try
                If Me.R_GridType = R_eGridType.Original Then
                    ' Normal is set even if the unlock below then fails.
                    Me._eGridMode = R_eGridMode.Normal
                    ' This is an exact type match, so the new-row placeholder and other row kinds
                    ' never trigger an unlock.
                    If e.CurrentRow.GetType.Equals(GetType(GridViewDataRowInfo)) Then
                        Try
                            If _ConductorGrid IsNot Nothing Then
                                With _oForm
                                    If _ConductorGrid.R_IsHeader Then
                                        If .R_FindWithLock = True Then
                                            Dim llUnlocked As Boolean = False

                                            ' The already-locked flag is cleared before the unlock
                                            ' call. The Escape and R_CancelEdit paths clear it
                                            ' after their unlock.
                                            .R_SetAlreadyLocked(False)
                                            ' The unlock routine receives an R_Utility.Clone of
                                            ' the leaving row's bound item, not the item itself.
                                            .R_LockUnlockSub(R_FrontEnd.R_eLockUnlock.Unlock, R_Utility.Clone(e.CurrentRow.DataBoundItem), llUnlocked)

                                        End If

                                    End If
                                End With
                            End If
                        Catch ex As Exception
                            ' Prefixes the message so the displayed error names its source. The
                            ' outer Catch collects it.
                            Throw New Exception("GRIDVIEW.CurrentRowChanging - " & ex.Message)
                        End Try
                    End If
                End If
            Catch ex As Exception
                loEx.Add(ex)
            End Try
            If loEx.Haserror Then
                ' Cancelling the change keeps the current row where it is.
                e.Cancel = True
                _oForm.R_DisplayException(loEx)
            End If
        End If
    End Sub

#End Region

#Region "R_CellEndEdit"
    Private Sub R_RadGridView_CellEndEdit(sender As Object, e As GridViewCellEventArgs) Handles Me.CellEndEdit
        ' A cell whose Tag holds the marker "Clear" is emptied once editing ends, and the marker
        ' is removed so the clear happens only once. With Option Compare Text the comparison
        ' ignores case, and a Nothing Tag compares as "" and does not match.
        If e.Row.Cells(e.Column.Name).Tag = "Clear" Then
            e.Row.Cells(e.Column.Name).Value = Nothing
            e.Row.Cells(e.Column.Name).Tag = Nothing

        End If
    End Sub
#End Region

#Region "Handle Data GridView Error"
    ''' <summary>
    ''' Only an ArgumentOutOfRangeException raised while the new row is current is handled here. Any
    ''' other data error keeps the grid's default behaviour.
    ''' </summary>
    Private Sub R_RadGridView_DataError(sender As Object, e As GridViewDataErrorEventArgs) Handles Me.DataError
        If TypeOf e.Exception Is ArgumentOutOfRangeException Then
            If TypeOf Me.CurrentRow Is GridViewNewRowInfo Then
                ' The exception is swallowed. The row then goes through validation by hand
                ' instead.
                e.ThrowException = False
                Dim validatingArgs = New RowValidatingEventArgs(Me.CurrentRow)
                Dim validatedEventArgs = New RowValidatedEventArgs(Me.CurrentRow)

                ' Commits the pending editor value before the validation events are dispatched.
                Me.EndEdit()

                Me.MasterTemplate.EventDispatcher.RaiseEvent(Of RowValidatingEventArgs)(EventDispatcher.RowValidating, Me, validatingArgs)

                ' RowValidated is raised only if no RowValidating handler cancelled. Only then is
                ' the row repainted.
                If Not validatingArgs.Cancel Then
                    Me.MasterTemplate.EventDispatcher.RaiseEvent(Of RowValidatedEventArgs)(EventDispatcher.RowValidated, Me, validatedEventArgs)
                    Me.CurrentRow.InvalidateRow()
                End If

            End If
        End If
    End Sub
#End Region

#Region "R_GridValueChanged"
    ''' <summary>
    ''' On each value change outside None mode, any grid type except Navigator raises
    ''' R_SetGridColumn with the current cells and columns. The data argument is a clone of the
    ''' bound item, or Nothing when the row has none, such as the new row. Errors are shown through
    ''' the form.
    ''' </summary>
    Private Sub R_RadGridView_ValueChanged(sender As Object, e As EventArgs) Handles Me.ValueChanged
        Dim loResult As Object = Nothing
        Dim loEx As New R_Exception
        Try
            If Me.CurrentRow IsNot Nothing AndAlso Not Me.DesignMode AndAlso Not R_GridMode = R_eGridMode.None Then
                If Me.R_GridType <> R_eGridType.Navigator Then
                    If Me.CurrentRow.DataBoundItem IsNot Nothing Then
                        loResult = R_Utility.Clone(Me.CurrentRow.DataBoundItem)
                    End If
                    RaiseEvent R_SetGridColumn(loResult, Me.CurrentRow.Cells, Me.Columns)
                End If
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try
        If loEx.Haserror Then
            Me._oForm.R_DisplayException(loEx)
        End If
    End Sub
#End Region

#Region "GridResizeForPaging"
    ''' <summary>
    ''' row paging 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub R_RadGridView_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Keeps the paging panel as wide as the control and caps its height at 20 pixels.
        Me.GridViewElement.PagingPanelElement.MaxSize = New Size(Me.Width, 20)

    End Sub
#End Region

#Region "R_GridIsInfocus"
    ''' <summary>
    ''' During Add or Edit, Escape is reported as an input key. It then reaches OnKeyDown instead of
    ''' being handled as a dialog key by the form.
    ''' </summary>
    Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean

        If (R_GridMode = R_eGridMode.Add OrElse R_GridMode = R_eGridMode.Edit) Then

            If keyData = Keys.Escape Then
                Return True
            End If

        End If
        Return MyBase.IsInputKey(keyData)

    End Function

    ''' <summary>
    ''' Base key handling runs first. Then Escape in Add or Edit runs the cancel sequence shared
    ''' with R_CancelEdit: confirm, discard or roll back, notify the conductor, clean up, then
    ''' unlock. One difference: the existing-row branch here does not call CancelEdit after
    ''' resetting the item.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)

        If R_GridMode = R_eGridMode.Add OrElse R_GridMode = R_eGridMode.Edit Then

            Dim loEx As New R_Common.R_Exception
            Dim llCancel As Boolean = False

            ' Other keys in Add or Edit get only the base handling.
            If e.KeyCode = Keys.Escape Then
                Try
                    Try
                        If Not _lDisableCancelConfirmation Then
                            ' Message text and caption come from resource lookups for the current
                            ' UI culture, keyed CancelConf and CancelHeader.
                            Dim lsYesMsg As String = R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), "CancelConf", Threading.Thread.CurrentThread.CurrentUICulture, "R_FrontEnd_msgrsc")
                            Dim lsYesHead As String = R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), "CancelHeader", Threading.Thread.CurrentThread.CurrentUICulture, "R_FrontEnd_msgrsc")
                            If R_RadMessageBox.Show(lsYesMsg, lsYesHead, MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
                                ' This leaves only the inner Try. The outer Finally then skips
                                ' the unlock and _SetActivePredefined(False), as the edit goes on.
                                llCancel = True
                                Exit Try
                            End If
                        End If
                        If Me.CurrentRow IsNot Nothing Then
                            ' Clears any validation error left on the row being cancelled.
                            Me.CurrentRow.ErrorText = ""
                            ' New row: the mode drops to Normal first, then CancelEdit and
                            ' CancelAddNewRow discard the pending row. Existing row: _RollBackEdit
                            ' restores the values, ResetCurrentItem makes bound controls reread
                            ' the item, and R_SetEditGridColumn receives a fresh clone.
                            If Me.CurrentRow.GetType.Equals(GetType(GridViewNewRowInfo)) Then
                                Me._eGridMode = R_eGridMode.Normal
                                Me.CancelEdit()
                                Me.MasterView.TableAddNewRow.CancelAddNewRow()
                            Else
                                Me._RollBackEdit()
                                ' DataSource must be a BindingSource on this path. Otherwise
                                ' DirectCast throws, and the Catch below collects it and cleans
                                ' up.
                                DirectCast(Me.DataSource, BindingSource).ResetCurrentItem()

                                Dim loResult As Object = R_Utility.Clone(Me.CurrentRow.DataBoundItem)
                                RaiseEvent R_SetEditGridColumn(loResult, Me.CurrentRow.Cells, Me.Columns)
                            End If
                            If Me._ConductorGrid IsNot Nothing Then
                                ' Lets the conductor pass the Cancel status to the grids it
                                ' coordinates.
                                Me._ConductorGrid.R_NotifyAll(R_eGridStatus.Cancel)
                            End If
                            ' _CleanUp runs on success here and also in the Catch, so a failed
                            ' cancel still clears the editing state.
                            Me._CleanUp()
                        Else
                            ' With no current row, Count is read late-bound (Option Strict Off).
                            ' Only an empty source drops the mode to Normal; otherwise the mode
                            ' stays as it was.
                            If CType(Me.DataSource, Object).Count = 0 Then
                                Me._eGridMode = R_eGridMode.Normal
                            End If

                        End If
                    Catch ex As Exception
                        loEx.Add(ex)
                        Me._CleanUp()
                    End Try
                Finally
                    ' Unlocks only when the form reports a held lock and the cancel was not
                    ' declined. When the form finds with lock, nothing is released here; that lock
                    ' is released when the row changes, in CurrentRowChanging. A header conductor
                    ' unlocks the current data row but skips the new row. A detail conductor
                    ' unlocks with a clone of the header's current data, or Nothing if the header
                    ' has none.
                    With _oForm
                        If .R_AlreadyLocked = True AndAlso Not llCancel Then
                            If _ConductorGrid IsNot Nothing Then
                                If _ConductorGrid.R_IsHeader Then
                                    If .R_FindWithLock = True Then

                                    Else
                                        'Agar tidak Unlock ketika Cancel dan data belom exists
                                        If Me.CurrentRow.GetType.Equals(GetType(GridViewNewRowInfo)) Then
                                        ElseIf Me.CurrentRow.GetType.Equals(GetType(GridViewDataRowInfo)) Then
                                            Try
                                                Dim llUnlocked As Boolean = False
                                                Dim loParam As Object = Nothing

                                                loParam = R_Utility.Clone(Me.CurrentRow.DataBoundItem)

                                                .R_LockUnlockSub(R_eLockUnlock.Unlock, loParam, llUnlocked)
                                                .R_SetAlreadyLocked(False)
                                            Catch ex As Exception
                                                ' Codes 001 and 002 tell apart the header-row and
                                                ' detail-header unlock failures.
                                                loEx.Add("001", "GRIDVIEW.PreviewKeyDown - " & ex.Message)
                                            End Try
                                        End If
                                    End If
                                Else
                                    If _oForm.R_FindWithLock = True Then
                                    Else
                                        Try
                                            Dim llUnlocked As Boolean = False
                                            Dim loParam As Object = Nothing
                                            If .R_ConductorHeader.R_GetCurrentData() IsNot Nothing Then
                                                loParam = .R_ConductorHeader.R_CloneCurrentData()
                                            End If
                                            .R_LockUnlockSub(R_eLockUnlock.Unlock, loParam, llUnlocked)
                                            .R_SetAlreadyLocked(False)
                                        Catch ex As Exception
                                            loEx.Add("002", "GRIDVIEW.PreviewKeyDown - " & ex.Message)
                                        End Try
                                    End If
                                End If
                            End If
                        Else
                        End If
                    End With

                    ' Deactivation runs whenever a conductor exists and the cancel went ahead,
                    ' whether or not anything was locked.
                    If _ConductorGrid IsNot Nothing AndAlso Not llCancel Then
                        Me._ConductorGrid._SetActivePredefined(False)
                    End If
                End Try
            End If

            ' Errors from the cancel steps and from the unlock are shown together in one display.
            If loEx.Haserror Then
                _oForm.R_DisplayException(loEx)
            End If
        End If

    End Sub
#End Region

#Region "R_Pasting"
    ''' <summary>
    ''' Pasting is blocked only in Normal mode. Add, Edit and None still accept clipboard data.
    ''' </summary>
    Private Sub R_RadGridView_Pasting(ByVal sender As System.Object, ByVal e As Telerik.WinControls.UI.GridViewClipboardEventArgs) Handles Me.Pasting
        If Me.R_GridMode = R_eGridMode.Normal Then
            e.Cancel = True
        End If
    End Sub
#End Region

#Region "R_ToolTipNeeded"
    ''' <summary>
    ''' Tooltips are shown only outside Add and Edit. They apply to text, multiline and popup
    ''' columns whose R_WithToolTip is true, and show the trimmed cell text. For example, "  ABC  "
    ''' gives "ABC", and a blank value gives "". Every other cell gets an empty tooltip, and any
    ''' exception is silently ignored.
    ''' </summary>
    Private Sub R_RadGridView_ToolTipTextNeeded(sender As Object, e As ToolTipTextNeededEventArgs) Handles Me.ToolTipTextNeeded

        '------------------String------------------

        Dim loMainCellElement As GridDataCellElement =
           TryCast(sender, GridDataCellElement)

        Dim loEx As New R_Exception

        Try
            ' In Add or Edit the handler returns without touching e.ToolTipText.
            If Me.R_GridMode = R_eGridMode.Add Or Me.R_GridMode = R_eGridMode.Edit Then
                Return
            End If

            If loMainCellElement IsNot Nothing AndAlso
               (TypeOf loMainCellElement.ColumnInfo Is R_GridViewTextBoxColumn OrElse
                TypeOf loMainCellElement.ColumnInfo Is R_GridViewTextBoxMultilineColumn OrElse TypeOf loMainCellElement.ColumnInfo Is R_GridViewPopUpColumn) Then

                ' Typed as Object so R_WithToolTip is read late-bound across the three column
                ' classes.
                Dim loUcView As Object = loMainCellElement.ColumnInfo

                If CBool(loUcView.R_WithToolTip) = True Then
                    If String.IsNullOrWhiteSpace(loMainCellElement.Value) Then
                        e.ToolTipText = ""
                        Return
                    Else
                        e.ToolTipText = loMainCellElement.Value.ToString().Trim()
                        Return
                    End If
                End If
            End If
            ' Reached for other columns or when R_WithToolTip is false. The empty text suppresses
            ' the tooltip.
            e.ToolTipText = ""

        Catch ex As Exception

        End Try

        '------------------String------------------
    End Sub
#End Region

#Region "New"
    ''' <summary>
    ''' Validates the license through LicenseManager, which throws when no valid license is granted.
    ''' Then it applies the defaults: alternating rows, Excel-style filtering, fill-width columns,
    ''' no grouping and fast scrolling. Any failure is only reported with MsgBox, so the control is
    ''' still created, without whatever steps came after the failing one.
    ''' </summary>
    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        Try
            loLicense = DirectCast(System.ComponentModel.LicenseManager.Validate(GetType(R_RadGridView), Me), R_License)
            _ContextMenuItem = New R_ContextMenuItemCollection

            EnableAlternatingRowColor = True
            R_EnableFiltering = True
            ShowGroupedColumns = True
            R_AutoSizeColumnsMode = GridViewAutoSizeColumnsMode.Fill
            R_EnableGrouping = False
            R_FilteringMode = R_eGridFilter.Excel
            ' Header cell buttons give the Excel-style filter popups, and the separate filtering
            ' row stays hidden.
            Me.MasterTemplate.ShowHeaderCellButtons = True
            Me.MasterTemplate.ShowFilteringRow = False
            Me.EnableFastScrolling = True

        Catch ex As Exception
            MsgBox("R_RadGridView - New " & ex.Message)
        End Try

    End Sub
#End Region

#End Region

#Region "Event"


    ''' <summary>
    ''' Left-aligns the new-row placeholder text with a 20-pixel left indent.
    ''' </summary>
    Private Sub R_RadGridView_ViewRowFormatting(sender As Object, e As RowFormattingEventArgs) Handles Me.ViewRowFormatting


        Dim newRowInfo = TryCast(e.RowElement, GridNewRowElement)
        If newRowInfo IsNot Nothing Then
            newRowInfo.TextAlignment = ContentAlignment.MiddleLeft
            newRowInfo.Padding = New Padding(20, 0, 0, 0)
        End If
    End Sub
#Region "R_CancelEdit"
    ''' <summary>
    ''' R_CancelEdit
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub R_CancelEdit()
        ' Public entry to the same cancel sequence as Escape in OnKeyDown. It does nothing outside
        ' Add and Edit. For an existing row it also calls CancelEdit after resetting the item,
        ' which closes any open editor.
        If Me.R_GridMode = R_eGridMode.Add OrElse Me.R_GridMode = R_eGridMode.Edit Then
            Dim loEx As New R_Exception
            Dim llCancel As Boolean = False
            Try
                If Not _lDisableCancelConfirmation Then
                    Dim lsYesMsg As String = R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), "CancelConf", Threading.Thread.CurrentThread.CurrentUICulture, "R_FrontEnd_msgrsc")
                    Dim lsYesHead As String = R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), "CancelHeader", Threading.Thread.CurrentThread.CurrentUICulture, "R_FrontEnd_msgrsc")
                    If R_RadMessageBox.Show(lsYesMsg, lsYesHead, MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
                        ' Exit Try skips the rollback below, and the Finally block skips its
                        ' unlock and _SetActivePredefined(False), as the edit goes on.
                        llCancel = True
                        Exit Try
                    End If
                End If
                If Me.CurrentRow IsNot Nothing Then
                    Me.CurrentRow.ErrorText = ""
                    If Me.CurrentRow.GetType.Equals(GetType(GridViewNewRowInfo)) Then
                        Me._eGridMode = R_eGridMode.Normal
                        Me.CancelEdit()
                        Me.MasterView.TableAddNewRow.CancelAddNewRow()
                    Else
                        Me._RollBackEdit()
                        DirectCast(Me.DataSource, BindingSource).ResetCurrentItem()
                        ' Runs after the rollback and reset, so the editor closes over the
                        ' restored values.
                        Me.CancelEdit()

                        Dim loResult As Object = R_Utility.Clone(Me.CurrentRow.DataBoundItem)
                        RaiseEvent R_SetEditGridColumn(loResult, Me.CurrentRow.Cells, Me.Columns)
                    End If
                    If Me._ConductorGrid IsNot Nothing Then
                        Me._ConductorGrid.R_NotifyAll(R_eGridStatus.Cancel)
                    End If
                    Me._CleanUp()
                Else
                    If CType(Me.DataSource, Object).Count = 0 Then
                        Me._eGridMode = R_eGridMode.Normal

                    End If
                End If
            Catch ex As Exception
                loEx.Add(ex)
                Me._CleanUp()
            Finally

                With _oForm
                    If .R_AlreadyLocked = True AndAlso Not llCancel Then
                        If _ConductorGrid IsNot Nothing Then
                            If _ConductorGrid.R_IsHeader Then
                                If .R_FindWithLock = True Then

                                Else
                                    'Agar tidak Unlock ketika Cancel dan data belom exists
                                    If Me.CurrentRow Is Nothing OrElse Me.CurrentRow.GetType.Equals(GetType(GridViewNewRowInfo)) Then
                                    ElseIf Me.CurrentRow.GetType.Equals(GetType(GridViewDataRowInfo)) Then
                                        ' Unlock uses a clone of the row's bound item, then clears
                                        ' the already-locked flag only if the unlock did not
                                        ' throw.
                                        Try
                                            Dim llUnlocked As Boolean = False
                                            Dim loParam As Object = Nothing

                                            loParam = R_Utility.Clone(Me.CurrentRow.DataBoundItem)

                                            .R_LockUnlockSub(R_eLockUnlock.Unlock, loParam, llUnlocked)
                                            .R_SetAlreadyLocked(False)
                                        Catch ex As Exception
                                            ' The message labels are literal text. Codes 001 and
                                            ' 002 match those used by the Escape path.
                                            loEx.Add("001", "GRIDVIEW.KeyUp - " & ex.Message)
                                        End Try
                                    End If
                                End If
                            Else
                                If _oForm.R_FindWithLock = True Then
                                Else
                                    Try
                                        Dim llUnlocked As Boolean = False
                                        Dim loParam As Object = Nothing
                                        If .R_ConductorHeader.R_GetCurrentData() IsNot Nothing Then
                                            loParam = .R_ConductorHeader.R_CloneCurrentData()
                                        End If
                                        .R_LockUnlockSub(R_eLockUnlock.Unlock, loParam, llUnlocked)
                                        .R_SetAlreadyLocked(False)
                                    Catch ex As Exception
                                        loEx.Add("002", "GRIDVIEW.KeyUp - " & ex.Message)
                                    End Try
                                End If
                            End If
                        End If

                    Else
                    End If
                End With

                ' This runs whenever a conductor is present, unless the cancel was declined.
                If _ConductorGrid IsNot Nothing AndAlso Not llCancel Then
                    ' Deactivation also runs after a failed cancel, because the Finally still
                    ' executes.
                    Me._ConductorGrid._SetActivePredefined(False)
                End If

            End Try
            If loEx.Haserror Then
                _oForm.R_DisplayException(loEx)
            End If
        End If
    End Sub
#End Region

#Region "_SetOldState"
    ''' <summary>
    ''' reset value
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetOldState()
        ' Copies the grid's AllowEditRow and AllowDeleteRow into the header conductor's edit and
        ' delete capability. It has no effect without a conductor or when the conductor is not a
        ' header.
        If _ConductorGrid IsNot Nothing Then
            If _ConductorGrid.R_IsHeader Then
                _ConductorGrid._CanEdit = Me.AllowEditRow
                _ConductorGrid._CanDelete = Me.AllowDeleteRow
            End If
        End If
    End Sub
#End Region

#Region "_GridGroupByChanged"
    Private Sub R_RadGridView_GroupByChanged(sender As Object, e As GridViewCollectionChangedEventArgs) Handles Me.GroupByChanged
        '_RefreshPagingElement (true) pembatasan untuk mengatasi problem validasi pada saat penginputan first record
        If Me.DesignMode = False Then
            ' Only changes whose ResetReason is None refresh paging; full collection resets are
            ' skipped. The design-mode guard keeps this from running in the designer.
            If e.ResetReason = CollectionResetReason.None Then
                Me._RefreshPagingElement(True)
            End If
        End If

    End Sub
#End Region

#Region "_GridFilterChanged"
    Private Sub R_RadGridView_FilterChanged(sender As Object, e As GridViewCollectionChangedEventArgs) Handles Me.FilterChanged
        ' Same refresh rule as grouping, but without the design-mode check.
        If e.ResetReason = CollectionResetReason.None Then
            Me._RefreshPagingElement(True)
        End If
    End Sub
#End Region

#Region "R_GridViewCellFormatting"
    Private Sub R_RadGridView_ViewCellFormatting(sender As Object, e As CellFormattingEventArgs) Handles Me.ViewCellFormatting
        ' Option Compare Text makes this application ID test case-insensitive. Only that
        ' application gets solid light-grey borders, RGB 225,225,225, on header and table-header
        ' cells.
        If R_GlobalVar.ApplicationID = "ESS" Then
            Dim loHeader As GridHeaderCellElement = TryCast(e.CellElement, GridHeaderCellElement)
            If loHeader IsNot Nothing Then
                loHeader.BorderGradientStyle = GradientStyles.Solid
                loHeader.BorderColor = System.Drawing.Color.FromArgb(225, 225, 225)
            End If
            Dim loTableHeader As GridTableHeaderCellElement = TryCast(e.CellElement, GridTableHeaderCellElement)
            If loTableHeader IsNot Nothing Then
                loTableHeader.BorderGradientStyle = GradientStyles.Solid
                loTableHeader.BorderColor = System.Drawing.Color.FromArgb(225, 225, 225)
            End If
        End If
    End Sub
#End Region

#Region "Set Status Bar"
    Private Sub SetStatusBar()
        Try
            If _ShowStatusBar Then
                ' Shows the ChildRows count, the top-level rows the view currently shows. Errors,
                ' for example before the panel element exists, are ignored.
                _PanelElement.Label.Text = "Number of Rows : " & Me.ChildRows.Count
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Hyperlink Opening"
    ''' <summary>
    ''' Digunakan untuk mengecek user klik pada hyperlink atau tidak
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub R_RadGridView_HyperlinkOpening(sender As Object, e As HyperlinkOpeningEventArgs) Handles Me.HyperlinkOpening
        ' The flag is only set here and never reset in this handler, so whatever reads it sees it
        ' stay true after the first hyperlink opens.
        _IsHyperlinkClick = True
    End Sub
#End Region

#End Region

#Region "Methode"

#Region "Move Row"
    ''' <summary>
    ''' move Next Row (pastiin ada row sebelumnya)
    ''' </summary>
    ''' <param name="piStep"></param>
    ''' <remarks></remarks>
    Public Sub R_SelectNextRow(Optional piStep As Integer = 1)
        ' Moves the selection forward by piStep rows through the grid navigator (default 1).
        Me.GridNavigator.SelectNextRow(piStep)
    End Sub
    ''' <summary>
    ''' pastiin ada row sesudahnya
    ''' </summary>
    ''' <param name="piStep"></param>
    ''' <remarks></remarks>
    Public Sub R_SelectPreviousRow(Optional piStep As Integer = 1)
        ' Moves the selection back by piStep rows (default 1).
        Me.GridNavigator.SelectPreviousRow(piStep)
    End Sub
    ''' <summary>
    ''' pastiin sudah ada row pertama
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub R_SelectLastRow()
        ' Delegates to the navigator to select the last row.
        Me.GridNavigator.SelectLastRow()
    End Sub
    ''' <summary>
    ''' pastiin sudah ada row pertama
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub R_SelectFirstRow()
        ' Delegates to the navigator to select the first row.
        Me.GridNavigator.SelectFirstRow()
    End Sub
#End Region

#End Region

End Class
