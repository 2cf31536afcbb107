' Keeps a grid's form controls in step with its record status and access rights. Controls are
' registered into collections through the Collect methods, and the grid's status changes arrive
' through R_NotifyAll. _NotifyALL then notifies the data controls, toggles enabled or read-only
' state per collection, raises the R_Set events and reports the status to the owning form. Access
' strings of comma-separated letters such as "A,U,D,P,V" flow down a tree of parent and child
' conductors through R_SetMeAndChildAccess, which sets the grid's allow flags and the access of
' R_SaveBatch controls. EndInit needs the collections filled first, because it uses them to find
' the form and to register a header conductor; Option Compare Text makes the = and <> string
' comparisons below case-insensitive.
Option Compare Text

Imports System.Windows.Forms
Imports System.ComponentModel
Imports R_Common
Imports System.ComponentModel.Design
Imports Telerik.WinControls.UI
Imports Telerik.WinControls
Imports Telerik.WinControls.UI.Docking
Imports System.Collections.ObjectModel


''' <summary>
''' LicenseManager.Validate in BeginInit consults this provider; if it refuses, Validate throws and
''' initialization stops before EndInit.
''' </summary>
<LicenseProvider(GetType(R_LicenseProvider))> _
Public Class R_ConductorGrid
    Inherits Component
    Implements System.ComponentModel.ISupportInitialize
    Implements R_IConductor
    Implements R_IEnableConductorControl

#Region "Variable"

    ''' <summary>
    ''' Owning form, Nothing until EndInit finds it from the grid or a registered control; error
    ''' display in the Collect and Notify wrappers goes through it.
    ''' </summary>
    Private WithEvents _oForm As R_FormBase = Nothing
    ''' <summary>
    ''' The add, edit, other and has-data collections each hold controls that _SetCol switches
    ''' together for one status flag.
    ''' </summary>
    Private _oColEnableAdd As New Collection
    Private _oColEnableEdit As New Collection
    Private _oColEnableOther As New Collection
    Private _oColEnableHasData As New Collection
    ''' <summary>
    ''' Every entry receives NotifyStatus on each status change; the R_SaveBatch entries also get
    ''' their access set from _cAccess.
    ''' </summary>
    Private _oColDataControl As New Collection
    Private _oColEnableButton As New Collection
    ''' <summary>
    ''' When both grid fields are set, _oGrid wins for access and has-data checks, but
    ''' R_GetCurrentData prefers _oGridBase.
    ''' </summary>
    Private _oGrid As R_RadGridView = Nothing
    Private _oGridBase As R_RadGridViewBase = Nothing
    ''' <summary>
    ''' Access letters are tested with String.Contains, which is ordinal and case-sensitive, so
    ''' "A,U" and "AU" both grant A and U, but "u" grants nothing.
    ''' </summary>
    Private _cAccess As String = ""

    Private loLicense As R_License = Nothing
    ''' <summary>
    ''' Comma-separated button names; _SetCol enables an access button only if its name matches one
    ''' entry exactly, apart from case.
    ''' </summary>
    Private _ListAccessButton As String
    ''' <summary>
    ''' Refreshed only in _NotifyALL, and only when the status is not the enum's zero value.
    ''' </summary>
    Friend glHasData As Boolean = False
    Private _OldAccess As String = String.Empty
    Private _oColEnableInquiry As New Collection
    ''' <summary>
    ''' Friend fields assigned from outside this class; SetOldState copies them back onto the grid.
    ''' </summary>
    Friend _CanEdit As Boolean
    Friend _CanDelete As Boolean
    Private _oColButtonAccess As New Collection

    ''' <summary>
    ''' A conductor either has a parent or is the header, never both; children are kept so access
    ''' and group-box status can be pushed down the tree.
    ''' </summary>
    Private _oConductorParent As R_IConductor = Nothing
    Private _oListConductorChild As New List(Of R_IConductor)
    Private _lIsHeader As Boolean = False
    ''' <summary>
    ''' Receives NotifyStatus when another conductor in the tree changes status, so its contents can
    ''' be disabled meanwhile.
    ''' </summary>
    Private _oR_RadGroupBox As R_IEnableGroup = Nothing

#End Region

#Region "New and Init"

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(container As IContainer)
        ' Chains to the parameterless constructor so initialization runs once, then joins the
        ' container so the component is disposed with it.
        Me.New()

        If container IsNot Nothing Then
            container.Add(Me)
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

