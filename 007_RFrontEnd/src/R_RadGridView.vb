' Extends the Telerik RadGridView so a grid can be driven by an R_Conductor or R_ConductorGrid,
' which coordinate add, edit, delete and save through the many events the hosting form handles.
' Setting the conductor properties registers the grid with the conductor through CollectGRID, and
' the enable flags register further roles, so R_ConductorSource must be assigned before any enable
' flag. R_EnableADD and R_EnableEDIT exclude R_EnableOTHER and the reverse. The public methods
' wrap private workers and collect any exception into an R_Exception that is shown through the
' owning form. Option Compare Text makes every string comparison here case-insensitive.
Option Compare Text

Imports System.ComponentModel
Imports System.Drawing.Design
Imports R_Common
Imports R_FrontEnd.R_FontTypeEnumeration
Imports Telerik.WinControls.UI

<ToolboxBitmap(GetType(RadGridView)), LicenseProvider(GetType(R_LicenseProvider))>
Partial Public Class R_RadGridView
    Inherits RadGridView
    Implements R_IFontType

    'For Conductor internal use
    Private _Conductor As R_Conductor
    ''' <summary>
    ''' Assigned only through R_ConductorGridSource, and only while the incoming conductor grid has
    ''' no grid of its own yet.
    ''' </summary>
    Private _ConductorGrid As R_ConductorGrid

    Private _oBSOriginalBeforeEdit As Object
    Private _oEntityResult As Object

    ''' <summary>
    ''' Every public wrapper below shows collected errors through this form, so it must be assigned
    ''' before any of them can catch an exception.
    ''' </summary>
    Private _oForm As R_FormBase 'Form of Grid
    Private _oEditorRequiredSender As Object
    Private _oEditorRequiredEventArguments As EditorRequiredEventArgs

    Private loLicense As R_License

    ''' <summary>
    ''' Backing value for R_NewRowText; the getter returns this field, not
    ''' MasterTemplate.NewRowText, so a direct change to the template is not reflected here.
    ''' </summary>
    Private _lcNewRowText As String

    'Confirmation

    Private _OldParameter As Object

    ''' <summary>
    ''' Of these events, only R_CheckEdit, R_CheckDelete, R_Display and R_SetEditGridColumn are
    ''' raised here, all from _SetEntity, each given what R_Utility.Clone returns for the current
    ''' row's bound item.
    ''' </summary>
    Public Event R_Before_Open_LookUpForm As R_Before_Open_LookUpFormEventHandler
    Public Event R_Return_LookUp As R_Return_LookUpEventHandler
    Public Event R_CheckGridAdd As R_CheckGridAddEventHandler
    Public Event R_CheckGridEdit As R_CheckGridEditEventHandler
    Public Event R_CheckGridDelete As R_CheckGridDeleteEventHandler
    Public Event R_CheckAdd As R_CheckAddEventHandler
    Public Event R_CheckEdit As R_CheckEditEventHandler
    Public Event R_CheckDelete As R_CheckDeleteEventHandler
    Public Event R_BeforeAdd As R_BeforeAddEventHandler
    Public Event R_BeforeEdit As R_BeforeEditEventHandler
    Public Event R_BeforeDelete As R_BeforeDeleteEventHandler
    Public Event R_AfterAdd As R_AfterAddEventHandler
    Public Event R_AfterSave As R_AfterSaveEventHandler
    Public Event R_AfterDelete As R_AfterDeleteEventHandler
    Public Event R_Validation As R_ValidationEventHandler
    Public Event R_Saving As R_SavingEventHandler
    Public Event R_SetAddGridColumn As R_SetAddGridColumnEventHandler
    Public Event R_SetEditGridColumn As R_SetEditGridColumnEventHandler
    Public Event R_SetGridColumn As R_SetGridColumnEventHandler
    Public Event R_Display As R_DisplayEventHandler
    Public Event R_Format As R_FormatEventHandler
    Public Event R_ServiceGetListRecord As R_ServiceGetListRecordEventHandler
    Public Event R_ServiceGetRecord As R_ServiceGetRecordEventHandler
    Public Event R_ServiceDelete As R_ServiceDeleteEventHandler
    Public Event R_ServiceSave As R_ServiceSaveEventHandler
    Public Event R_AfterSaveBatch As R_AfterSaveBatchEventHandler
    Public Event R_ServiceSaveBatch As R_ServiceSaveBatchEventHandler
    Public Event R_CheckBoxValueChanged As R_CheckBoxValueChangedEventHandler
    Public Event R_SetAutoCompleteData As R_SetAutoCompleteDataEventHandler
    Public Event R_Before_Open_PopUpForm As R_Before_Open_PopUpFormEventHandler
    Public Event R_Return_PopUp As R_Return_PopUpEventHandler
    Public Event R_CheckBoxValueChanging As R_CheckBoxValueChangingEventHandler
    Public Event R_ContextMenuItemValidate As R_ContextMenuItemValidateEventHandler
    Public Event R_ContextMenuItemClick As R_ContextMenuItemClickEventHandler

    ''' <summary>
    ''' Initializes a new instance of the R_RadGridView class.
    ''' </summary>
    ''' <param name="container">The component container.</param>
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New(container As System.ComponentModel.IContainer)
        ' MyClass.New calls this class's own parameterless constructor, so the normal
        ' initialisation runs before the grid joins the container.
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If (container IsNot Nothing) Then
            ' Joining the container lets the designer-generated container dispose the grid
            ' together with its form.
            container.Add(Me)
        End If
    End Sub

    ''' <summary>
    ''' Releases resources used by the R_RadGridView control.
    ''' </summary>
    ''' <param name="disposing">True to also dispose managed components.</param>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(disposing As Boolean)
        ' The Finally block makes sure the base RadGridView is disposed even if disposing the
        ' components throws.
        Try
            If (disposing) Then

                If (components IsNot Nothing) Then

                    components.Dispose()

                End If

            End If
        Finally

            MyBase.Dispose(disposing)

        End Try
    End Sub

    ''' <summary>
    ''' IContainer object that contains all of the components in the current container.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
    End Sub

#Region "Public Property"

    <Browsable(False)>
    Public Property R_DataAdded() As Boolean
        Get

            Return _lDataAdded

        End Get
        Set(ByVal value As Boolean)

            _lDataAdded = value

        End Set
    End Property

    ''' <summary>
    ''' Conductor that used by grid
    ''' </summary>
    <Category("Sollania Conductor Source")>
    Public Property R_ConductorSource() As R_Conductor
        Get

            Return _Conductor

        End Get
        Set(ByVal value As R_Conductor)

            ' Each non-Nothing assignment calls CollectGRID on the new conductor; assigning
            ' Nothing only clears the field and makes no call to the previous conductor.
            _Conductor = value

            If _Conductor IsNot Nothing Then

                _Conductor.CollectGRID(Me)

            End If

        End Set
    End Property
    <Category("Sollania Conductor Source")>
    Public Property R_ConductorGridSource() As R_ConductorGrid
        Get

            Return _ConductorGrid

        End Get
        Set(ByVal value As R_ConductorGrid)
            ' Assigning Nothing leaves the current value in place, so this property cannot be
            ' cleared once set.
            If value IsNot Nothing Then
                ' A conductor grid is accepted only while its R_Grid is Nothing; if it already
                ' belongs to this grid the assignment is silently ignored and the field is left as
                ' it was.
                If value.R_Grid Is Nothing Then
                    _ConductorGrid = value

                    If _ConductorGrid IsNot Nothing Then
                        _ConductorGrid.CollectGRID(Me)
                    End If
                Else
                    ' One conductor grid may serve a single grid, so a conductor grid already
                    ' bound to another grid is refused with a message and the field is left as it
                    ' was.
                    If value.R_Grid IsNot Me Then
                        MsgBox("1 Conductor grid can only have 1 grid")
                    End If
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Status Add
    ''' </summary>
    <DefaultValue(False), Category("Sollania_Enable")>
    Public Property R_EnableADD() As Boolean
        Get

            Return _ADD

        End Get
        Set(ByVal value As Boolean)

            ' Without a conductor the value is dropped after a message box, which makes the order
            ' in which the designer sets properties matter.
            If _Conductor IsNot Nothing Then
                ' Any assignment, False included, is refused while R_EnableOTHER is True.
                If R_EnableOTHER = False Then
                    _ADD = value

                    ' Only True notifies the conductor; setting False changes the field without
                    ' telling the conductor.
                    If _ADD = True Then

                        _Conductor.CollectADD(Me)

                    End If
                Else
                    MsgBox("You cannot set EnableADD Value as [TRUE] if you already set EnableOTHER property", MsgBoxStyle.Exclamation, "Warning")
                End If
            Else
                MsgBox("Conductor Source Can't Empty", MsgBoxStyle.Exclamation, "Warning")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Status Edit
    ''' </summary>
    <DefaultValue(False), Category("Sollania_Enable")>
    Public Property R_EnableEDIT() As Boolean
        Get

            Return _EDIT

        End Get
        Set(ByVal value As Boolean)

            ' Same rules as R_EnableADD: a conductor is required, R_EnableOTHER must be False, and
            ' only True calls CollectEDIT.
            If _Conductor IsNot Nothing Then
                If R_EnableOTHER = False Then
                    _EDIT = value

                    If _EDIT = True Then

                        _Conductor.CollectEDIT(Me)

                    End If
                Else
                    MsgBox("You cannot set EnableEDIT Value as [TRUE] if you already set EnableOTHER property", MsgBoxStyle.Exclamation, "Warning")
                End If
            Else
                MsgBox("Conductor Source Can't Empty", MsgBoxStyle.Exclamation, "Warning")
            End If

        End Set
    End Property

    <DefaultValue(False), Category("Sollania_Enable")>
    Public Property R_EnableOTHER() As Boolean
        Get

            Return _OTHER

        End Get
        Set(ByVal value As Boolean)

            If _Conductor IsNot Nothing Then
                ' Both flags must be False; for example, with R_EnableEDIT True, even assigning
                ' False here is refused with the warning.
                If R_EnableADD = False And R_EnableEDIT = False Then
                    _OTHER = value

                    If _OTHER = True Then
                        _Conductor.CollectOTHER(Me)

                    End If
                Else
                    MsgBox("You cannot set EnableOTHER Value as [TRUE] if you already set EnableADD or EnableEDIT", MsgBoxStyle.Exclamation, "Warning")
                End If
            Else
                MsgBox("Conductor Source Can't Empty", MsgBoxStyle.Exclamation, "Warning")
            End If

        End Set
    End Property

    <DefaultValue(False), Category("Sollania_Enable")>
    Public Property R_EnableHASDATA() As Boolean
        Get

            Return _HASDATA

        End Get
        Set(ByVal value As Boolean)

            ' Unlike the other enable flags, HASDATA has no exclusion rule and needs only a
            ' conductor.
            If _Conductor IsNot Nothing Then
                _HASDATA = value

                If _HASDATA = True Then
                    _Conductor.CollectHASDATA(Me)
                End If
            Else
                MsgBox("Conductor Source Can't Empty", MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
    End Property

    <Category("Sollania Grid Type"),
    Description("Grid Type of current grid"),
    DefaultValue(R_eGridType.Original)>
    Public Property R_GridType() As R_eGridType
        Get
            Return _eGridType
        End Get
        Set(ByVal value As R_eGridType)
            _eGridType = value
        End Set
    End Property

    Public Overrides Property ThemeClassName() As String
        Get
            ' Returning the base RadGridView type name makes this derived control use the theme
            ' styles registered for RadGridView; the setter discards any value.
            Return GetType(RadGridView).FullName
        End Get
        Set(value As String)

        End Set
    End Property

    ''' <summary>
    ''' Hidden from the property grid so that grouping is set through R_EnableGrouping, which
    ''' carries its own designer default of False.
    ''' </summary>
    <Browsable(False)>
    Public Overloads Property EnableGrouping() As Boolean
        Get
            Return MyBase.EnableGrouping
        End Get
        Set(value As Boolean)
            MyBase.EnableGrouping = value
        End Set
    End Property
    <DefaultValue(False)>
    Public Property R_EnableGrouping() As Boolean
        Get
            Return MyBase.EnableGrouping
        End Get
        Set(value As Boolean)
            MyBase.EnableGrouping = value
        End Set
    End Property
    <Browsable(False)>
    Public Overloads Property AutoSizeColumnsMode() As GridViewAutoSizeColumnsMode
        Get
            Return MyBase.AutoSizeColumnsMode
        End Get
        Set(value As GridViewAutoSizeColumnsMode)
            MyBase.AutoSizeColumnsMode = value
        End Set
    End Property
    ''' <summary>
    ''' The designer default is given as the raw enum value 2; both this and the hidden
    ''' AutoSizeColumnsMode read and write the same base property.
    ''' </summary>
    <DefaultValue(2), Browsable(True)>
    Public Property R_AutoSizeColumnsMode() As GridViewAutoSizeColumnsMode
        Get
            Return MyBase.AutoSizeColumnsMode
        End Get
        Set(value As GridViewAutoSizeColumnsMode)
            MyBase.AutoSizeColumnsMode = value
        End Set
    End Property
    <Browsable(False)>
    Public ReadOnly Property R_GridMode() As R_eGridMode
        Get
            Return _eGridMode
        End Get
    End Property

    <Category("Sollania Grid Text"),
   Description("Text on add new row")>
    Public Property R_NewRowText() As String

        Get
            Return _lcNewRowText
        End Get

        Set(ByVal value As String)
            _lcNewRowText = value
            ' Pushing the text into MasterTemplate makes it appear on the grid's new-row line
            ' straight away.
            MasterTemplate.NewRowText = _lcNewRowText
        End Set

    End Property

    ''' <summary>
    ''' Set true if want to disable deletion confirmation.
    ''' </summary>
    <Browsable(True),
    Category("Sollania"),
    Description("If set 'true', default confirmation message from framework will be disabled"),
    DefaultValue(False)>
    Public Property R_DisableDeleteConfirmation As Boolean
        Get
            Return _lDisableDeleteConfirmation
        End Get
        Set(value As Boolean)
            _lDisableDeleteConfirmation = value
        End Set
    End Property

    ''' <summary>
    ''' Set true if want to disable cancel in deletion confirmation.
    ''' </summary>
    <Browsable(True),
    Category("Sollania"),
    Description("If set 'true', default confirmation message from framework will be disabled"),
    DefaultValue(True)>
    Public Property R_DisableCancelConfirmation As Boolean
        Get
            Return _lDisableCancelConfirmation
        End Get
        Set(value As Boolean)
            _lDisableCancelConfirmation = value
        End Set
    End Property

    <Category("Sollania Font Type"),
    Description("Font type that will be used in current control."),
    DefaultValue(R_FontTypeEnumeration.eFontType.Reguler)>
    Public Property R_FontType() As eFontType Implements R_IFontType.R_FontType
        Get
            Return _FontType
        End Get
        Set(ByVal value As eFontType)
            _FontType = value
            ' Re-applies the font through R_RadControlExt as soon as the type changes, so a change
            ' at runtime also takes effect immediately.
            R_RadControlExt.setFont(Me, Me)
        End Set
    End Property

    Dim _IsFromNavigator As Boolean
    <DefaultValue(False), Browsable(False)>
    Friend Property R_IsFromNavigator As Boolean
        Get
            Return _IsFromNavigator
        End Get
        Set(value As Boolean)
            _IsFromNavigator = value
        End Set
    End Property

    <Browsable(False)>
    Public Overloads Property EnableFiltering As Boolean
        Get
            Return MyBase.EnableFiltering
        End Get
        Set(value As Boolean)
            MyBase.EnableFiltering = value
        End Set
    End Property

    <DefaultValue(True), Browsable(True),
    Description("Override property from original EnableFiltering property.")>
    Public Property R_EnableFiltering() As Boolean
        Get
            ' Routes through the hidden EnableFiltering overload, which reads and writes the base
            ' property, so both names always agree.
            Return EnableFiltering
        End Get
        Set(ByVal value As Boolean)
            EnableFiltering = value
        End Set
    End Property
    Private _lAutoIncrement As Boolean
    <Browsable(True),
    Category("Sollania"),
    Description("Set 'true' for Auto increment Identity"),
    DefaultValue(False)>
    Public Property R_IsAutoIncrementIdentity() As Boolean
        Get
            Return _lAutoIncrement
        End Get
        Set(value As Boolean)
            _lAutoIncrement = value
        End Set
    End Property

    Private _cAutoIncrementKeyGUID As String

    Private _FocusedColumn As GridViewColumn
    ''' <summary>
    ''' Set filtering mode of grid. By default will be use Microsoft Office Excel filtering mode.
    ''' </summary>
    <Browsable(True),
    DefaultValue(R_eGridFilter.Excel), Description("Set FilteringMode property.")>
    Public Property R_FilteringMode() As R_eGridFilter
        Get
            Return _FilteringMode
        End Get
        Set(ByVal value As R_eGridFilter)
            _FilteringMode = value

            ' Excel mode shows header-cell filter buttons and hides the filter row; any other
            ' R_eGridFilter value does the reverse.
            If _FilteringMode = R_eGridFilter.Excel Then
                MasterTemplate.ShowHeaderCellButtons = True
                MasterTemplate.ShowFilteringRow = False
            Else
                MasterTemplate.ShowHeaderCellButtons = False
                MasterTemplate.ShowFilteringRow = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Set direct binding to table
    ''' </summary>
    ''' <remarks>If you used this property you need to create bindingsource then set directly for datasource and set descriptor also</remarks>
    <Obsolete("Not used"),
    Browsable(False),
    DefaultValue(False),
    Description("Set R_DirectBinding property.")>
    Public Property R_DirectBinding() As Boolean
        Get
            Return _DirectBinding
        End Get
        Set(ByVal value As Boolean)
            _DirectBinding = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the column last passed to R_SetCellFocus; it stays Nothing until that method is
    ''' called.
    ''' </summary>
    Friend ReadOnly Property R_FocusedColumn() As GridViewColumn
        Get
            Return _FocusedColumn
        End Get
    End Property

    ''' <summary>
    ''' Will show progress bar in grid footer if this property set to 'True'.
    ''' </summary>
    <Browsable(True),
    DefaultValue(False),
    Description("Set 'True' if want to show progress bar in grid footer.")>
    Public Property R_ShowProgressBar() As Boolean
        Get
            Return _ShowProgressBar
        End Get
        Set(ByVal value As Boolean)
            _ShowProgressBar = value
        End Set
    End Property

    ''' <summary>
    ''' Will show refresh button in grid footer if this property set to 'True'.
    ''' </summary>
    <Browsable(True),
     DefaultValue(False),
     Description("Set 'True' if want to show refresh button in grid footer.")>
    Public Property R_ShowRefreshButton() As Boolean
        Get
            Return _ShowRefreshButton
        End Get
        Set(ByVal value As Boolean)
            _ShowRefreshButton = value
        End Set
    End Property
    ''' <summary>
    ''' Footer element holding the progress bar; R_SetProgressBarValue does nothing while this is
    ''' Nothing.
    ''' </summary>
    Private _PanelElement As R_FooterGridViewElement

    ''' <summary>
    ''' Will show status bar with texts in grid footer if this property set to 'True'.
    ''' </summary>
    <Browsable(True),
    DefaultValue(False),
     Description("Set 'True' if want to show status bar in grid footer.")>
    Public Property R_ShowStatusBar() As Boolean
        Get
            Return _ShowStatusBar
        End Get
        Set(ByVal value As Boolean)
            _ShowStatusBar = value
        End Set
    End Property

    ''' <summary>
    ''' Content serialization makes the designer write out the items of the collection rather than
    ''' replace the read-only collection itself.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
    RefreshProperties(RefreshProperties.Repaint)>
    Public ReadOnly Property R_ContextMenuItem() As R_ContextMenuItemCollection
        Get
            Return _ContextMenuItem
        End Get
    End Property
    Private _ContextMenuItem As R_ContextMenuItemCollection

#End Region

#Region "Public Method"

    ''' <summary>
    ''' Copies an edited entity back into the current row, then re-runs the edit and delete checks
    ''' and the display events for that row; for any R_GridType other than Original nothing happens.
    ''' </summary>
    Public Sub _SetEntity(poCurrentEntity As Object)

        Dim loEx As New R_Exception
        Dim loOBJGrid As Object
        Dim loOBJForm As Object
        Dim loOrgType As Type
        Dim loNewType As Type
        Dim lcColumnName As String
        Dim loValue As Object

        Try
            ' Needs a current row bound to an item; with no current row this fails and the error
            ' is shown through the form.
            loOBJGrid = CurrentRow.DataBoundItem

            If R_GridType = R_eGridType.Original Then
                loOBJForm = poCurrentEntity

                loOrgType = loOBJGrid.GetType
                loNewType = loOBJForm.GetType

                lcColumnName = ""

                ' Walks the properties of the row item's type and reads each one from the
                ' same-named property of the entity; if the entity's type lacks one of them,
                ' GetProperty returns Nothing and the call on it throws.
                For Each loProperty As Reflection.PropertyInfo In loOrgType.GetProperties
                    lcColumnName = loProperty.Name.Trim
                    ' ExtensionData is skipped, and under Option Compare Text a property spelled
                    ' with different letter case is skipped too.
                    If lcColumnName <> "ExtensionData" Then
                        loValue = loNewType.GetProperty(lcColumnName).GetValue(loOBJForm, Nothing)
                        ' Nothing values are not copied, so a property cleared to Nothing in the
                        ' entity keeps its old value in the row.
                        If loValue IsNot Nothing Then
                            loProperty.SetValue(loOBJGrid, loValue, Nothing)
                        End If
                    End If
                Next

                ' The cast requires DataSource to be a BindingSource; ResetCurrentItem makes the
                ' bound cells show the values just copied in.
                CType(DataSource, BindingSource).ResetCurrentItem()

                'Start 
                _lAllowCheckEdit = _lAllowGridEdit
                ' The check flags restart from the grid-level permissions before each check, so a
                ' refusal from an earlier row does not carry over.
                _lAllowCheckDelete = _lAllowGridDelete

                Dim loEnClone As Object = R_Utility.Clone(CurrentRow.DataBoundItem)
                ' The flag is read back after the event, so a handler can refuse the edit only if
                ' the event's delegate passes the flag ByRef.
                RaiseEvent R_CheckEdit(loEnClone, _lAllowCheckEdit)

                loEnClone = R_Utility.Clone(CurrentRow.DataBoundItem)
                RaiseEvent R_CheckDelete(loEnClone, _lAllowCheckDelete)
                'Finish

                AllowEditRow = _lAllowCheckEdit And _lAccessAllowEditRow
                ' A row action needs both the check result and the access right, for example check
                ' True with access False gives AllowDeleteRow False.
                AllowDeleteRow = _lAllowCheckDelete And _lAccessAllowDeleteRow

                ' Columns are used late-bound as Object, so each column must expose R_EnableEDIT
                ' at run time; a column that does not makes this loop throw.
                For Each loColumn As Object In Columns
                    loColumn.ReadOnly = Not loColumn.R_EnableEDIT
                Next

                loEnClone = R_Utility.Clone(CurrentRow.DataBoundItem)
                ' R_Display gets the current grid mode so handlers can format cells differently
                ' for each mode.
                RaiseEvent R_Display(loEnClone, CurrentRow.Cells, R_GridMode())

                loEnClone = R_Utility.Clone(CurrentRow.DataBoundItem)
                RaiseEvent R_SetEditGridColumn(loEnClone, CurrentRow.Cells, Columns)

            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            ' Errors from any step are gathered in the R_Exception and shown once, so a failure
            ' part way leaves the steps already done in place.
            _oForm.R_DisplayException(loEx)
        End If

    End Sub

    Public Sub R_SetTextLanguageBaseGrid(Optional poGridView As R_RadGridView = Nothing)
        Dim loEx As New R_Exception

        Try
            If poGridView Is Nothing Then
                ' With no argument the grid applies the language text to itself.
                poGridView = Me
            End If

            _SetTextLanguageBaseGrid(poGridView)

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If
    End Sub

    Public Sub R_RefreshGrid(ByVal poParameter As Object)
        Dim loEx As New R_Exception

        Try
            ' A Nothing parameter is ignored and no refresh happens; _OldParameter is not touched
            ' here.
            If poParameter IsNot Nothing Then
                _RefreshGrid(poParameter)
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If
    End Sub

    'Manual Save Batch Click  
    ''' <summary>
    ''' Save Batch on R_RadGridView Control
    ''' </summary>
    Public Sub R_SaveBatchClick()
        Dim loEx As New R_Exception

        Try
            ' Lets the form start the batch save from its own code; errors are shown through the
            ' form, not thrown.
            _SaveBatchClick()
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If
    End Sub


    Public Sub R_SetCellFocus(poGridCell As GridViewCellInfo)
        If poGridCell IsNot Nothing Then
            ' Only the column is kept from the cell info; the row is not stored.
            _FocusedColumn = poGridCell.ColumnInfo
        Else
            ' Unlike the other public methods this one throws straight to the caller, with the
            ' message that R_ExternalException looks up for code EFC050.
            Throw New Exception(R_ExternalException.R_GetClassError("EFC050", "", "", "").ErrDescp)
        End If
    End Sub

    Public Sub R_SetProgressBarValue(piDataNumber As Integer, piDataTotal As Integer)
        ' And evaluates both sides, which is harmless here because both are plain fields.
        If _PanelElement IsNot Nothing And _ShowProgressBar Then
            ' Dividing two Integers with / gives a Double, for example 3 of 8 gives 37.5, which
            ' the implicit conversion rounds to 38 for Value1.
            _PanelElement.ProgressBar.Value1 = (piDataNumber / piDataTotal) * 100
            ' Math.Round on the same ratio gives the label, 3 of 8 showing "38%".
            _PanelElement.ProgressBar.Text = Math.Round((piDataNumber / piDataTotal) * 100) & "%"
            ' Lets the window repaint the bar while the caller's loop keeps the UI thread busy.
            Application.DoEvents()
        End If
    End Sub

#End Region

End Class
