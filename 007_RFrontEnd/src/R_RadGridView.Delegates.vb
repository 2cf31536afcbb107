Imports System.Linq.Expressions
Imports R_Common
Imports Telerik.WinControls
Imports Telerik.WinControls.Data
Imports Telerik.WinControls.Primitives
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.UI.ColumnChooser
Imports Telerik.WinControls.UI.Localization

Partial Public Class R_RadGridView
    Inherits Telerik.WinControls.UI.RadGridView
    Implements R_IFontType

#Region "Event"
    ''' <summary>
    ''' Lookup handlers receive the target form and its parameter ByRef, so a handler can set or
    ''' replace either one before the lookup form opens.
    ''' </summary>
    Public Delegate Sub R_Before_Open_LookUpFormEventHandler(ByVal sender As Object, ByVal e As EditorRequiredEventArgs, ByRef poTargetForm As R_FormBase, ByRef poParameter As Object)
    Public Delegate Sub R_Return_LookUpEventHandler(ByVal sender As Object, ByVal e As EditorRequiredEventArgs, ByVal poReturnObject As Object)
    Public Delegate Sub R_Before_Open_PopUpFormEventHandler(ByVal sender As Object, ByVal e As EditorRequiredEventArgs, ByRef poTargetForm As R_FormBase, ByRef poParameter As Object)
    ''' <summary>
    ''' The pop-up return handler gets the dialog result along with the returned object. This lets a
    ''' handler tell a confirmed pop-up from a cancelled one.
    ''' </summary>
    Public Delegate Sub R_Return_PopUpEventHandler(ByVal sender As Object, ByVal e As EditorRequiredEventArgs, ByVal poPopUpResult As DialogResult, ByVal poReturnObject As Object)
    ''' <summary>
    ''' The Check handlers report through plAllow ByRef. The caller acts on the value the handler
    ''' leaves in it.
    ''' </summary>
    Public Delegate Sub R_CheckGridAddEventHandler(ByVal poEntity As Object, ByRef plAllow As Boolean)
    Public Delegate Sub R_CheckGridEditEventHandler(ByVal poEntity As Object, ByRef plAllow As Boolean)
    Public Delegate Sub R_CheckGridDeleteEventHandler(ByVal poEntity As Object, ByRef plAllow As Boolean)
    ''' <summary>
    ''' Only the add check has no entity parameter, since there is no existing row to pass.
    ''' </summary>
    Public Delegate Sub R_CheckAddEventHandler(ByRef plAllow As Boolean)
    Public Delegate Sub R_CheckEditEventHandler(ByVal poEntity As Object, ByRef plAllow As Boolean)
    Public Delegate Sub R_CheckDeleteEventHandler(ByVal poEntity As Object, ByRef plAllow As Boolean)
    Public Delegate Sub R_BeforeAddEventHandler(ByRef plAllow As Boolean)
    Public Delegate Sub R_BeforeEditEventHandler(ByVal poEntity As Object, ByRef plAllow As Boolean)
    ''' <summary>
    ''' UserDeletingRow raises R_BeforeDelete with a clone of the row's bound item. plAllow starts
    ''' out holding the grid's original delete permission. If a handler leaves it False, the row
    ''' removal is cancelled before any lock or R_ServiceDelete call.
    ''' </summary>
    Public Delegate Sub R_BeforeDeleteEventHandler(ByVal poEntity As Object, ByRef plAllow As Boolean)
    Public Delegate Sub R_AfterAddEventHandler(ByVal poGridCellCollection As GridViewCellInfoCollection)
    Public Delegate Sub R_AfterSaveEventHandler(ByVal poEntity As Object, ByVal poGridCellCollection As GridViewCellInfoCollection, ByVal peGridMode As R_eGridMode)
    ''' <summary>
    ''' UserDeletedRow raises R_AfterDelete after the row is removed, and only for Original and
    ''' BatchUpdating grids. It passes no data.
    ''' </summary>
    Public Delegate Sub R_AfterDeleteEventHandler()
    ''' <summary>
    ''' A validation handler cancels through plCancel ByRef and can hand back text in pcMessage for
    ''' the caller to show.
    ''' </summary>
    Public Delegate Sub R_ValidationEventHandler(ByVal poGridCellCollection As GridViewCellInfoCollection, ByVal peGridMode As R_eGridMode, ByRef plCancel As Boolean, ByRef pcMessage As String)
    Public Delegate Sub R_SavingEventHandler(ByVal poEntity As Object, ByVal poGridCellCollection As GridViewCellInfoCollection, ByVal peGridMode As R_eGridMode)
    Public Delegate Sub R_SetAddGridColumnEventHandler(ByVal poGridCellCollection As GridViewCellInfoCollection, ByVal poGridColumnCollection As GridViewColumnCollection)
    Public Delegate Sub R_SetEditGridColumnEventHandler(ByVal poEntity As Object, ByVal poGridCellCollection As GridViewCellInfoCollection, ByVal poGridColumnCollection As GridViewColumnCollection)
    Public Delegate Sub R_SetGridColumnEventHandler(ByVal poEntity As Object, ByVal poGridCellCollection As GridViewCellInfoCollection, ByVal poGridColumnCollection As GridViewColumnCollection)
    Public Delegate Sub R_DisplayEventHandler(ByVal poEntity As Object, ByVal poGridCellCollection As GridViewCellInfoCollection, ByVal peGridMode As R_eGridMode)
    Public Delegate Sub R_FormatEventHandler(ByVal poEntity As Object, ByVal poGridCellCollection As GridViewCellInfoCollection, ByVal peGridMode As R_eGridMode)
    ''' <summary>
    ''' Service handlers return their results through the ByRef result parameters rather than a
    ''' return value.
    ''' </summary>
    Public Delegate Sub R_ServiceGetListRecordEventHandler(ByVal poEntity As Object, ByRef poListEntityResult As Object)
    Public Delegate Sub R_ServiceGetRecordEventHandler(ByVal poEntity As Object, ByRef poEntityResult As Object)
    ''' <summary>
    ''' R_ServiceDelete gets a clone taken after R_BeforeDelete has run. If it throws, the row
    ''' removal is cancelled and any lock taken for the delete is released.
    ''' </summary>
    Public Delegate Sub R_ServiceDeleteEventHandler(ByVal poEntity As Object)
    Public Delegate Sub R_ServiceSaveEventHandler(ByVal poEntity As Object, ByVal peGridMode As R_eGridMode, ByRef poEntityResult As Object)
    Public Delegate Sub R_AfterSaveBatchEventHandler(ByVal poEntity As Object, ByVal poGridRowCollection As GridViewRowCollection)
    Public Delegate Sub R_ServiceSaveBatchEventHandler(ByVal poEntityCollection As Object)
    Public Delegate Sub R_CheckBoxValueChangedEventHandler(ByVal plValue As Boolean, ByVal poGridViewColumn As GridViewColumn)
    Public Delegate Sub R_CheckBoxValueChangingEventHandler(ByVal sender As Object, ByVal e As R_CheckBoxValueChangingEventArgs)
    ''' <summary>
    ''' The auto-complete handler supplies the column's data by assigning the DataTable ByRef.
    ''' </summary>
    Public Delegate Sub R_SetAutoCompleteDataEventHandler(ByVal poColumn As R_GridViewAutoCompleteColumn, ByRef poDataTable As DataTable)
    ''' <summary>
    ''' ContextMenuOpening raises this once for each custom item, passing the item's Enabled value
    ''' ByRef. Whatever value the handler leaves is then copied to the new menu item's Enabled.
    ''' </summary>
    Public Delegate Sub R_ContextMenuItemValidateEventHandler(ByVal poMenuItem As RadMenuItem, ByRef plEnabled As Boolean)
    Public Delegate Sub R_ContextMenuItemClickEventHandler(ByVal sender As Object, ByVal pcName As String)

#End Region

End Class