#End Region

#Region "Property"

    ''' <summary>
    ''' Setting Nothing is ignored, so a parent cannot be cleared here, and reassigning does not
    ''' remove this conductor from the earlier parent's child list.
    ''' </summary>
    <Category("Sollania Locking & Access"), _
    Description("Please pick parent conductor for this conductor")> _
    Public Property R_ConductorParent As R_IConductor
        Get
            Return _oConductorParent
        End Get
        Set(value As R_IConductor)
            If value Is Nothing Then
                Return
            End If

            If (value Is Me) Then
                MsgBox("Cannot set itself as parent conductor")
                Return
            End If

            If _lIsHeader = False Then
                _oConductorParent = value
                ' The parent records this conductor as a child; later access and group-box calls
                ' on the parent reach this conductor through that list.
                _oConductorParent.R_AddConductorChildCollection(Me)
            Else
                MsgBox("Cannot have parent conductor if conductor.R_IsHeader is true")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Set R_IsHeader before R_ConductorParent: once a parent exists, True is refused with a
    ''' message, while False is always accepted.
    ''' </summary>
    <Category("Sollania Locking & Access"), _
   Description("Is this conductor for header"), _
   DefaultValue(False)> _
    Public Property R_IsHeader As Boolean
        Get
            Return _lIsHeader
        End Get
        Set(value As Boolean)
            If _oConductorParent Is Nothing Then
                _lIsHeader = value
            Else
                If value = True Then
                    MsgBox("Cannot set R_IsHeader to true if R_ParentConductor is not nothing")
                Else
                    _lIsHeader = value
                End If
            End If


        End Set
    End Property

    <Browsable(False)> _
    Public ReadOnly Property R_Grid As R_RadGridView
        Get
            Return _oGrid
        End Get
    End Property

    ''' <summary>
    ''' parent RadGroup Box
    ''' </summary>
    ''' <remarks></remarks>
    <Category("Sollania RadGroupBox or RadPanel"), _
    Description("RadGroupBox or RadPanel to disable when other conductor in add or edit mode")> _
    Public Property R_RadGroupBox As R_IEnableGroup
        Get
            Return _oR_RadGroupBox
        End Get
        Set(value As R_IEnableGroup)
            _oR_RadGroupBox = value
        End Set
    End Property


#End Region

