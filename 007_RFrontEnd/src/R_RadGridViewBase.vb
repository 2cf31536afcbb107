' Abstract base for a RadGridView that attaches the grid to either an R_Conductor or an
' R_ConductorGrid and tracks whether the grid is in Normal, Add or Edit mode. At runtime, EndInit
' saves the designer's allow-flags, sets up filtering and localization, sets the mode to Normal,
' sends Init to the grid conductor and clears any leftover edit. Cell editing then switches the
' mode to Add or Edit, and Escape sends Cancel and then Normal. The R_Enable properties register
' the grid with whichever conductor is attached, so a conductor must be assigned before them.
' Subclasses implement refresh and batch save and reach event handlers through the Protected
' Friend raisers.
Imports Telerik.WinControls.UI
Imports Telerik.WinControls
Imports Telerik.WinControls.Localization
Imports Telerik.WinControls.UI.Localization
Imports System.ComponentModel
Imports R_Common

<ToolboxBitmap(GetType(RadGridView))>
Partial Public MustInherit Class R_RadGridViewBase
    Inherits RadGridView
    Implements R_IFontType, R_IEnableConductor

#Region "PRIVATE CONDUCTING VARIABLE"
    ''' <summary>
    ''' Backing fields for R_ConductorSource and R_ConductorGridSource. They are Public, so
    ''' assigning them directly skips the checks in those setters.
    ''' </summary>
    Public _Conductor As R_Conductor
    Public _ConductorGrid As R_ConductorGrid
    ''' <summary>
    ''' Flags behind the R_Enable properties. The setters keep ADD and EDIT apart from OTHER, while
    ''' HASDATA has no such limit.
    ''' </summary>
    Private _ADD As Boolean = False
    Private _EDIT As Boolean = False
    Private _OTHER As Boolean = False
    Private _HASDATA As Boolean = False
#End Region