#Region "Method"


    ''' <summary>
    ''' To set the conductor child collection (done automatically by designer)
    ''' </summary>
    ''' <param name="poConductor"></param>
    ''' <remarks></remarks>
    Private Sub R_AddConductorChildCollection(ByVal poConductor As R_IConductor) Implements R_IConductor.R_AddConductorChildCollection
        ' No duplicate check, so adding the same child twice makes it receive every access and
        ' status call twice.
        _oListConductorChild.Add(poConductor)
    End Sub


    ''' <summary>
    ''' Set access of Conductor
    ''' </summary>
    ''' <param name="pcAccess"></param>
    ''' <remarks></remarks>
    Private Sub R_SetMeAccess(ByVal pcAccess As String) Implements R_IConductor.R_SetMeAccess
        ' Storing the access and applying it at once keeps the grid's allow flags consistent with
        ' _cAccess.
        _cAccess = pcAccess

        Call Me.R_SetButtonDataControlHasAccess()
    End Sub

    ''' <summary>
    ''' This will set access of each conductor base on pcAccess
    ''' </summary>
    ''' <param name="pcAccess"></param>
    ''' <remarks></remarks>
    Private Sub R_SetChildAccess(Optional pcAccess As String = "") Implements R_IConductor.R_SetChildAccess
        Dim lcAccess As String = ""

        If pcAccess <> "" Then
            For Each loConductor In _oListConductorChild
                ' lcAccess is set only inside this loop, so with an explicit access and no
                ' children it stays "", and a header then passes "" to R_AccessDetail.
                lcAccess = pcAccess
                loConductor.R_SetMeAndChildAccess(pcAccess)
            Next
        Else
            'set each conductor based on their access
            'if not editable then make viewonly
            If _cAccess.Contains("U") Then
                lcAccess = "A,U,D,P,V"

                If _oListConductorChild.Count > 0 Then
                    For Each loConductor In _oListConductorChild
                        loConductor.R_SetMeAndChildAccess("A,U,D,P,V")
                    Next
                End If

            Else
                lcAccess = "V"

                If _oListConductorChild.Count > 0 Then
                    For Each loConductor In _oListConductorChild
                        loConductor.R_SetMeAndChildAccess("V")
                    Next
                End If
            End If
        End If

        If _lIsHeader = True Then
            ' Only the header reports the access it gave its children to the form; DirectCast
            ' requires the form to implement R_IFormAccess.
            DirectCast(_oForm, R_IFormAccess).R_AccessDetail = lcAccess
        End If
    End Sub


    ''' <summary>
    ''' Will set this conductor and its child to have pcAccess
    ''' </summary>
    ''' <param name="pcAccess"></param>
    ''' <remarks></remarks>
    Private Sub R_SetMeAndChildAccess(ByVal pcAccess As String) Implements R_IConductor.R_SetMeAndChildAccess

        ' Applies the given access to this conductor first, so children are then derived from the
        ' new _cAccess rather than the old one.
        Call Me.R_SetMeAccess(pcAccess)

        ' An empty argument makes the children derive their access, so below this level access is
        ' only ever full or view-only.
        Call Me.R_SetChildAccess("")

    End Sub

    ''' <summary>
    ''' this will set the button, data control and grid. if the _cAccess = V (view only) then set text boxes to be disabled
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub R_SetButtonDataControlHasAccess() Implements R_IConductor.R_SetButtonDataControlHasAccess

        ' Empty access means none has been assigned yet, so grid flags and save-batch controls
        ' keep their existing state.
        If _cAccess Is Nothing OrElse _cAccess = "" Then Return

        'set remarks on the grid. if the _cAccess = V (view only) don't allow add, edit, delete
        If Not _oGrid Is Nothing Then
            Dim loGrid As R_RadGridView = _oGrid
            ' On an original grid, each letter gates one permission and grants it only if the
            ' grid's original flag allowed it, so access can narrow the designer settings but
            ' never widen them.
            If _oGrid.R_GridType = R_eGridType.Original Then
                If Not _cAccess.Contains("A") Then
                    loGrid._lAccessAllowAddNewRow = False
                Else
                    loGrid._lAccessAllowAddNewRow = loGrid._lOriginalAllowGridAdd
                End If

                If Not _cAccess.Contains("U") Then
                    loGrid._lAccessAllowEditRow = False
                Else
                    loGrid._lAccessAllowEditRow = loGrid._lOriginalAllowGridEdit
                End If

                If Not _cAccess.Contains("D") Then
                    loGrid._lAccessAllowDeleteRow = False
                Else
                    loGrid._lAccessAllowDeleteRow = loGrid._lOriginalAllowGridDelete
                End If

                ' Trim plus Option Compare Text makes " v " also count as view-only, which forces
                ' all three permissions off.
                If _cAccess.Trim = "V" Then
                    loGrid._lAccessAllowAddNewRow = False
                    loGrid._lAccessAllowEditRow = False
                    loGrid._lAccessAllowDeleteRow = False
                End If
            ElseIf loGrid.R_GridType = R_eGridType.BatchUpdating Then
                'batch updating
                'if not editable then set false the edit delete and add grid
                If Not _cAccess.Contains("U") Then
                    loGrid._lAccessAllowAddNewRow = False
                    loGrid._lAccessAllowEditRow = False
                    loGrid._lAccessAllowDeleteRow = False
                Else
                    loGrid._lAccessAllowAddNewRow = _oGrid._lOriginalAllowGridAdd
                    loGrid._lAccessAllowEditRow = _oGrid._lOriginalAllowGridEdit
                    loGrid._lAccessAllowDeleteRow = _oGrid._lOriginalAllowGridDelete
                End If

                'if has access A,U,D then save batch control will have access
                'if V will not have access on SaveBatch control
                If _cAccess.Contains("A") Or _cAccess.Contains("U") Or _cAccess.Contains("D") Then
                    For Each lo As Object In _oColDataControl
                        If TypeOf (lo) Is R_SaveBatch Then
                            ' A late-bound call on Object, so the element must expose
                            ' R_SetHasAccess at run time.
                            lo.R_SetHasAccess(True)
                        End If
                    Next
                ElseIf _cAccess.Contains("V") Then
                    For Each lo As Object In _oColDataControl
                        If TypeOf (lo) Is R_SaveBatch Then
                            lo.R_SetHasAccess(False)
                        End If
                    Next
                End If
            End If
            ' The computed _lAccess flags become the grid's actual Allow properties only here,
            ' after both branches above.
            loGrid.AllowAddNewRow = loGrid._lAccessAllowAddNewRow
            loGrid.AllowEditRow = loGrid._lAccessAllowEditRow
            loGrid.AllowDeleteRow = loGrid._lAccessAllowDeleteRow
            loGrid = Nothing
        ElseIf Not _oGridBase Is Nothing Then
            If TypeOf (_oGridBase) Is R_RadGridUnbound Then
                'unbound GRID
                'if not editable then set false the edit delete and add grid
                Dim loGrid As R_RadGridViewBase = _oGridBase
                If Not _cAccess.Contains("U") Then
                    loGrid._lAccessAllowAddNewRow = False
                    loGrid._lAccessAllowEditRow = False
                    loGrid._lAccessAllowDeleteRow = False
                Else
                    loGrid._lAccessAllowAddNewRow = _oGridBase._lOriginalAllowGridAdd
                    loGrid._lAccessAllowEditRow = _oGridBase._lOriginalAllowGridEdit
                    loGrid._lAccessAllowDeleteRow = _oGridBase._lOriginalAllowGridDelete
                End If

                'if has access A,U,D then save batch control will have access
                'if V will not have access on SaveBatch control
                If _cAccess.Contains("A") Or _cAccess.Contains("U") Or _cAccess.Contains("D") Then
                    For Each lo As Object In _oColDataControl
                        If TypeOf (lo) Is R_SaveBatch Then
                            lo.R_SetHasAccess(True)
                        End If
                    Next
                ElseIf _cAccess.Contains("V") Then
                    For Each lo As Object In _oColDataControl
                        If TypeOf (lo) Is R_SaveBatch Then
                            lo.R_SetHasAccess(False)
                        End If
                    Next
                End If

                loGrid = Nothing
            End If
        End If

    End Sub

    ''' <summary>
    ''' Walks down the tree from this conductor. The sender's own group box is skipped so it stays
    ''' usable, and each child is passed Me as the sender so its box is notified.
    ''' </summary>
    Private Sub R_NotifyMeAndChildGroupBox(ByVal poSenderConductor As R_IConductor, ByVal pcStatus As String) Implements R_IConductor.R_NotifyMeAndChildGroupBox
        If poSenderConductor IsNot Me Then
            If _oR_RadGroupBox IsNot Nothing Then
                _oR_RadGroupBox.NotifyStatus(pcStatus)
            End If
        End If

        For Each loItem In _oListConductorChild
            If loItem IsNot poSenderConductor Then
                loItem.R_NotifyMeAndChildGroupBox(Me, pcStatus)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Exceptions from _NotifyALL are gathered into an R_Exception and shown through the form
    ''' instead of propagating to the grid that raised the status.
    ''' </summary>
    <Browsable(False)> _
    Friend Sub R_NotifyAll(ByVal peStatus As R_eGridStatus)
        Dim loEx As New R_Exception

        Try
            _NotifyALL(peStatus)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If
    End Sub

    ''' <summary>
    ''' Collect all conductor collection to notify them on their status
    ''' </summary>
    ''' <param name="ColObject"></param>
    ''' <remarks></remarks>
    <Browsable(False), _
     EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub CollectADD(ByVal ColObject As Object) Implements R_IEnableConductorControl.CollectADD
        ' Entries are appended without a duplicate check; EndInit may use this collection to
        ' locate the form.
        _oColEnableAdd.Add(ColObject)

    End Sub

    <Browsable(False), _
     EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub CollectEDIT(ByVal ColObject As Object) Implements R_IEnableConductorControl.CollectEDIT
        _oColEnableEdit.Add(ColObject)

    End Sub

    <Browsable(False), _
      EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub CollectHASDATA(ByVal ColObject As Object) Implements R_IEnableConductorControl.CollectHASDATA
        _oColEnableHasData.Add(ColObject)

    End Sub

    <Browsable(False), _
      EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub CollectOTHER(ByVal ColObject As Object) Implements R_IEnableConductorControl.CollectOTHER
        _oColEnableOther.Add(ColObject)
    End Sub

    <Browsable(False), _
      EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub CollectUPDSAV(ByVal ColObject As Object) Implements R_IEnableConductorControl.CollectUPDSAV
        ' Despite the name, this fills _oColDataControl, the list that receives NotifyStatus and
        ' save-batch access.
        _oColDataControl.Add(ColObject)
    End Sub

    <Browsable(False), _
      EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub CollectGRID(ByVal poObject As Object) Implements R_IEnableConductorControl.CollectGRID
        ' Assignment from Object converts at run time, so a value that is not an R_RadGridView
        ' throws here.
        _oGrid = poObject
    End Sub


    <Browsable(False)> _
    Friend Sub CollectGridViewBase(ByVal poObject As R_RadGridViewBase)
        _oGridBase = poObject
    End Sub

    <Browsable(False), _
      EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub CollectButton(ByVal ColObject As Object) Implements R_IEnableConductorControl.CollectButton
        ' Failures are routed to the form's exception display rather than thrown to the
        ' registering code.
        Dim loEx As New R_Exception

        Try
            _oColEnableButton.Add(ColObject)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If
    End Sub
    ''' <summary>
    ''' Entry point for a save-batch click; errors from either grid's save are shown through the
    ''' form.
    ''' </summary>
    <Browsable(False)> _
    Public Sub R_SaveBatchClickConductor()
        Dim loEx As New R_Exception

        Try
            _SaveBatchClickConductor()
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If
    End Sub

    ''' <summary>
    ''' to save batch grid on data control save batch clicked
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub _SaveBatchClickConductor()
        If Not _oGrid Is Nothing Then
            If _oGrid.R_GridType = R_eGridType.BatchUpdating Then
                _oGrid.R_SaveBatchClick()
            End If
        End If

        If Not _oGridBase Is Nothing Then
            _oGridBase.R_SaveBatchClick()
        End If
    End Sub

    ''' <summary>
    ''' to give the conductors, a value as to which method should be called
    ''' </summary>
    ''' <param name="peStatus"></param>
    ''' <remarks></remarks>
    Private Sub _NotifyALL(ByVal peStatus As R_eGridStatus)
        Dim lcMethod As String = ""
        Dim llHasData As Boolean = False

        If Not _oGrid Is Nothing Then
            ' Has-data for _oGrid counts BindingSource items, so a DataSource of any other type
            ' throws InvalidCastException here.
            If _oGrid.DataSource IsNot Nothing AndAlso DirectCast(_oGrid.DataSource, BindingSource).Count > 0 Then
                llHasData = True
            End If
        ElseIf Not _oGridBase Is Nothing Then
            If _oGridBase.Rows.Count > 0 Then
                llHasData = True
            End If
        End If

        ' Data controls are notified before the collections change, so R_SetAdd and the other
        ' event handlers see controls already in the new status.
        _SetCol_DataControl(peStatus)
        ' Add enables only the add collection and leaves the edit collection as it was, and Edit
        ' does the reverse. Delete, Save, Cancel and Normal return to browse mode with has-data
        ' following the row count; Init forces has-data off.
        Select Case peStatus
            Case R_eGridStatus.Init
                lcMethod = "init"
                _SetCol_Add(False)
                _SetCol_Edit(False)
                _SetCol_Other(True)
                _SetCol_HasData(False)

            Case R_eGridStatus.Add
                lcMethod = "add"
                _SetCol_Add(True)
                _SetCol_Other(False)
                _SetCol_HasData(False)
                If _oForm IsNot Nothing Then
                    ' R_IsCRUDActive turns on for Add and Edit and off for Save, Cancel and
                    ' Normal; Delete and Init leave it unchanged.
                    _oForm.R_IsCRUDActive = True
                End If

            Case R_eGridStatus.Edit
                lcMethod = "edit"
                _SetCol_Edit(True)
                _SetCol_Other(False)
                _SetCol_HasData(False)
                If _oForm IsNot Nothing Then
                    _oForm.R_IsCRUDActive = True
                End If
            Case R_eGridStatus.Delete
                lcMethod = "remove"
                _SetCol_Add(False)
                _SetCol_Edit(False)
                _SetCol_Other(True)
                _SetCol_HasData(llHasData)

            Case R_eGridStatus.Save
                lcMethod = "save"
                _SetCol_Add(False)
                _SetCol_Edit(False)
                _SetCol_Other(True)
                _SetCol_HasData(llHasData)
                If _oForm IsNot Nothing Then
                    _oForm.R_IsCRUDActive = False
                End If

            Case R_eGridStatus.Cancel
                lcMethod = "cancel"
                _SetCol_Add(False)
                _SetCol_Edit(False)
                _SetCol_Other(True)
                _SetCol_HasData(llHasData)
                If _oForm IsNot Nothing Then
                    _oForm.R_IsCRUDActive = False
                End If

            Case R_eGridStatus.Normal
                lcMethod = "normal"
                _SetCol_Add(False)
                _SetCol_Edit(False)
                _SetCol_Other(True)
                _SetCol_HasData(llHasData)
                If _oForm IsNot Nothing Then
                    _oForm.R_IsCRUDActive = False
                End If
        End Select

        If _oForm IsNot Nothing Then
            ' Nothing here is the enum's zero value, so a status equal to zero updates the
            ' controls, but neither glHasData nor the form is told.
            If peStatus <> Nothing Then
                glHasData = llHasData
                ' The form receives this conductor and the lower-case method name, for example
                ' "remove" for Delete.
                DirectCast(_oForm, R_IFormBase)._NotifyAllConductor(Me, lcMethod)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Text boxes toggle ReadOnly rather than Enabled so they stay selectable, and predefined docks
    ''' get has-data; other objects toggle Enabled through late binding.
    ''' </summary>
    Private Sub _SetCol(ByVal status As Boolean, ByVal loColl As Collection)
        For Each lo As Object In loColl
            If TypeOf (lo) Is TextBox Or TypeOf (lo) Is MaskedTextBox Then
                lo.ReadOnly = Not status
            ElseIf TypeOf (lo) Is R_PredefinedDock Then
                DirectCast(lo, R_PredefinedDock).R_SetHasData(status)
            Else
                If TypeOf (lo) Is R_RadButton Then
                    ' For access buttons, status False disables the button, and status True
                    ' enables it only if it is listed. With list "btnApprove,btnPrint", btnprint
                    ' is enabled and btnDelete stays disabled; Split does not trim, so " btnPrint"
                    ' after a space would not match.
                    If CType(lo, R_RadButton).R_IsAccess = True Then
                        If status Then
                            If Not String.IsNullOrWhiteSpace(_ListAccessButton) Then
                                Dim llExist As String
                                llExist = _ListAccessButton.Split(",").Where(Function(x) x = DirectCast(lo, R_RadButton).Name).FirstOrDefault

                                If Not String.IsNullOrEmpty(llExist) Then
                                    CType(lo, R_RadButton).Enabled = status
                                Else
                                    CType(lo, R_RadButton).Enabled = Not status
                                End If
                            Else
                                CType(lo, R_RadButton).Enabled = Not status
                            End If
                        Else
                            CType(lo, R_RadButton).Enabled = status
                        End If
                    Else
                        CType(lo, R_RadButton).Enabled = status
                    End If
                Else
                    lo.Enabled = status
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each _SetCol_ method updates its collection first and then raises the matching event, so
    ''' handlers can adjust controls that were never registered.
    ''' </summary>
    <Browsable(False)> _
    Private Sub _SetCol_Add(ByVal status As Boolean) Implements R_IEnableConductorControl._SetCol_Add
        Call _SetCol(status, _oColEnableAdd)
        RaiseEvent R_SetAdd(status)
    End Sub

    <Browsable(False)> _
    Private Sub _SetCol_Edit(ByVal status As Boolean) Implements R_IEnableConductorControl._SetCol_Edit
        Call _SetCol(status, _oColEnableEdit)
        RaiseEvent R_SetEdit(status)
    End Sub

    <Browsable(False)> _
    Private Sub _SetCol_Hasdata(ByVal status As Boolean) Implements R_IEnableConductorControl._SetCol_Hasdata
        Call _SetCol(status, _oColEnableHasData)
        RaiseEvent R_SetHasData(status)
    End Sub

    <Browsable(False)> _
    Private Sub _SetCol_Other(ByVal status As Boolean) Implements R_IEnableConductorControl._SetCol_Other
        Call _SetCol(status, _oColEnableOther)
        RaiseEvent R_SetOther(status)
    End Sub

    ''' <summary>
    ''' Late-bound: every registered data control must expose NotifyStatus, or a missing-member
    ''' error occurs at run time.
    ''' </summary>
    <Browsable(False)> _
    Private Sub _SetCol_DataControl(ByVal Status As R_eGridStatus)
        For Each lo As Object In _oColDataControl
            lo.NotifyStatus(Status)
        Next
    End Sub

    ''' <summary>
    ''' Walks four parents up from the form to reach a RadDock; any exception, such as the form not
    ''' being docked, is swallowed so nothing changes.
    ''' </summary>
    Friend Sub _SetActivePredefined(ByVal plEnable As Boolean)
        Try
            If Me._oForm.Parent.Parent.Parent IsNot Nothing Then
                Dim oDockBase As RadDock = DirectCast(Me._oForm.Parent.Parent.Parent.Parent, RadDock)
                ' Marks the dock's active window, not necessarily the window that hosts this form;
                ' DirectCast requires it to be an R_DocumentWindow.
                DirectCast(oDockBase.ActiveWindow, R_DocumentWindow).R_IsActive = plEnable
                oDockBase = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub _SetActivePredefined1(plEnable As Boolean) Implements R_IConductor._SetActivePredefined
        Call _SetActivePredefined(plEnable)
    End Sub

    ''' <summary>
    ''' A non-empty list enables the listed access buttons in _oColButtonAccess and disables the
    ''' other access buttons; an empty list disables them all, along with any other controls in that
    ''' collection.
    ''' </summary>
    Friend Sub R_SetAccessButton(ByVal pcAccess As String)
        _ListAccessButton = pcAccess
        If Not String.IsNullOrWhiteSpace(_ListAccessButton) Then
            _SetCol_ButtonAccess(True)
        Else
            _SetCol_ButtonAccess(False)
        End If

    End Sub

    Private Sub R_SetAccessButton1(pcAccess As String) Implements R_IConductor.R_SetAccessButton
        Call R_SetAccessButton(pcAccess)
    End Sub

    ''' <summary>
    ''' Restores only edit and delete permissions on _oGrid; AllowAddNewRow and _oGridBase are left
    ''' as they are.
    ''' </summary>
    Friend Sub SetOldState()
        If Not _oGrid Is Nothing Then
            With _oGrid
                .AllowEditRow = _CanEdit
                .AllowDeleteRow = _CanDelete
            End With
        End If

    End Sub

    ''' <summary>
    ''' Reads only _oGrid, returns Nothing when there is no current row, and passes the bound item
    ''' through R_Utility.Clone.
    ''' </summary>
    Private Function R_CloneCurrentData() As Object Implements R_IConductor.R_CloneCurrentData
        Dim loTemp As Object = Nothing

        If _oGrid.CurrentRow IsNot Nothing Then
            loTemp = R_Utility.Clone(_oGrid.CurrentRow.DataBoundItem)

        End If

        Return loTemp
    End Function

    Private Function R_GetCurrentData() As Object Implements R_IConductor.R_GetCurrentData
        Dim loTemp As Object = Nothing
        If Not _oGrid Is Nothing AndAlso _oGrid.CurrentRow IsNot Nothing Then
            loTemp = _oGrid.CurrentRow.DataBoundItem
        End If
        ' Checked after _oGrid, so when both grids have a current row, _oGridBase's bound item is
        ' returned; the item is returned itself, not copied.
        If Not _oGridBase Is Nothing AndAlso _oGridBase.CurrentRow IsNot Nothing Then
            loTemp = _oGridBase.CurrentRow.DataBoundItem
        End If
        Return loTemp
    End Function
#End Region
#Region "Event"

    ''' <summary>
    ''' Raised by the _SetCol_ methods with the same flag that was applied to their collection.
    ''' </summary>
    Public Event R_SetAdd(ByVal plEnable As Boolean)
    Public Event R_SetEdit(ByVal plEnable As Boolean)
    Public Event R_SetHasData(ByVal plEnable As Boolean)
    Public Event R_SetOther(ByVal plEnable As Boolean)