#Region "PRIVATE VARIABLE"
    ''' <summary>
    ''' Read back when R_FontType is set, which makes the grid apply fonts again.
    ''' </summary>
    Private _FontType As R_FontTypeEnumeration.eFontType = R_FontTypeEnumeration.eFontType.Reguler

    ''' <summary>
    ''' Show / Hide +,-,Clear,All Button di pojokan
    ''' </summary>
    Friend _lAccessAllowAddNewRow As Boolean = False

    ''' <summary>
    ''' Show / Hide All Pen pada GridView
    ''' </summary>
    Friend _lAccessAllowEditRow As Boolean = False

    ''' <summary>
    ''' Show / Hide All X Pada grid view
    ''' </summary>
    Friend _lAccessAllowDeleteRow As Boolean = False

    ''' <summary>
    ''' Untuk menyimpan original setting dari grid UI
    ''' </summary>
    Friend _lOriginalAllowGridAdd As Boolean = False
    ''' <summary>
    ''' Filled in EndInit, after the designer has applied its values, so these hold the allow-flags
    ''' as designed.
    ''' </summary>
    Friend _lOriginalAllowGridEdit As Boolean = False
    Friend _lOriginalAllowGridDelete As Boolean = False

#End Region

#Region "CONSTRUCTOR"
    Public Sub New()
        MyBase.New()

        InitializeComponent()

        ' Goes through R_EnableFiltering to the shadowed EnableFiltering and then to the base
        ' grid, so filtering is on but its row stays hidden.
        R_EnableFiltering = True
        MyBase.ShowFilteringRow = False
        ' Fill stretches the columns to the grid's width unless the designer sets a different mode
        ' afterwards.
        R_AutoSizeColumnsMode = GridViewAutoSizeColumnsMode.Fill
        EnableAlternatingRowColor = True
    End Sub
#End Region

#Region "INIT"
    ''' <summary>
    ''' Runs after the designer has set all properties, so the snapshot below and the runtime setup
    ''' see the final designer values.
    ''' </summary>
    Public Overrides Sub EndInit()
        'End of toolkit call
        MyBase.EndInit()

        ' Failures are collected here instead of being thrown. They are shown through the owning
        ' form, and are dropped if there is none.
        Dim lcErr As New R_Exception()

        Try
            'Untuk menyimpan original setting dari grid UI
            _lOriginalAllowGridAdd = MyBase.AllowAddNewRow
            _lOriginalAllowGridEdit = MyBase.AllowEditRow
            _lOriginalAllowGridDelete = MyBase.AllowDeleteRow

            ' Setup that should not run in the designer, where a grid conductor notification or a
            ' localization provider swap would affect the design surface.
            If MyBase.DesignMode = False Then

                'Set Properties yang was not browsable harus di false
                MasterTemplate.ShowHeaderCellButtons = True
                MasterTemplate.ShowFilteringRow = False

                'Localization Grid Header and Button
                LocalizationProvider(Of RadGridLocalizationProvider).CurrentProvider = New R_RadGridViewLocalization()

                ' Redraws the table so the header button and filter-row changes, and the new
                ' localized text, show at once.
                MyBase.TableElement.UpdateView()

                ' The mode goes from its initial None to Normal only here, so a grid that never
                ' reaches runtime EndInit reports None.
                _eGridMode = R_eGridMode.Normal

                If _ConductorGrid IsNot Nothing Then
                    ' Init reaches the grid conductor before the leftover edit is cleared below.
                    _ConductorGrid.R_NotifyAll(R_eGridStatus.Init)
                End If

                'Menghilangkan data sisa yang ada di grid pada saat programnya dijalankan
                CancelEdit()
                ' Together with CancelEdit just above, this removes any new row that was partly
                ' entered, so the grid opens with no pending input.
                MyBase.MasterView.TableAddNewRow.CancelAddNewRow()

            End If
        Catch ex As Exception
            ' Any exception from the setup steps ends up here, so the remaining steps after the
            ' failing one are skipped.
            lcErr.Add(ex)
        End Try

        ' Errors are shown only when FindForm finds a containing form.
        If lcErr.Haserror AndAlso _FormOwner IsNot Nothing Then
            _FormOwner.R_DisplayException(lcErr)
        End If
    End Sub
#End Region

#Region "CONDUCTING PROPERTIES"
    <Category("Sollania Conductor Source")>
    Public Property R_ConductorSource() As R_Conductor Implements R_IEnableConductor.R_ConductorSource
        Get
            Return _Conductor
        End Get
        Set(Value As R_Conductor)
            ' While a grid conductor is attached, a plain conductor is never stored; the warning
            ' shows when one is being assigned.
            If _ConductorGrid Is Nothing Then
                _Conductor = Value
            Else
                If Value IsNot Nothing Then
                    MsgBox("Cannot set Conductor Source if Conductor Grid Source is set", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Warning")
                End If
            End If
        End Set
    End Property

    <Category("Sollania Conductor Source")>
    Public Property R_ConductorGridSource() As R_ConductorGrid Implements R_IEnableConductor.R_ConductorGridSource
        Get
            Return _ConductorGrid
        End Get
        Set(Value As R_ConductorGrid)
            ' Nothing is ignored, so this property cannot detach a grid conductor. A conductor
            ' already bound to this same grid is accepted again without calling
            ' CollectGridViewBase.
            If Value IsNot Nothing Then
                If Value.R_Grid Is Nothing Then
                    _ConductorGrid = Value
                    If _ConductorGrid IsNot Nothing Then
                        _ConductorGrid.CollectGridViewBase(Me)
                    End If
                Else
                    ' Only a conductor bound to a different grid causes the warning.
                    If Value.R_Grid IsNot Me Then
                        MsgBox("1 Conductor grid can only have 1 grid")
                    End If
                End If
            End If
        End Set
    End Property

    <DefaultValue(False)>
    <Category("Sollania_Enable")>
    Public Property R_EnableADD As Boolean Implements R_IEnableConductor.R_EnableADD
        Get
            Return _ADD
        End Get
        Set(Value As Boolean)
            ' Typed as Object so that the Collect calls below are bound at runtime on either
            ' conductor type. _Conductor is used when both are set.
            Dim loConductor As Object = Nothing
            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    loConductor = _Conductor
                Else : loConductor = _ConductorGrid
                End If
                If loConductor IsNot Nothing Then
                    ' While OTHER is set, every value is refused here, False included.
                    If R_EnableOTHER = False Then
                        _ADD = Value
                        ' Only True registers the grid with the conductor. Setting False clears
                        ' the flag without telling the conductor.
                        If _ADD = True Then
                            loConductor.CollectADD(Me)
                        End If
                    Else
                        MsgBox("You cannot set EnableADD Value as [TRUE] if you already set EnableOTHER property", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Warning")
                    End If
                End If
            Else
                ' Because of this check, a conductor source has to be assigned before any R_Enable
                ' flag, and that includes the order of designer-generated code.
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
    End Property

    <DefaultValue(False)>
    <Category("Sollania_Enable")>
    Public Property R_EnableEDIT As Boolean Implements R_IEnableConductor.R_EnableEDIT
        Get
            Return _EDIT
        End Get
        Set(Value As Boolean)
            Dim loConductor As Object = Nothing
            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    loConductor = _Conductor
                Else : loConductor = _ConductorGrid
                End If
                If loConductor IsNot Nothing Then
                    ' Same rule as R_EnableADD: EDIT cannot change while OTHER is set.
                    If R_EnableOTHER = False Then
                        _EDIT = Value
                        If _EDIT = True Then
                            loConductor.CollectEDIT(Me)
                        End If
                    Else
                        MsgBox("You cannot set EnableEDIT Value as [TRUE] if you already set EnableOTHER property", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Warning")
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
    End Property

    <DefaultValue(False)>
    <Category("Sollania_Enable")>
    Public Property R_EnableOTHER As Boolean Implements R_IEnableConductor.R_EnableOTHER
        Get
            Return _OTHER
        End Get
        Set(Value As Boolean)
            Dim loConductor As Object = Nothing
            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    loConductor = _Conductor
                Else : loConductor = _ConductorGrid
                End If
                If loConductor IsNot Nothing Then
                    ' Both getters are plain field reads, so using And instead of AndAlso has no
                    ' side effects. For example, ADD=True and EDIT=False makes the condition False
                    ' and the value is refused.
                    If R_EnableADD = False And R_EnableEDIT = False Then
                        _OTHER = Value
                        If _OTHER = True Then
                            loConductor.CollectOTHER(Me)
                        End If
                    Else
                        MsgBox("You cannot set EnableOTHER Value as [TRUE] if you already set EnableADD or EnableEDIT", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Warning")
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
    End Property

    <DefaultValue(False)>
    <Category("Sollania_Enable")>
    Public Property R_EnableHASDATA As Boolean Implements R_IEnableConductor.R_EnableHASDATA
        Get
            Return _HASDATA
        End Get
        Set(Value As Boolean)
            Dim loConductor As Object = Nothing
            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    loConductor = _Conductor
                Else : loConductor = _ConductorGrid
                End If
                If loConductor IsNot Nothing Then
                    ' HASDATA is checked against no other flag and only needs a conductor to be
                    ' present.
                    _HASDATA = Value
                    If _HASDATA = True Then
                        loConductor.CollectHASDATA(Me)
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
    End Property

#End Region

#Region "PROPERTIES"
    <Category("Sollania Font Type")>
    <Description("Font type that will be used in current control.")>
    <DefaultValue(0)>
    Public Property R_FontType As R_FontTypeEnumeration.eFontType Implements R_IFontType.R_FontType
        Get
            Return _FontType
        End Get
        Set(Value As R_FontTypeEnumeration.eFontType)
            _FontType = Value
            ' The grid is passed as both arguments, and the font is applied from the _FontType
            ' just stored.
            R_RadControlExt.setFont(Me, Me)
        End Set
    End Property
#End Region

#Region "OVERRIDE PROPERTY"
    'Override ThemeClassName as RadGridView
    Public Overrides Property ThemeClassName As String
        Get
            ' Reports the stock RadGridView name so that themes written for the standard grid also
            ' style this subclass. Assignments to the setter are ignored.
            Return GetType(RadGridView).FullName
        End Get
        Set(value As String)
        End Set
    End Property

    '9Dec2013--Override--------------
    <Browsable(False)> _
    Public Shadows Property EnableFiltering As Boolean
        Get
            ' Hidden from the property grid; R_EnableFiltering below shows the same base value
            ' with a default of True, matching the constructor.
            Return MyBase.EnableFiltering
        End Get
        Set(value As Boolean)
            MyBase.EnableFiltering = value
        End Set
    End Property


    <Browsable(True)> _
    <DefaultValue(True)> _
    <Description("Override property from original EnableFiltering property.")> _
    Public Property R_EnableFiltering As Boolean
        Get
            Return EnableFiltering
        End Get
        Set(value As Boolean)
            EnableFiltering = value
        End Set
    End Property


#End Region

#Region "PROPERTY HIDER"
    ''' <summary>
    ''' FindForm returns the containing form, or Nothing when the grid is not on a form yet.
    ''' </summary>
    Protected Friend ReadOnly Property _FormOwner As R_FormBase
        Get
            Return Me.FindForm
        End Get
    End Property

    <Browsable(False)> _
    Public Shadows Property AutoSizeColumnsMode As GridViewAutoSizeColumnsMode
        Get
            ' Hidden; R_AutoSizeColumnsMode reads and writes the same base value.
            Return MyBase.AutoSizeColumnsMode
        End Get
        Set(ByVal value As GridViewAutoSizeColumnsMode)
            MyBase.AutoSizeColumnsMode = value
        End Set
    End Property

    ''' <summary>
    ''' di set bawaan-nya Bukan By Default False---------
    ''' </summary>
    <DefaultValue(False)> _
    Public Property R_AutoSizeColumnsMode As GridViewAutoSizeColumnsMode
        Get
            Return MyBase.AutoSizeColumnsMode
        End Get
        Set(ByVal value As GridViewAutoSizeColumnsMode)
            MyBase.AutoSizeColumnsMode = value
        End Set
    End Property

    ''' <summary>
    ''' Stays None until the runtime EndInit. After that only EndInit, CellBeginEdit and the Escape
    ''' handler change it.
    ''' </summary>
    Private _eGridMode As R_eGridMode = R_eGridMode.None
    <Browsable(False)> _
    Public ReadOnly Property R_GridMode As R_eGridMode
        Get
            Return _eGridMode
        End Get
    End Property

#End Region

#Region "EVENTS"
    ''' <summary>
    ''' The result is passed ByRef so that a handler can supply the list back to the code that
    ''' raised the event.
    ''' </summary>
    Public Event R_ServiceGetListRecord(ByVal poEntity As Object, ByRef poListEntityResult As Object)
    Public Event R_AfterSaveBatch(ByVal poEntity As Object, ByVal poGridRowCollection As GridViewRowCollection)
    Public Event R_ServiceSaveBatch(ByVal poEntityCollection As Object)
#End Region

#Region "RAISE EVENT"
    ''' <summary>
    ''' Events can only be raised inside the class that declares them, so subclasses and assembly
    ''' code go through these Protected Friend raisers.
    ''' </summary>
    Protected Friend Sub _RaiseServiceGetListRecord(ByVal poEntity As Object, ByRef poListEntityResult As Object)
        RaiseEvent R_ServiceGetListRecord(poEntity, poListEntityResult)
    End Sub
    Protected Friend Sub _RaiseServiceSaveBatch(ByVal poEntityCollection As Object)
        RaiseEvent R_ServiceSaveBatch(poEntityCollection)
    End Sub
    Protected Friend Sub _RaiseAfterSaveBatch(ByVal poEntity As Object, ByVal poGridRowCollection As GridViewRowCollection)
        RaiseEvent R_AfterSaveBatch(poEntity, poGridRowCollection)
    End Sub
#End Region

#Region "METHODS"
    ''' <summary>
    ''' Subclasses supply the refresh and batch-save logic, and they normally reach data services
    ''' through the events above.
    ''' </summary>
    Public MustOverride Sub R_RefreshGrid(ByVal poParameter As Object)
    Protected Friend MustOverride Sub R_SaveBatchClick()
#End Region

#Region "OVERRIDE"

#End Region

#Region "Event Handler"
    Private Sub R_RadGridViewBase_CellBeginEdit(sender As Object, e As GridViewCellCancelEventArgs) Handles Me.CellBeginEdit
        If MyBase.DesignMode = False Then
            ' Compares exact types, so other row kinds such as the filtering row leave the mode
            ' and the conductor unchanged.
            If e.Row.GetType.Equals(GetType(GridViewNewRowInfo)) Then
                If _ConductorGrid IsNot Nothing Then
                    _ConductorGrid.R_NotifyAll(R_eGridStatus.Add)
                End If
                _eGridMode = R_eGridMode.Add
            ElseIf e.Row.GetType.Equals(GetType(GridViewDataRowInfo)) Then
                If _ConductorGrid IsNot Nothing Then
                    _ConductorGrid.R_NotifyAll(R_eGridStatus.Edit)
                End If
                _eGridMode = R_eGridMode.Edit
            End If
        End If
    End Sub

    Private Sub R_RadGridViewBase_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Escape does nothing in Normal or None mode, so it never cancels outside an edit.
        If _eGridMode = R_eGridMode.Add Or _eGridMode = R_eGridMode.Edit Then
            If e.KeyCode = System.Windows.Forms.Keys.Escape Then
                If _ConductorGrid IsNot Nothing Then
                    ' Cancel is sent before Normal, so listeners see the cancellation first and
                    ' then the return to idle.
                    _ConductorGrid.R_NotifyAll(R_eGridStatus.Cancel)
                End If
                If _ConductorGrid IsNot Nothing Then
                    _ConductorGrid.R_NotifyAll(R_eGridStatus.Normal)
                End If
                _eGridMode = R_eGridMode.Normal
                Me.CancelEdit()
                ' Removes any pending new row in the same way as the runtime setup in EndInit.
                MyBase.MasterView.TableAddNewRow.CancelAddNewRow()
            End If
        End If
    End Sub

#End Region

End Class