#End Region
#Region "BeginInit and EndInit"

    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        ' The license object is kept for the component's lifetime; validation runs when the
        ' designer code begins initialization.
        loLicense = LicenseManager.Validate(GetType(R_ConductorGrid), Me)

    End Sub

    ''' <summary>
    ''' Only the first non-empty collection in this order is searched, so if the add collection
    ''' holds no Control, the later collections are never tried and _oForm stays Nothing.
    ''' </summary>
    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        Try
            ' The form is found from the grid first. Without a grid it is found from the first
            ' Control in the first non-empty collection.
            If _oForm Is Nothing Then
                If _oGrid IsNot Nothing Then
                    ' DirectCast throws if the hosting form is not an R_FormBase; the Catch below
                    ' shows that as a message instead of failing the form's load.
                    _oForm = DirectCast(_oGrid.FindForm(), R_FormBase)
                ElseIf _oGridBase IsNot Nothing Then
                    _oForm = DirectCast(_oGridBase.FindForm(), R_FormBase)
                ElseIf _oColEnableAdd.Count > 0 Then
                    For Each loObj As Object In _oColEnableAdd
                        If TypeOf (loObj) Is Control Then
                            _oForm = DirectCast(DirectCast(loObj, Control).FindForm(), R_FormBase)
                            Exit For
                        End If
                    Next
                ElseIf _oColEnableEdit.Count > 0 Then
                    For Each loObj As Object In _oColEnableEdit
                        If TypeOf (loObj) Is Control Then
                            _oForm = DirectCast(DirectCast(loObj, Control).FindForm(), R_FormBase)
                            Exit For
                        End If
                    Next
                ElseIf _oColEnableHasData.Count > 0 Then
                    For Each loObj As Object In _oColEnableHasData
                        If TypeOf (loObj) Is Control Then
                            _oForm = DirectCast(DirectCast(loObj, Control).FindForm(), R_FormBase)
                            Exit For
                        End If
                    Next
                ElseIf _oColEnableOther.Count > 0 Then
                    For Each loObj As Object In _oColEnableOther
                        If TypeOf (loObj) Is Control Then
                            _oForm = DirectCast(DirectCast(loObj, Control).FindForm(), R_FormBase)
                            Exit For
                        End If
                    Next
                ElseIf _oColDataControl.Count > 0 Then
                    For Each loObj As Object In _oColDataControl
                        If TypeOf (loObj) Is Control Then
                            _oForm = DirectCast(DirectCast(loObj, Control).FindForm(), R_FormBase)
                            Exit For
                        End If
                    Next
                End If

            End If

        Catch ex As Exception
            MsgBox("R_ConductorGrid - End_Init - " + ex.Message)
        End Try

        Try
            ' A form accepts one header conductor; a second header is reported and not registered,
            ' and nothing is registered while _oForm is Nothing.
            If _lIsHeader Then
                If _oForm IsNot Nothing Then
                    If _oForm.R_ConductorHeader Is Nothing Then
                        _oForm.R_SetConductorHeader(Me)
                    Else
                        MsgBox("DEVELOPER ERROR - 1 Form cannot have more than 1 conductor header")
                        Return
                    End If
                End If

            End If
        Catch ex As Exception
            MsgBox("R_ConductorGrid - End_Init - " + ex.Message)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Registers a button for OnAccessChanged, which switches its Enabled state between inquiry and
    ''' normal modes.
    ''' </summary>
    Public Sub CollectInquiry(poControl As Object) Implements R_IEnableConductorControl.CollectInquiry
        Dim loEx As New R_Exception

        Try
            _oColEnableInquiry.Add(poControl)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            Me._oForm.R_DisplayException(loEx)
        End If
    End Sub


#Region "ACCESS"
    Protected Sub OnAccessChanged(pcAccess As String)
        ' View-only access applies each button's R_EnableOnInquiry; any other access restores
        ' R_OldEnableState. Iterating as R_RadButton throws if any other type was registered.
        If pcAccess.Trim() = "V" Then
            For Each lo As R_RadButton In _oColEnableInquiry
                lo.Enabled = lo.R_EnableOnInquiry
            Next

        Else
            For Each lo As R_RadButton In _oColEnableInquiry
                lo.Enabled = lo.R_OldEnableState
            Next
        End If
    End Sub

    <Browsable(False)> _
    Public Sub CollectButtonAccess(poControl As Object)
        Dim loEx As New R_Exception
        Try
            _oColButtonAccess.Add(poControl)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            Me._oForm.R_DisplayException(loEx)
        End If
    End Sub

    <Browsable(False)> _
    Private Sub _SetCol_ButtonAccess(status As Boolean)
        Call _SetCol(status, _oColButtonAccess)
    End Sub
#End Region
End Class
