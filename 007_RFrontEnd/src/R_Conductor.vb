' Coordinates the lifecycle of one record on a form: the current entity sits in a BindingSource,
' and the registered control groups are switched between None, Normal, Add and Edit states. Host
' code supplies and stores the data through the R_Service* events, and can veto steps through
' ByRef cancel or valid flags. Locks are taken and released through the owning R_FormBase, with a
' header conductor and its child conductors sharing one lock and passing access strings down the
' tree. EndInit must find the form before the form's Load runs R_INIT, and _ADD or _EDIT must run
' before _SAVE or _CANCEL, because those rely on _oOldEntity and _eMode. With Option Compare Text,
' every string "=" and "<>" here ignores case, but String.Contains still matches case exactly.
Option Compare Text

Imports System.Runtime.InteropServices
Imports System.Reflection
Imports Telerik.WinControls
Imports System.ComponentModel
Imports R_Common
Imports LanreNixResources
''' <summary>
''' BeginInit passes this type to LicenseManager.Validate, which asks R_LicenseProvider for a
''' license and throws a LicenseException when none is granted, so a placed conductor fails during
''' designer initialization.
''' </summary>
<LicenseProvider(GetType(R_LicenseProvider))>
Public Class R_Conductor
    Inherits Component
    Implements R_IConductor
    Implements R_FrontEnd.R_IEnableConductorControl
    Implements ISupportInitialize

    ''' <summary>
    ''' Created in InitializeComponent and disposed in Dispose when disposing is True.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    <System.Diagnostics.DebuggerNonUserCode()>
    Sub New(container As System.ComponentModel.IContainer)
        ' MyClass.New calls this class's own parameterless constructor, so InitializeComponent has
        ' run before the component is added to the designer container.
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If container IsNot Nothing Then
            container.Add(Me)
        End If
    End Sub
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so the base component is still disposed when components.Dispose
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

    ''' <summary>
    ''' Starts as Nothing and is set in EndInit from the first collected control. Nearly every
    ''' method calls into it to show errors or to lock, so it must be set before CRUD methods run.
    ''' WithEvents lets _Form_Load handle the form's Load event.
    ''' </summary>
    Private WithEvents _oForm As R_FormBase = Nothing
    ''' <summary>
    ''' The Add, Edit, Other and HasData groups are filled by the Collect* methods and toggled as
    ''' whole groups by _SetCol from _R_NotifyALL. Add is enabled only in add mode and Edit only in
    ''' edit mode. Other is on outside editing, and HasData is on only when the binding source holds
    ''' a row.
    ''' </summary>
    Private _oColEnableAdd As Collection = New Collection
    Private _oColEnableEdit As Collection = New Collection
    Private _oColEnableOther As Collection = New Collection
    Private _oColEnableHasData As Collection = New Collection
    ''' <summary>
    ''' Holds the CRUD buttons registered through CollectUPDSAV. They are iterated as R_UpdSavBase
    ''' for access and cast to RadButton in _CheckCol_UpdSav and SetOldState, so each item must
    ''' satisfy both casts or the loop throws.
    ''' </summary>
    Private _oColDataControl As Collection = New Collection
    ''' <summary>
    ''' Grids registered with CollectGRID. Only those whose R_GridType is Navigator are kept in step
    ''' with the current entity, and they also supply the key in SetOldParameter.
    ''' </summary>
    Private _oColGrid As Collection = New Collection
    ''' <summary>
    ''' Checked in _SAVE: any provider reporting R_HasError stops the save. They are cleared in
    ''' _CANCEL.
    ''' </summary>
    Private _oColErrProvider As Collection = New Collection
    Private _oColEnableButton As Collection = New Collection
    ''' <summary>
    ''' Comma-separated access letters such as "A,U,D,P,V". R_SetButtonDataControlHasAccess grants
    ''' R_Add on A, R_Edit on U, R_Delete on D and R_Print on P, and a value of exactly "V" revokes
    ''' all data-control access.
    ''' </summary>
    Private _cAccess As String = ""
    ''' <summary>
    ''' Stays None until R_INIT or any _R_NotifyALL call. _Form_Load uses None as its signal that
    ''' initialization has not yet happened.
    ''' </summary>
    Private _eMode As e_Mode = e_Mode.None
    ''' <summary>
    ''' Last status passed to _R_NotifyALL. Each CRUD method captures it first so a failure can put
    ''' the controls back into the state they were in.
    ''' </summary>
    Private _sProcessStatus As String
    ''' <summary>
    ''' Value from R_CloneCurrentData taken at the start of _ADD, _EDIT and _DELETE. Cancel and
    ''' failure paths pass it back to SetCurrentData, and _DELETE also unlocks a header with it.
    ''' </summary>
    Private _oOldEntity As Object
    ''' <summary>
    ''' Holds the current entity. R_CloneCurrentData and R_GetCurrentData read its Count with no
    ''' Nothing check, so it must be assigned before any CRUD or load method runs.
    ''' </summary>
    Private _oBindingSource As BindingSource
    Private loLicense As R_License = Nothing
    Private _lDisableDeleteConfirmation As Boolean = False
    ''' <summary>
    ''' Defaults to True, so _CANCEL asks for confirmation only when set to False, the reverse of
    ''' the delete default.
    ''' </summary>
    Private _lDisableCancelConfirmation As Boolean = True
    ''' <summary>
    ''' Comma-separated button names. During an enabling pass, _SetCol turns on an access-controlled
    ''' R_RadButton only when its Name appears in this list.
    ''' </summary>
    Private _ListAccessButton As String
    Private _lAutoIncrement As Boolean
    ''' <summary>
    ''' Set by _SetAddGUID on each _ADD and handed to R_Context in _SAVE together with
    ''' _lAutoIncrement.
    ''' </summary>
    Private _cAutoIncrementKeyGUID As String
    ''' <summary>
    ''' When True, a missing record still empties the entity, but the not-found error is not added.
    ''' </summary>
    Private _DisableDataNotFound As Boolean
    Private _OldAccess As String = String.Empty
    Private _oColEnableInquiry As Collection = New Collection
    ''' <summary>
    ''' Key passed to R_ServiceGetRecord. It is set by _GetEntityInternal, refreshed from a
    ''' navigator grid by SetOldParameter, and replaced by the saved entity after _SAVE, so _EDIT
    ''' and _DELETE re-read the same record.
    ''' </summary>
    Private _OldParameter As Object = Nothing
    ''' <summary>
    ''' These three record whether the add, edit and delete buttons were left enabled after the last
    ''' _CheckCol_UpdSav, and SetOldState reapplies them.
    ''' </summary>
    Private _CanAdd As Boolean
    Private _CanEdit As Boolean
    Private _CanDelete As Boolean

    ''' <summary>
    ''' Filled by CollectButtonAccess and toggled as a group by R_SetAccessButton.
    ''' </summary>
    Private _oColButtonAccess As Collection = New Collection
    ''' <summary>
    ''' Parent link and child list form the conductor tree. Access strings (R_SetChildAccess) and
    ''' group-box notifications (R_NotifyMeAndChildGroupBox) travel down _oListConductorChild.
    ''' </summary>
    Private _oConductorParent As R_IConductor = Nothing
    Private _oListConductorChild As List(Of R_IConductor) = New List(Of R_IConductor)
    Private _lIsHeader As Boolean = False
    ''' <summary>
    ''' Receives NotifyStatus when a different conductor in the tree changes status, so its group
    ''' can be disabled while another conductor edits.
    ''' </summary>
    Private _oR_RadGroupBox As R_IEnableGroup = Nothing

    ''' <summary>
    ''' Please pick parent conductor for this conductor
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("Please pick parent conductor for this conductor"), Category("Sollania Locking & Access")>
    Public Property R_ConductorParent As R_IConductor
        Get
            Return _oConductorParent
        End Get
        Set(poValue As R_IConductor)
            ' Assigning Nothing is ignored, so once set the parent cannot be cleared through this
            ' property.
            If poValue Is Nothing Then Return

            ' Self-parenting is refused with a message box, and the stored parent stays unchanged.
            If poValue Is Me Then
                MsgBox("Cannot set itself as parent conductor")
            Else
                ' Parent and R_IsHeader exclude each other. Each setter refuses the combination
                ' the other property would break.
                If _lIsHeader = False Then
                    _oConductorParent = poValue
                    ' Registers with the parent so that the parent's access changes and group-box
                    ' notifications reach this conductor. Each assignment adds another entry to
                    ' the parent's list.
                    _oConductorParent.R_AddConductorChildCollection(Me)
                Else
                    MsgBox("Cannot have parent conductor if conductor.R_IsHeader is true")
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Is this conductor for header
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue(False), Description("Is this conductor for header"), Category("Sollania Locking & Access")>
    Public Property R_IsHeader As Boolean
        Get
            Return _lIsHeader
        End Get
        Set(poValue As Boolean)
            ' With no parent, either value is accepted. With a parent, only False is allowed.
            If _oConductorParent Is Nothing Then
                _lIsHeader = poValue
            Else
                If poValue = True Then
                    MsgBox("Cannot set R_IsHeader to true if R_ParentConductor is not nothing")
                Else
                    _lIsHeader = poValue
                End If

            End If
        End Set
    End Property

    ''' <summary>
    ''' Must be assigned before the form loads, because R_INIT and every CRUD path read its Count.
    ''' </summary>
    <Category("Sollania_Data_Binding")>
    Public Property R_BindingSource As BindingSource
        Get
            Return _oBindingSource
        End Get
        Set(poValue As BindingSource)
            _oBindingSource = poValue
        End Set

    End Property

    ''' <summary>
    ''' RadGroupBox or RadPanel to disable when other conductor in add or edit mode
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("RadGroupBox or RadPanel to disable when other conductor in add or edit mode"), Category("Sollania RadGroupBox or RadPanel ")>
    Public Property R_RadGroupBox As R_IEnableGroup
        Get
            Return _oR_RadGroupBox
        End Get
        Set(poValue As R_IEnableGroup)
            _oR_RadGroupBox = poValue
        End Set
    End Property


    ''' <summary>
    ''' Changed only through _R_NotifyALL and R_SetMode, and never set directly by callers.
    ''' </summary>
    <Browsable(False)>
    Public ReadOnly Property R_Mode() As R_FrontEnd.R_Conductor.e_Mode
        Get
            Return _eMode
        End Get
    End Property
    ''' <summary>
    ''' When False, _DELETE shows a localized Yes/No box, and No restores the entity and returns.
    ''' </summary>
    <Browsable(True), Category("Sollania"), Description("If set 'true', default confirmation message from framework will be disabled"), DefaultValue(False)>
    Public Property R_DisableDeleteConfirmation As Boolean
        Get
            Return _lDisableDeleteConfirmation
        End Get
        Set(ByVal value As Boolean)
            _lDisableDeleteConfirmation = value
        End Set
    End Property
    <Browsable(True), Category("Sollania"), Description("If set 'true', default confirmation message from framework will be disabled"), DefaultValue(True)>
    Public Property R_DisableCancelConfirmation As Boolean
        Get
            Return _lDisableCancelConfirmation
        End Get
        Set(ByVal value As Boolean)
            _lDisableCancelConfirmation = value
        End Set
    End Property
    ''' <summary>
    ''' Its value is written to R_Context under AUTO_INCREMENT_IsAutoIncrement during _SAVE,
    ''' together with the GUID created on add.
    ''' </summary>
    <Browsable(True), Category("Sollania"), Description("Set 'true' for Auto increment Identity"), DefaultValue(False)>
    Public Property R_IsAutoIncrementIdentity As Boolean
        Get
            Return _lAutoIncrement
        End Get
        Set(ByVal value As Boolean)
            _lAutoIncrement = value
        End Set
    End Property

    ''' <summary>
    ''' Affects _EDIT, _DELETE and _GetEntityInternal but not _SAVE, which always reports a Nothing
    ''' save result.
    ''' </summary>
    <Browsable(True), Category("Sollania"), Description("If set 'true', default data not found message from framework will be disabled"), DefaultValue(False)>
    Public Property R_DisableDataNotFound As Boolean
        Get
            Return _DisableDataNotFound
        End Get
        Set(ByVal value As Boolean)
            _DisableDataNotFound = value
        End Set
    End Property

    ''' <summary>
    ''' The Check* events run only in normal mode from _CheckCol_UpdSav, and setting plValid False
    ''' disables the matching button. The Before* events can set plCancel to abort an operation,
    ''' after which the old entity and status are restored.
    ''' </summary>
    Public Event R_CheckAdd(ByRef plValid As Boolean)
    Public Event R_BeforeAdd(ByRef plCancel As Boolean)
    Public Event R_AfterAdd(ByRef poEntity As Object)
    ''' <summary>
    ''' poEntity is the result of R_CloneCurrentData, and Nothing when the binding source is empty.
    ''' </summary>
    Public Event R_CheckEdit(poEntity As Object, ByRef plValid As Boolean)
    Public Event R_BeforeEdit(poEntity As Object, ByRef plCancel As Boolean)
    Public Event R_CheckDelete(poEntity As Object, ByRef plValid As Boolean)
    Public Event R_BeforeDelete(poEntity As Object, ByRef plCancel As Boolean)
    Public Event R_AfterDelete()
    ''' <summary>
    ''' Raised by _SAVE after EndEdit. Setting plCancel leaves the conductor in its current add or
    ''' edit mode with no message.
    ''' </summary>
    Public Event R_Validation(poEntity As Object, peMode As e_Mode, ByRef plCancel As Boolean)
    ''' <summary>
    ''' Passed ByRef, so a handler may replace the entity. Whatever it holds afterwards is passed
    ''' through R_Utility.Clone and sent to R_ServiceSave.
    ''' </summary>
    Public Event R_Saving(ByRef poEntity As Object, peMode As e_Mode)
    Public Event R_AfterSave(ByVal poEntity As Object, ByVal peMode As e_Mode)
    Public Event R_CheckFind(ByRef plValid As Boolean)
    Public Event R_SetAdd(ByVal plEnable As Boolean)
    Public Event R_SetEdit(ByVal plEnable As Boolean)
    Public Event R_SetHasData(ByVal plEnable As Boolean)
    Public Event R_SetOther(ByVal plEnable As Boolean)
    Public Event R_BeforeCancel(ByRef poEntity As Object, peMode As R_Conductor.e_Mode, ByRef plCancel As Boolean)
    Public Event R_EvaluateEntity(poEntity As Object)
    Public Event R_Display(poEntity As Object, peMode As e_Mode)
    ''' <summary>
    ''' Maps the entity to the row type of a navigator grid. If poGridEntity is left Nothing, the
    ''' entity itself is used as the row.
    ''' </summary>
    Public Event R_ConvertToGridEntity(ByVal poEntity As Object, ByRef poGridEntity As Object)
    ''' <summary>
    ''' The handler must set poEntityResult. A Nothing result is treated as "record not found" and
    ''' empties the entity.
    ''' </summary>
    Public Event R_ServiceGetRecord(ByVal poEntity As Object, ByRef poEntityResult As Object)
    Public Event R_ServiceDelete(ByVal poEntity As Object)
    ''' <summary>
    ''' poEntityResult starts as Nothing. Leaving it Nothing makes _SAVE fail with an error, so the
    ''' handler must return the stored entity.
    ''' </summary>
    Public Event R_ServiceSave(ByVal poEntity As Object, ByVal peMode As e_Mode, ByRef poEntityResult As Object)
    ''' <summary>
    ''' Raised per data control after NotifyStatus. plEnable arrives holding the control's current
    ''' Enabled value, and whatever the handler leaves there is written back.
    ''' </summary>
    Public Event R_OverwriteEnableDataControl(pcControlName As String, peMode As e_Mode, ByRef plEnable As Boolean)

    Private Sub _Form_Load(sender As Object, e As EventArgs) Handles _oForm.Load
        ' Initializes only while the mode is still None, so a form that loads again after any
        ' status change does not reset the controls.
        If _eMode = e_Mode.None Then
            Me.R_INIT()
        End If
    End Sub

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        ' Keeps the validated license. Validate throws instead of returning when no license is
        ' granted.
        loLicense = CType(LicenseManager.Validate(GetType(R_Conductor), Me), R_License)
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
        ' The form is located only once, so later EndInit calls skip both the search and the
        ' header registration.
        If Not _oForm Is Nothing Then
            Return
        End If

        Try
            ' Takes the form from the first Control found in the first non-empty group, checked in
            ' the order add, edit, has-data, other, data controls. If that group holds no Control,
            ' later groups are not tried. FindForm returns Nothing for a control not yet on a
            ' form, and a form that is not an R_FormBase makes CType throw, which is caught and
            ' shown.
            If _oColEnableAdd.Count > 0 Then
                For Each lo As Object In _oColEnableAdd
                    If TypeOf lo Is Control Then
                        _oForm = CType(DirectCast(lo, Control).FindForm, R_FormBase)
                        Exit For
                    End If
                Next
            ElseIf _oColEnableEdit.Count > 0 Then
                For Each lo As Object In _oColEnableEdit
                    If TypeOf lo Is Control Then
                        _oForm = CType(DirectCast(lo, Control).FindForm, R_FormBase)
                        Exit For
                    End If
                Next
            ElseIf _oColEnableHasData.Count > 0 Then
                For Each lo As Object In _oColEnableHasData
                    If TypeOf lo Is Control Then
                        _oForm = CType(DirectCast(lo, Control).FindForm, R_FormBase)
                        Exit For
                    End If
                Next
            ElseIf _oColEnableOther.Count > 0 Then
                For Each lo As Object In _oColEnableOther
                    If TypeOf lo Is Control Then
                        _oForm = CType(DirectCast(lo, Control).FindForm, R_FormBase)
                        Exit For
                    End If
                Next
            ElseIf _oColDataControl.Count > 0 Then
                For Each lo As Object In _oColDataControl
                    If TypeOf lo Is Control Then
                        _oForm = CType(DirectCast(lo, Control).FindForm, R_FormBase)
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox("R_Conductor - End_Init - " & ex.Message)
        End Try

        'validate if conductor header already exist for particular form
        Try
            ' Registers this conductor as the form's header. A second header on the same form is
            ' refused with a message, and the first registration stays in place.
            If Me._lIsHeader = True Then
                If Not _oForm Is Nothing Then
                    If _oForm.R_ConductorHeader Is Nothing Then
                        _oForm.R_SetConductorHeader(Me)
                    Else
                        MsgBox("DEVELOPER ERROR - 1 Form cannot have more than 1 conductor header")
                        Return
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox("R_Conductor - End_Init - " & ex.Message)
        End Try

    End Sub
#Region "Interface Member"
    ''' <summary>
    ''' Add Conductor's child Collection
    ''' </summary>
    ''' <param name="poConductor"></param>
    ''' <remarks></remarks>
    Private Sub R_AddConductorChildCollection(poConductor As R_IConductor) Implements R_IConductor.R_AddConductorChildCollection
        ' Appends without a duplicate check, so a child registered twice receives each access
        ' change and notification twice.
        _oListConductorChild.Add(poConductor)
    End Sub

    Private Sub R_SetMeAccess(pcAccess As String) Implements R_IConductor.R_SetMeAccess
        _cAccess = pcAccess
        ' Reapplies button access at once, so a new access string takes effect without waiting for
        ' the next status change.
        R_SetButtonDataControlHasAccess()
    End Sub

    ''' <summary>
    ''' An explicit access string is pushed unchanged to every child. Otherwise the children's
    ''' string comes from this conductor's own access: containing an upper-case U gives "A,U,D,P,V",
    ''' and anything else gives "V". For example, own access "A,D,V" has no U, so each child gets
    ''' "V". Contains ignores Option Compare Text, so a lower-case "u" counts as no update right.
    ''' </summary>
    Private Sub R_SetChildAccess(Optional pcAccess As String = "") Implements R_IConductor.R_SetChildAccess
        Dim lcAccess As String = ""

        If pcAccess <> "" Then
            lcAccess = pcAccess
            For Each loConductor As R_IConductor In _oListConductorChild
                loConductor.R_SetMeAndChildAccess(pcAccess)
            Next
        Else
            If _cAccess.Contains("U") Then
                lcAccess = "A,U,D,P,V"

                If _oListConductorChild.Count > 0 Then
                    For Each loConductor As R_IConductor In _oListConductorChild
                        loConductor.R_SetMeAndChildAccess("A,U,D,P,V")
                    Next
                End If

            Else
                lcAccess = "V"
                If _oListConductorChild.Count > 0 Then
                    For Each loConductor As R_IConductor In _oListConductorChild
                        loConductor.R_SetMeAndChildAccess("V")
                    Next
                End If
            End If
        End If

        ' Only the header writes the resulting child access string to the form's R_AccessDetail.
        If _lIsHeader = True Then
            CType(_oForm, R_IFormAccess).R_AccessDetail = lcAccess
        End If

    End Sub

    ''' <summary>
    ''' Recursion step: a child first takes the access it is given, then derives its own children's
    ''' access from it. A header passing "A,U,D,P,V" therefore gives full access to grandchildren
    ''' too, because the child's own string contains U.
    ''' </summary>
    Private Sub R_SetMeAndChildAccess(pcAccess As String) Implements R_IConductor.R_SetMeAndChildAccess
        R_SetMeAccess(pcAccess)
        R_SetChildAccess()
    End Sub

    Private Sub R_SetButtonDataControlHasAccess() Implements R_IConductor.R_SetButtonDataControlHasAccess

        ' A Nothing or blank access string leaves button access and layout untouched.
        If _cAccess IsNot Nothing AndAlso _cAccess.Trim() <> "" Then
            ' Trimmed before comparison, so " V " also counts as view-only. Under Option Compare
            ' Text, "v" matches as well.
            If _cAccess.Trim = "V" Then
                For Each loControl As R_UpdSavBase In _oColDataControl
                    loControl.R_SetHasAccess(False)
                Next
            Else
                ' Each button's access is revoked first and then granted only by its letter. Any
                ' R_UpdSavBase that is not R_Add, R_Edit, R_Delete or R_Print ends this branch
                ' with no access.
                For Each loControl As R_UpdSavBase In _oColDataControl
                    loControl.R_SetHasAccess(False)
                    If TypeOf loControl Is R_Add Then
                        If _cAccess.Contains("A") Then
                            loControl.R_SetHasAccess(True)
                        End If
                    End If
                    If TypeOf loControl Is R_Edit Then
                        If _cAccess.Contains("U") Then
                            loControl.R_SetHasAccess(True)
                        End If
                    End If
                    If TypeOf loControl Is R_Delete Then
                        If _cAccess.Contains("D") Then
                            loControl.R_SetHasAccess(True)
                        End If
                    End If
                    If TypeOf loControl Is R_Print Then
                        If _cAccess.Contains("P") Then
                            loControl.R_SetHasAccess(True)
                        End If
                    End If
                Next
            End If
            ' Re-notifies the data controls with "normal" so the new access is applied to their
            ' enabled state, with layout suspended to avoid repainting per button.
            If _oForm IsNot Nothing Then _oForm.SuspendLayout()
            Dim llNotEmpty As Boolean = False
            If _oBindingSource IsNot Nothing AndAlso _oBindingSource.Count > 0 Then
                llNotEmpty = True
            End If
            _SetCol_UpdSav("normal", llNotEmpty)
            If _oForm IsNot Nothing Then _oForm.ResumeLayout()
        End If

    End Sub
    ''' <summary>
    ''' In view-only access, each inquiry button takes its R_EnableOnInquiry setting. Any other
    ''' access restores the state saved in R_OldEnableState. Every item in the inquiry collection
    ''' must be an R_RadButton.
    ''' </summary>
    Protected Sub OnAccessChanged(ByVal pcAccess As String)
        If pcAccess.Trim = "V" Then
            For Each loControl As R_RadButton In _oColEnableInquiry
                loControl.Enabled = loControl.R_EnableOnInquiry
            Next
        Else
            For Each loControl As R_RadButton In _oColEnableInquiry
                loControl.Enabled = loControl.R_OldEnableState
            Next
        End If
    End Sub
    ''' <summary>
    ''' Every conductor except the sender passes the status to its own group box, then forwards the
    ''' call to each child except the sender, naming itself as the new sender. Example: header H
    ''' with child C, called as H(H, "edit"), leaves H's box alone, and C, called with sender H,
    ''' notifies C's box.
    ''' </summary>
    Private Sub R_NotifyMeAndChildGroupBox(poSenderConductor As R_IConductor, pcStatus As String) Implements R_IConductor.R_NotifyMeAndChildGroupBox
        If poSenderConductor IsNot Me Then
            If _oR_RadGroupBox IsNot Nothing Then
                _oR_RadGroupBox.NotifyStatus(pcStatus)
            End If
        End If

        For Each loConductor As R_IConductor In _oListConductorChild
            If loConductor IsNot poSenderConductor Then
                loConductor.R_NotifyMeAndChildGroupBox(Me, pcStatus)
            End If
        Next
    End Sub

#End Region

#Region "Public Method"
    ''' <summary>
    ''' Loads a record by key with validation, so R_EvaluateEntity is raised after R_Display. With
    ''' no sender passed, the record is fetched even while the mode is still None.
    ''' </summary>
    Public Sub R_GetEntity(poEntity As Object)
        Dim loEx As New R_Exception

        Try
            _GetEntityInternal(poEntity, True)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If

    End Sub
    ''' <summary>
    ''' Passing a sender makes _GetEntityInternal skip the service call while the mode is None.
    ''' </summary>
    Friend Sub R_GetEntity(poEntity As Object, ByVal poSender As Object)
        Dim loEx As New R_Exception

        Try
            _GetEntityInternal(poEntity, True, poSender)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If
    End Sub
    ''' <summary>
    ''' Status "init" sets Normal mode with Add, Edit and HasData off and Other on. Unlike other
    ''' statuses, it is not broadcast to the form's other conductors.
    ''' </summary>
    Public Sub R_INIT()
        Dim loEx As New R_Common.R_Exception

        Try
            _R_NotifyALL("init")
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If
    End Sub

    ''' <summary>
    ''' Clears the binding source and notifies "normal", which disables the has-data group because
    ''' Count is then 0.
    ''' </summary>
    Public Sub R_EmptyEntity()
        _EmptyEntity()
    End Sub

    Friend Sub R_ReturnFindUnlock()

        ' Only the header releases the lock, and only when a record is current. AlreadyLocked is
        ' cleared before the unlock call, whatever that call returns.
        If _lIsHeader = True Then
            Dim lo As R_FormBase = _oForm
            Try
                If R_GetCurrentData() IsNot Nothing Then
                    lo.R_SetAlreadyLocked(False)
                    Dim llRtn As Boolean = False
                    lo.R_LockUnlockSub(R_eLockUnlock.Unlock, R_CloneCurrentData(), llRtn)
                End If
            Catch ex As Exception
                MsgBox("R_ReturnFindUnlock - " & ex.Message)
            End Try
            lo = Nothing
        End If
    End Sub
#End Region

#Region "Get Collection in the form with default GET & SET (backward Compatibility)"

    ''' <summary>
    ''' Called by designer-generated code. Collection.Add with a Nothing key and positions appends
    ''' to the end, so duplicates are kept and there is no lookup by name.
    ''' </summary>
    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)>
    Public Sub CollectADD(ColObject As Object) Implements R_IEnableConductorControl.CollectADD

        Dim loEx As New R_Common.R_Exception

        Try
            _oColEnableAdd.Add(ColObject, Nothing, Nothing, Nothing)
        Catch ex As Exception
            loEx.Add(ex)
        End Try


        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If
    End Sub 'ADD by Default

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)>
    Public Sub CollectEDIT(ColObject As Object) Implements R_IEnableConductorControl.CollectEDIT
        Dim loEx As New R_Common.R_Exception

        Try
            _oColEnableEdit.Add(ColObject, Nothing, Nothing, Nothing)
        Catch ex As Exception
            loEx.Add(ex)
        End Try


        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If
    End Sub 'EDIT by Default

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)>
    Public Sub CollectHASDATA(ColObject As Object) Implements R_IEnableConductorControl.CollectHASDATA
        Dim loEx As New R_Common.R_Exception

        Try
            _oColEnableHasData.Add(ColObject, Nothing, Nothing, Nothing)
        Catch ex As Exception
            loEx.Add(ex)
        End Try


        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If
    End Sub 'Normal has Data by Default

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)>
    Public Sub CollectOTHER(ColObject As Object) Implements R_IEnableConductorControl.CollectOTHER
        Dim loEx As New R_Common.R_Exception

        Try
            _oColEnableOther.Add(ColObject, Nothing, Nothing, Nothing)
        Catch ex As Exception
            loEx.Add(ex)
        End Try


        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If
    End Sub 'Normal OTHER by Default

    ''' <summary>
    ''' Items added here must be R_UpdSavBase buttons that are also RadButtons, because access
    ''' handling and _CheckCol_UpdSav cast every item to those types.
    ''' </summary>
    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)>
    Public Sub CollectUPDSAV(ColObject As Object) Implements R_IEnableConductorControl.CollectUPDSAV
        Dim loEx As New R_Common.R_Exception

        Try
            _oColDataControl.Add(ColObject, Nothing, Nothing, Nothing)
        Catch ex As Exception
            loEx.Add(ex)
        End Try


        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If
    End Sub 'UPDSAV

    ''' <summary>
    ''' Items added here are iterated as R_RadGridView, so any other control type makes the grid
    ''' loops throw.
    ''' </summary>
    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)>
    Public Sub CollectGRID(ColObject As Object) Implements R_IEnableConductorControl.CollectGRID
        Dim loEx As New R_Common.R_Exception

        Try
            _oColGrid.Add(ColObject, Nothing, Nothing, Nothing)
        Catch ex As Exception
            loEx.Add(ex)
        End Try


        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If
    End Sub 'GRID for Navigator binding

    ''' <summary>
    ''' Items added here are iterated as R_ErrorProvider in _SAVE and _CANCEL.
    ''' </summary>
    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)>
    Public Sub CollectErrorProvider(ColObject As Object)
        Dim loEx As New R_Common.R_Exception

        Try
            _oColErrProvider.Add(ColObject, Nothing, Nothing, Nothing)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If
    End Sub 'Error Provider

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)>
    Public Sub CollectButton(ColObject As Object) Implements R_IEnableConductorControl.CollectButton
        Dim loEx As New R_Common.R_Exception

        Try
            _oColEnableButton.Add(ColObject, Nothing, Nothing, Nothing)
        Catch ex As Exception
            loEx.Add(ex)
        End Try


        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If
    End Sub
    ''' <summary>
    ''' Items added here are iterated as R_RadButton by OnAccessChanged.
    ''' </summary>
    Public Sub CollectInquiry(poControl As Object) Implements R_IEnableConductorControl.CollectInquiry
        Dim loEx As New R_Common.R_Exception

        Try
            _oColEnableInquiry.Add(poControl, Nothing, Nothing, Nothing)
        Catch ex As Exception
            loEx.Add(ex)
        End Try


        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If
    End Sub

#End Region

#Region "Set Entity"
    ''' <summary>
    ''' Makes the given entity current and pushes its values into the current row of each navigator
    ''' grid. Each property of the row type is read from the same-named property of the converted
    ''' entity. If the entity lacks such a property, GetProperty returns Nothing and the resulting
    ''' exception is caught and shown. Finishes with R_Display in Normal mode and a "normal"
    ''' notification.
    ''' </summary>
    Public Sub _SetEntity(poCurrentEntity As Object)
        Dim loEx As New R_Common.R_Exception
        Dim loEntity As Object = poCurrentEntity
        Dim loGridEntity As Object = Nothing

        Try
            SetCurrentData(loEntity)

            If _oColGrid.Count > 0 Then

                For Each lo As R_RadGridView In _oColGrid
                    With lo
                        If .R_GridType = R_eGridType.Navigator Then
                            Dim loGridEntityConverted As Object = Nothing
                            ' Uses R_CloneCurrentData rather than the bound object, so a handler
                            ' of R_ConvertToGridEntity works on that result and not on the binding
                            ' source's item.
                            loGridEntity = R_CloneCurrentData()
                            If loGridEntity IsNot Nothing Then
                                RaiseEvent R_ConvertToGridEntity(loGridEntity, loGridEntityConverted)
                                If loGridEntityConverted Is Nothing Then
                                    ' Falls back to the entity as given when no conversion handler
                                    ' fills the result.
                                    loGridEntityConverted = loEntity
                                End If
                                Dim loGrid As Type = loGridEntityConverted.GetType()
                                Dim lcPropertyName As String = ""

                                ' Writes into the grid's current row in place, so a row type with
                                ' settable properties is required, and the grid must already have
                                ' a current row.
                                Dim loDataSource As Object = DirectCast(.DataSource, BindingSource).Current
                                Dim loDataSourceType As Type = loDataSource.GetType()

                                For Each loPropData As PropertyInfo In loDataSourceType.GetProperties

                                    lcPropertyName = loPropData.Name.Trim()

                                    Dim loValue As Object = loGrid.GetProperty(lcPropertyName).GetValue(loGridEntityConverted, Nothing)
                                    loPropData.SetValue(loDataSource, loValue, Nothing)
                                Next
                                ' ResetCurrentItem makes the bound grid re-read and repaint the
                                ' row whose properties were changed by reflection.
                                DirectCast(.DataSource, BindingSource).ResetCurrentItem()
                            End If

                        End If
                    End With
                Next
            End If

            loGridEntity = R_CloneCurrentData()
            ' Display is raised explicitly as NormalMode before the "normal" notification changes
            ' _eMode.
            RaiseEvent R_Display(loGridEntity, R_Conductor.e_Mode.NormalMode)
            _R_NotifyALL("normal")
        Catch ex As Exception
            loEx.Add(ex)
        End Try


        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If
    End Sub
#End Region

#Region "Menu CRUD"
    ''' <summary>
    ''' Order: remember status and old entity, let R_BeforeAdd veto, adjust locks, switch the
    ''' controls to add mode, create the row, let R_AfterAdd fill it, display, and mark CRUD as
    ''' active. A veto restores the old entity and status and returns without touching the locks.
    ''' </summary>
    Public Sub _ADD()
        Dim loEx As New R_Common.R_Exception
        Dim loEntity As Object
        Dim llCancel As Boolean = False
        Dim loGridEntity As Object = Nothing
        Dim lcCurrentStatus As String = ""

        Try
            lcCurrentStatus = _sProcessStatus
            ' Keeps the entity that was current before the add, so _CANCEL or a failure can bring
            ' it back, or clear the binding when it was Nothing.
            _oOldEntity = R_CloneCurrentData()

            'raise event before add
            RaiseEvent R_BeforeAdd(llCancel)
            If llCancel = True Then
                SetCurrentData(_oOldEntity)
                _R_NotifyALL(lcCurrentStatus)
                Return
            End If

            Dim lo As R_FormBase

            Try
                lo = _oForm
                'raise event form to lock 
                If Me._lIsHeader = True Then
                    If lo.R_FindWithLock = True Then
                        If R_GetCurrentData() IsNot Nothing Then
                            lo.R_SetAlreadyLocked(False)
                            Dim llRtn As Boolean = False
                            lo.R_LockUnlockSub(R_eLockUnlock.Unlock, R_CloneCurrentData(), llRtn)
                        End If
                    End If
                Else
                    If lo.R_FindWithLock = False Then
                        Dim llRtn As Boolean = False
                        Dim loState As Object = Nothing

                        If lo.R_ConductorHeader.R_GetCurrentData() IsNot Nothing Then
                            loState = lo.R_ConductorHeader.R_CloneCurrentData()
                        End If

                        lo.R_LockUnlockSub(R_eLockUnlock.Lock, loState, llRtn)

                        If llRtn = True Then
                            lo.R_SetAlreadyLocked(True)
                        Else
                            lo.R_SetAlreadyLocked(False)
                        End If
                    End If
                End If
                lo = Nothing
            Catch ex As Exception
                ' A lock failure rolls back state here and leaves through Exit Try below, so add
                ' mode is never entered.
                _oForm.R_SetAlreadyLocked(False)

                loEx.Add(ex)
                SetCurrentData(_oOldEntity)
                _R_NotifyALL(lcCurrentStatus)
                _SetActivePredefined(False)
                _oForm.R_IsCRUDActive = False
            End Try

            If loEx.Haserror Then
                Exit Try
            End If

            ' Switches to add mode before AddNew so the add group is already enabled when the new
            ' row appears.
            _R_NotifyALL("add")
            ' AddNew appends a row and makes it Current, which is the object R_GetCurrentData
            ' returns next.
            _oBindingSource.AddNew()
            loEntity = R_GetCurrentData()
            RaiseEvent R_AfterAdd(loEntity)
            ' R_AfterAdd takes the entity ByRef, so a handler may replace it. Rebinding makes the
            ' replacement the single current item.
            SetCurrentData(loEntity)
            loGridEntity = R_CloneCurrentData()
            RaiseEvent R_Display(loGridEntity, _eMode)

            _SetActivePredefined(True)
            _oForm.R_IsCRUDActive = True
            ' A fresh key is created on every add while auto increment is on, for _SAVE to hand to
            ' R_Context.
            _SetAddGUID()
        Catch ex As Exception
            _SetActivePredefined(False)
            loEx.Add(ex)
            SetCurrentData(_oOldEntity)
            _R_NotifyALL(lcCurrentStatus)
            ' The outer failure path also calls _LockException to restore the form's lock state
            ' after a partial add.
            _LockException()
            _oForm.R_IsCRUDActive = False
        End Try

        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If
    End Sub

    ''' <summary>
    ''' Re-reads the record through R_ServiceGetRecord so editing starts from the stored data, then
    ''' snapshots it, lets R_BeforeEdit veto, switches to edit mode, displays, and locks. If the
    ''' form does not use find-with-lock, a header locks its own record and a child locks the
    ''' header's current record. A False lock result only clears AlreadyLocked, and the edit
    ''' continues.
    ''' </summary>
    Public Sub _EDIT()
        Dim loEx As New R_Common.R_Exception
        Dim loEntity As Object
        Dim loGridEntity As Object = Nothing
        Dim llCancel As Boolean = False
        Dim lcCurrentStatus As String = ""

        Try
            lcCurrentStatus = _sProcessStatus
            loEntity = R_CloneCurrentData()
            ' Chooses the key: on first use, a navigator grid's current row or the current data;
            ' afterwards, a navigator grid only.
            SetOldParameter()
            ' loEntity already holds the current data, so a handler that does nothing leaves it
            ' unchanged. Only a handler that sets Nothing, or an empty binding source, leads to
            ' the not-found branch.
            RaiseEvent R_ServiceGetRecord(_OldParameter, loEntity)

            If loEntity Is Nothing Then

                If _DisableDataNotFound = False Then
                    loEx.Add(R_FrontEnd.R_ExternalException.R_GetClassError("EFC017", "", "", ""))
                End If
                ' The record is treated as gone, and the form returns to normal mode with nothing
                ' bound.
                _EmptyEntity()
                Exit Try
            End If

            SetCurrentData(loEntity)
            ' Snapshot taken after the re-read, so cancel restores the freshly read record rather
            ' than the one shown before.
            _oOldEntity = R_CloneCurrentData()

            '****************************** 20152005_MOD_Getnewdatafromgrid **************************************
            'raise event beforeedit 
            RaiseEvent R_BeforeEdit(loEntity, llCancel)
            If llCancel = True Then
                SetCurrentData(_oOldEntity)
                _R_NotifyALL(lcCurrentStatus)
                Exit Sub
            End If

            '******************************************** END ********************************************

            _R_NotifyALL("edit")
            loGridEntity = R_CloneCurrentData()
            RaiseEvent R_Display(loGridEntity, _eMode)
            Try
                'raise event form to lock 
                Dim lo As R_FormBase = _oForm
                If lo.R_FindWithLock = False Then
                    Dim llRtn As Boolean = False
                    Dim loState As Object = Nothing

                    If _lIsHeader = True Then
                        loState = R_CloneCurrentData()

                    Else
                        If lo.R_ConductorHeader.R_GetCurrentData() IsNot Nothing Then
                            loState = lo.R_ConductorHeader.R_CloneCurrentData()
                        End If

                    End If

                    lo.R_LockUnlockSub(R_eLockUnlock.Lock, loState, llRtn)
                    If llRtn = True Then
                        lo.R_SetAlreadyLocked(True)
                    Else
                        lo.R_SetAlreadyLocked(False)
                    End If

                End If
                lo = Nothing

                _SetActivePredefined(True)
                _oForm.R_IsCRUDActive = True
            Catch ex As Exception
                _oForm.R_SetAlreadyLocked(False)
                loEx.Add(ex)
                SetCurrentData(_oOldEntity)
                _R_NotifyALL(lcCurrentStatus)
                _SetActivePredefined(False)
                _oForm.R_IsCRUDActive = False
            End Try


        Catch ex As Exception

            _SetActivePredefined(False)
            loEx.Add(ex)
            SetCurrentData(_oOldEntity)
            _R_NotifyALL(lcCurrentStatus)
            _LockException()
            _oForm.R_IsCRUDActive = False
        End Try

        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If
    End Sub

    ''' <summary>
    ''' An optional confirmation comes first and R_BeforeCancel can veto. Otherwise pending edits
    ''' are discarded, the snapshot is restored, status "cancel" is notified, the result is
    ''' displayed, and error providers are cleared. Finally runs only when not vetoed, even after an
    ''' exception: it deactivates the dock window, restores locks through _LockException and clears
    ''' R_IsCRUDActive.
    ''' </summary>
    Public Sub _CANCEL()
        Dim loex As New R_Common.R_Exception
        Dim loEntity As Object = Nothing
        Dim llCancel As Boolean = False
        Try
            loEntity = R_CloneCurrentData()
            If _lDisableCancelConfirmation = False Then
                ' Texts come from the R_FrontEnd_msgrsc resources for the current UI culture,
                ' under the keys CancelConf and CancelHeader.
                Dim lcMessId As String = R_Utility.R_GetMessage(GetType(Resources_Dummy_Class), "CancelConf", System.Threading.Thread.CurrentThread.CurrentUICulture, "R_FrontEnd_msgrsc")
                Dim lcheader As String = R_Utility.R_GetMessage(GetType(Resources_Dummy_Class), "CancelHeader", System.Threading.Thread.CurrentThread.CurrentUICulture, "R_FrontEnd_msgrsc")
                Dim loRes As DialogResult = R_RadMessageBox.Show(lcMessId, lcheader, MessageBoxButtons.YesNo)
                If loRes = Windows.Forms.DialogResult.No Then
                    ' Setting llCancel before Return makes Finally skip the cleanup, so the
                    ' conductor stays in add or edit mode.
                    llCancel = True
                    Return
                End If
            End If

            RaiseEvent R_BeforeCancel(loEntity, _eMode, llCancel)
            If llCancel = True Then
                Return
            End If

            ' Discards pending edits on the current item before the snapshot replaces the data
            ' source.
            _oBindingSource.CurrencyManager.CancelCurrentEdit()
            ' After a cancelled add, the snapshot is whatever was current before the add. If that
            ' was Nothing, the binding source is cleared.
            SetCurrentData(_oOldEntity)
            _R_NotifyALL("cancel")
            loEntity = R_CloneCurrentData()
            RaiseEvent R_Display(loEntity, _eMode)

            _oForm.R_IsCRUDActive = False

            If _oColErrProvider.Count > 0 Then
                For Each loObj As R_ErrorProvider In _oColErrProvider
                    loObj._ClearControl()
                Next
            End If

        Catch ex As Exception
            loex.Add(ex)
        Finally
            If llCancel = False Then
                _SetActivePredefined(False)
                _LockException()
                _oForm.R_IsCRUDActive = False
            End If
        End Try

        If loex.Haserror Then
            _oForm.R_DisplayException(loex)
        End If
    End Sub

    ''' <summary>
    ''' Re-reads the record, confirms, lets R_BeforeDelete veto, locks, calls R_ServiceDelete,
    ''' clears the binding, removes the row from navigator grids, unlocks, then raises
    ''' R_AfterDelete. Lock and unlock exceptions are rethrown to the outer catch, which restores
    ''' the snapshot and status and calls _LockException.
    ''' </summary>
    Public Sub _DELETE()
        Dim loEx As New R_Common.R_Exception
        Dim loEntity As Object
        Dim llCancel As Boolean = False
        Dim loGridEntity As Object = Nothing
        Dim lcCurrentStatus As String = ""

        Try
            lcCurrentStatus = _sProcessStatus
            loEntity = R_CloneCurrentData()
            SetOldParameter()
            RaiseEvent R_ServiceGetRecord(_OldParameter, loEntity)

            If loEntity Is Nothing Then

                If _DisableDataNotFound = False Then
                    ' Added only when the not-found message is enabled. The entity is emptied
                    ' either way.
                    loEx.Add(R_FrontEnd.R_ExternalException.R_GetClassError("EFC017", "", "", ""))
                End If

                _EmptyEntity()
                Exit Try
            End If

            SetCurrentData(loEntity)
            _oOldEntity = R_CloneCurrentData()

            If _lDisableDeleteConfirmation = False Then

                Dim lcMess As String = R_Utility.R_GetMessage(GetType(Resources_Dummy_Class), "DelConf", System.Threading.Thread.CurrentThread.CurrentUICulture, "R_FrontEnd_msgrsc")
                Dim lcHeader As String = R_Utility.R_GetMessage(GetType(Resources_Dummy_Class), "DelHeader", System.Threading.Thread.CurrentThread.CurrentUICulture, "R_FrontEnd_msgrsc")

                Dim loResult As DialogResult = R_RadMessageBox.Show(lcMess, lcHeader, MessageBoxButtons.YesNo)

                If loResult = DialogResult.No Then
                    ' Answering No restores the snapshot and returns without re-notifying, so the
                    ' controls keep the status they had.
                    SetCurrentData(_oOldEntity)
                    Return
                End If
            End If

            RaiseEvent R_BeforeDelete(loEntity, llCancel)
            If llCancel = True Then
                SetCurrentData(_oOldEntity)
                _R_NotifyALL(lcCurrentStatus)
                Exit Sub
            End If

            Try
                'raise event form to lock 
                Dim lo As R_FormBase = _oForm

                If lo.R_FindWithLock = False Then
                    Dim llRtn As Boolean = False
                    Dim loState As Object = Nothing

                    If _lIsHeader = True Then
                        loState = R_CloneCurrentData()

                    Else
                        If lo.R_ConductorHeader.R_GetCurrentData() IsNot Nothing Then
                            loState = lo.R_ConductorHeader.R_CloneCurrentData()
                        End If

                    End If

                    lo.R_LockUnlockSub(R_eLockUnlock.Lock, loState, llRtn)
                    If llRtn = True Then
                        lo.R_SetAlreadyLocked(True)
                    Else
                        lo.R_SetAlreadyLocked(False)
                    End If

                End If
                lo = Nothing
            Catch ex As Exception
                _oForm.R_SetAlreadyLocked(False)
                SetCurrentData(_oOldEntity)
                _R_NotifyALL(lcCurrentStatus)
                ' Rethrown after restoring state, so the outer catch also records the error and
                ' re-establishes locks.
                Throw ex
            End Try

            ' The deleted entity is read again just before the service call, so a handler of
            ' R_BeforeDelete that changed the bound item sends the changed values.
            loEntity = R_CloneCurrentData()
            RaiseEvent R_ServiceDelete(loEntity)
            ' Clearing sets Count to 0, so the "remove" notification turns the has-data group off.
            _oBindingSource.Clear()
            _R_NotifyALL("remove")


            If _oColGrid.Count > 0 Then

                For Each lo As R_RadGridView In _oColGrid
                    With lo
                        If .R_GridType = R_eGridType.Navigator Then
                            ' Removes the navigator grid's current row, which is assumed to be the
                            ' record just deleted, then refreshes paging so page counts follow.
                            DirectCast(.DataSource, BindingSource).RemoveCurrent()
                            ._RefreshPagingElement(True)
                        End If
                    End With
                Next
            End If

            loGridEntity = R_CloneCurrentData()
            RaiseEvent R_Display(loGridEntity, _eMode)

            Try
                'raise event form to lock 
                Dim lo As R_FormBase = _oForm

                ' Equivalent to "header, or a form without find-with-lock". A child on a
                ' find-with-lock form leaves the header's lock alone.
                If _lIsHeader = True OrElse (_lIsHeader = False AndAlso lo.R_FindWithLock = False) Then

                    Dim llRtn As Boolean = False
                    Dim loState As Object = Nothing

                    lo.R_SetAlreadyLocked(False)

                    If _lIsHeader = True Then
                        ' The header unlocks using the snapshot, because the binding source is
                        ' already empty.
                        loState = _oOldEntity

                    Else
                        If lo.R_ConductorHeader.R_GetCurrentData() IsNot Nothing Then
                            loState = lo.R_ConductorHeader.R_CloneCurrentData()
                        End If

                    End If

                    lo.R_LockUnlockSub(R_eLockUnlock.Unlock, loState, llRtn)

                End If

                lo = Nothing

            Catch ex As Exception
                Throw ex
            End Try

            RaiseEvent R_AfterDelete()

        Catch ex As Exception
            loEx.Add(ex)
            SetCurrentData(_oOldEntity)
            _R_NotifyALL(lcCurrentStatus)
            _LockException()
        End Try

        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If
    End Sub
    ''' <summary>
    ''' Commits pending edits, validates, stops on any error-provider error, raises R_Saving, sends
    ''' the entity to R_ServiceSave, and binds the returned entity. It then resets access and locks,
    ''' returns to normal, updates navigator grids and raises R_AfterSave. A Nothing save result
    ''' stops with an error while the conductor stays in add or edit mode.
    ''' </summary>
    Public Sub _SAVE()
        Dim loEx As New R_Common.R_Exception
        Dim loEntity As Object = Nothing
        Dim loGridEntity As Object = Nothing
        Dim llCancel As Boolean = False
        Dim lcCurrentStatus As String = ""

        Try
            lcCurrentStatus = _sProcessStatus
            ' The mode is captured here because the "save" notification below resets _eMode to
            ' Normal before the grid update and the lock branches read it.
            Dim loCurentMode As e_Mode = _eMode
            ' EndEdit pushes pending control edits into the current item so the validation clone
            ' sees them.
            _oBindingSource.EndEdit()
            loGridEntity = R_CloneCurrentData()
            RaiseEvent R_Validation(loGridEntity, _eMode, llCancel)
            If llCancel = True Then
                ' A veto leaves the conductor in its current mode with R_IsCRUDActive unchanged.
                Exit Sub
            End If

            If _oColErrProvider.Count > 0 Then
                For Each loErrProv As R_ErrorProvider In _oColErrProvider
                    If loErrProv.R_HasError Then
                        ' Only the first provider with errors is reported, because Exit Try leaves
                        ' the loop at once.
                        loEx.Add(loErrProv.GetErrorList())
                        Exit Try
                    End If
                Next
            End If


            loEntity = R_CloneCurrentData()
            RaiseEvent R_Saving(loEntity, _eMode)

            loGridEntity = R_Utility.Clone(loEntity)
            R_Context._SetInternalContext("AUTO_INCREMENT_IsAutoIncrement", _lAutoIncrement)
            R_Context._SetInternalContext("AUTO_INCREMENT_KeyGUID", _cAutoIncrementKeyGUID)
            ' Cleared so that only the handler's output counts as the save result.
            loEntity = Nothing

            RaiseEvent R_ServiceSave(loGridEntity, _eMode, loEntity)
            If loEntity Is Nothing Then
                loEx.Add(R_FrontEnd.R_ExternalException.R_GetClassError("EFC017", "", "", ""))
                Exit Try
            End If

            SetCurrentData(loEntity)
            ' The saved entity becomes the key for the next edit or delete re-read.
            SetOldParameter(loEntity)

            Dim lo As R_FormBase = _oForm

            ' A header first resets its own access from the form's R_Access. After an add, its
            ' children get full "A,U,D,P,V" whatever its own access is. After an edit, the
            ' children's access comes from its own through R_SetChildAccess.
            If Me._lIsHeader = True Then
                R_SetMeAccess(lo.R_Access)

                If loCurentMode = R_Conductor.e_Mode.AddMode Then
                    R_SetChildAccess("A,U,D,P,V")
                ElseIf loCurentMode = R_Conductor.e_Mode.EditMode Then
                    R_SetChildAccess()
                End If

                If R_GetCurrentData() IsNot Nothing Then

                    ' With find-with-lock, a newly added header record is locked now. A failure
                    ' clears AlreadyLocked, sets the whole tree to view-only and shows a message,
                    ' but the save itself stands.
                    If lo.R_FindWithLock = True Then

                        If loCurentMode = R_Conductor.e_Mode.AddMode Then
                            Try
                                Dim llRtn As Boolean = False

                                lo.R_LockUnlockSub(R_eLockUnlock.Lock, R_CloneCurrentData(), llRtn)

                                If llRtn = True Then
                                    lo.R_SetAlreadyLocked(True)
                                Else
                                    Throw New System.Exception(R_ExternalException.R_GetClassError("EFC018", "", "", "").ErrDescp)
                                End If

                            Catch ex As Exception
                                lo.R_SetAlreadyLocked(False)
                                R_SetMeAndChildAccess("V")
                                MsgBox("CONDUCTOR._SAVE - " & ex.Message)
                            End Try

                        End If
                    Else

                        ' Without find-with-lock, the lock taken by _EDIT on the header record is
                        ' released. A lock taken by _ADD is not released here because _ADD locks
                        ' only for child conductors.
                        If loCurentMode = R_Conductor.e_Mode.EditMode Then
                            Try
                                lo.R_SetAlreadyLocked(False)
                                Dim llRtn As Boolean = False
                                lo.R_LockUnlockSub(R_eLockUnlock.Unlock, R_CloneCurrentData(), llRtn)
                            Catch ex As Exception

                                MsgBox("CONDUCTOR._SAVE - " & ex.Message)

                            End Try

                        End If
                    End If

                End If
            Else
                ' A child on a form without find-with-lock releases the header lock that _ADD,
                ' _EDIT or _DELETE took.
                If lo.R_FindWithLock = False Then
                    Try
                        lo.R_SetAlreadyLocked(False)
                        Dim llRtn As Boolean = False
                        Dim loState As Object = Nothing

                        If lo.R_ConductorHeader.R_GetCurrentData() IsNot Nothing Then
                            loState = lo.R_ConductorHeader.R_CloneCurrentData()
                        End If

                        lo.R_LockUnlockSub(R_eLockUnlock.Unlock, loState, llRtn)
                    Catch ex As Exception
                        MsgBox("CONDUCTOR._SAVE - " & ex.Message)
                    End Try
                End If
            End If
            lo = Nothing
            ' Back to normal mode, with the has-data group following the binding source Count,
            ' which is 1 after a successful save.
            _R_NotifyALL("save")


            If _oColGrid.Count > 0 Then

                For Each loGridView As R_RadGridView In _oColGrid
                    With loGridView
                        If .R_GridType = R_eGridType.Navigator Then
                            Dim loGridEntityConverted As Object = Nothing
                            loGridEntity = R_CloneCurrentData()
                            RaiseEvent R_ConvertToGridEntity(loGridEntity, loGridEntityConverted)
                            If loGridEntityConverted Is Nothing Then
                                ' When no conversion handler fills the row, the service result is
                                ' used as the grid row.
                                loGridEntityConverted = loEntity
                            End If

                            If loCurentMode = R_Conductor.e_Mode.AddMode Then
                                ' R_IsFromNavigator is set before Add so the grid can tell this
                                ' insertion apart from a user-added row.
                                .R_IsFromNavigator = True
                                DirectCast(.DataSource, BindingSource).Add(loGridEntityConverted)
                                ._RefreshPagingElement(True)
                            ElseIf loCurentMode = R_Conductor.e_Mode.EditMode Then
                                ' Edit mode copies values by property name into the grid's current
                                ' row, in the same way as _SetEntity.
                                Dim loGrid As Type = loGridEntityConverted.GetType()
                                Dim lcPropertyName As String = ""
                                Dim loDataSource As Object = DirectCast(.DataSource, BindingSource).Current
                                Dim loDataSourceType As Type = loDataSource.GetType()

                                For Each loPropData As PropertyInfo In loDataSourceType.GetProperties
                                    lcPropertyName = loPropData.Name.Trim()
                                    Dim loValue As Object = loGrid.GetProperty(lcPropertyName).GetValue(loGridEntityConverted, Nothing)
                                    loPropData.SetValue(loDataSource, loValue, Nothing)
                                Next
                                DirectCast(.DataSource, BindingSource).ResetCurrentItem()
                            End If

                        End If
                    End With
                Next
            End If

            loGridEntity = R_CloneCurrentData()
            RaiseEvent R_Display(loGridEntity, _eMode)
            _SetActivePredefined(False)
            _oForm.R_IsCRUDActive = False

            Try
                ' Exceptions from R_AfterSave are collected separately, so they do not reach the
                ' outer catch and reset the already-saved status.
                RaiseEvent R_AfterSave(loGridEntity, loCurentMode)
            Catch ex As Exception
                loEx.Add(ex)
            End Try

        Catch ex As Exception
            loEx.Add(ex)
            ' The outer failure path restores the status but not the entity, so edited values stay
            ' bound for another attempt.
            _R_NotifyALL(lcCurrentStatus)
            _oForm.R_IsCRUDActive = False
        End Try

        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If
    End Sub

    Friend Sub R_SetAccessButton(ByVal pcAccess As String) Implements R_IConductor.R_SetAccessButton
        ' A non-empty list turns on the access-button group, where only buttons named in the list
        ' become enabled. An empty or blank list disables the whole group.
        _ListAccessButton = pcAccess 'after set button access append -- then set access V use (--Disable Button)--
        If Not String.IsNullOrWhiteSpace(_ListAccessButton) Then
            _SetCol_ButtonAccess(True)
        Else
            _SetCol_ButtonAccess(False)
        End If
    End Sub


#End Region
#Region "Unlocking and other public method"

    ''' <summary>
    ''' Restores the form's lock after a failed or cancelled operation. With find-with-lock, it
    ''' relocks the header's record, its own when it is the header. Success marks the form locked
    ''' and resets header-tree access from R_Access, while a False result or an exception clears the
    ''' flag and makes the header tree view-only. Without find-with-lock, it releases the lock that
    ''' add, edit or delete took. Any error is shown on the form.
    ''' </summary>
    Private Sub _LockException()
        Dim loex As New R_Common.R_Exception

        Dim lo As R_FormBase = _oForm


        If lo.R_FindWithLock = True Then
            Try
                Dim llRtn As Boolean = False
                Dim loState As Object = Nothing

                If _lIsHeader = True Then
                    loState = R_CloneCurrentData()
                Else
                    If lo.R_ConductorHeader.R_GetCurrentData() IsNot Nothing Then
                        loState = lo.R_ConductorHeader.R_CloneCurrentData()
                    End If

                End If

                lo.R_LockUnlockSub(R_eLockUnlock.Lock, loState, llRtn)

                If llRtn = True Then
                    lo.R_SetAlreadyLocked(True)
                    lo.R_ConductorHeader.R_SetMeAndChildAccess(lo.R_Access)
                Else
                    Throw New System.Exception((R_ExternalException.R_GetClassError("EFC018", "", "", "")).ErrDescp)
                End If
            Catch ex As Exception
                lo.R_SetAlreadyLocked(False)
                lo.R_ConductorHeader.R_SetMeAndChildAccess("V")

                loex.Add(ex)

            End Try
        Else

            Try
                Dim llRtn As Boolean = False
                Dim loState As Object = Nothing
                lo.R_SetAlreadyLocked(False)
                If _lIsHeader = True Then
                    loState = R_CloneCurrentData()
                Else
                    If lo.R_ConductorHeader.R_GetCurrentData() IsNot Nothing Then
                        loState = lo.R_ConductorHeader.R_CloneCurrentData()
                    End If

                End If

                lo.R_LockUnlockSub(R_eLockUnlock.Unlock, loState, llRtn)
            Catch ex As Exception
                loex.Add(ex)
            End Try

        End If

        If loex.Haserror Then
            lo.R_DisplayException(loex)
        End If

        lo = Nothing
    End Sub
#End Region

#Region "Interface member and Function"
    ''' <summary>
    ''' Central state switch. It records the status, notifies the data controls first, sets the mode
    ''' and toggles the control groups by status, runs the Check* events in normal mode, then lets
    ''' the form notify its other conductors. Statuses are matched after LCase, but the data
    ''' controls receive the status as passed. An unknown status matches no case, so the mode and
    ''' the four groups keep their previous state.
    ''' </summary>
    Friend Sub _R_NotifyALL(Status As String)

        Dim loEx As New R_Common.R_Exception

        Try
            _sProcessStatus = Status
            Dim llNotEmpty As Boolean = False
            ' Data presence is Count > 0. For example, after _DELETE clears the binding, Count is
            ' 0, so the has-data group is disabled.
            If _oBindingSource IsNot Nothing AndAlso _oBindingSource.Count > 0 Then
                llNotEmpty = True
            End If
            If _oForm IsNot Nothing Then
                _oForm.SuspendLayout()

            End If

            ' Data controls are notified before the groups and the mode change, so the mode
            ' offered to R_OverwriteEnableDataControl comes from the status string, not from
            ' _eMode.
            _SetCol_UpdSav(Status, llNotEmpty)

            Select Case LCase(Status)
                Case "init"
                    _eMode = R_Conductor.e_Mode.NormalMode
                    _SetCol_Add(False)
                    _SetCol_Edit(False)
                    _SetCol_Other(True)
                    _SetCol_Hasdata(False)

                ' The edit group is not touched in add mode. Every normal-state status has already
                ' disabled it.
                Case "add"
                    _eMode = R_Conductor.e_Mode.AddMode
                    _SetCol_Add(True)
                    _SetCol_Other(False)
                    _SetCol_Hasdata(False)

                ' Likewise, the add group keeps the disabled state left by the previous normal
                ' status.
                Case "edit"
                    _eMode = R_Conductor.e_Mode.EditMode
                    _SetCol_Edit(True)
                    _SetCol_Other(False)
                    _SetCol_Hasdata(False)
                Case "remove"
                    _eMode = R_Conductor.e_Mode.NormalMode
                    _SetCol_Add(False)
                    _SetCol_Edit(False)
                    _SetCol_Other(True)
                    ' "remove", "save", "cancel" and "normal" share one rule: the has-data group
                    ' follows whether the binding source holds a row.
                    _SetCol_Hasdata(llNotEmpty)
                Case "save"
                    _eMode = R_Conductor.e_Mode.NormalMode
                    _SetCol_Add(False)
                    _SetCol_Edit(False)
                    _SetCol_Other(True)
                    _SetCol_Hasdata(llNotEmpty)
                Case "cancel"
                    _eMode = R_Conductor.e_Mode.NormalMode
                    _SetCol_Add(False)
                    _SetCol_Edit(False)
                    _SetCol_Other(True)
                    _SetCol_Hasdata(llNotEmpty)
                Case "normal"
                    _eMode = R_Conductor.e_Mode.NormalMode
                    _SetCol_Add(False)
                    _SetCol_Edit(False)
                    _SetCol_Other(True)
                    _SetCol_Hasdata(llNotEmpty)
            End Select

            If _eMode = R_Conductor.e_Mode.NormalMode Then
                ' Lets handlers withdraw add, edit, delete or find rights after the buttons were
                ' enabled for normal mode.
                _CheckCol_UpdSav()
            End If

            If Not _oForm Is Nothing AndAlso LCase(Status) <> "init" Then
                ' The form is told of every status change except "init", so the initial load does
                ' not cascade to the other conductors.
                CType(_oForm, R_IFormBase)._NotifyAllConductor(Me, Status)
            End If


            If _oForm IsNot Nothing Then
                _oForm.ResumeLayout()
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If
    End Sub

    ''' <summary>
    ''' Set Conductor mode directly for only usable by R_FormBase
    ''' </summary>
    ''' <param name="peMode"></param>
    ''' <remarks></remarks>
    Friend Sub R_SetMode(ByVal peMode As e_Mode)
        ' Changes only the mode. Unlike _R_NotifyALL, it leaves the controls, _sProcessStatus and
        ' the other conductors untouched.
        _eMode = peMode
    End Sub

    ''' <summary>
    ''' Loads a record by key. A header with find-with-lock first releases the lock on the old
    ''' record. R_ServiceGetRecord is raised, or skipped when a sender is given and the mode is
    ''' None. R_Display and, optionally, R_EvaluateEntity follow, each with its own clone. The
    ''' result is bound, "normal" is notified, and a header relocks the new record. Any exception
    ''' restores the earlier data and status and calls _LockException.
    ''' </summary>
    Private Sub _GetEntityInternal(ByVal poEntity As Object, ByVal plwithValidation As Boolean, Optional ByVal poSender As Object = Nothing)
        Dim loEx As New R_Common.R_Exception
        Dim loResultEntity As Object = Nothing
        Dim loGridEntity As Object = Nothing
        Dim lcCurrentStatus As String = ""

        ' Snapshot taken before the Try so the catch can restore it after any failure.
        Dim loOldCurrentData As Object = R_CloneCurrentData()

        Try
            lcCurrentStatus = _sProcessStatus
            ' Stored as the key so a later _EDIT or _DELETE re-reads the same record.
            _OldParameter = poEntity

            If _lIsHeader = True Then
                'DEFECT TICKET 3445
                Dim lo As R_FormBase = _oForm
                Try
                    If lo.R_FindWithLock = True AndAlso R_GetCurrentData() IsNot Nothing Then
                        lo.R_SetAlreadyLocked(False)
                        Dim llRtn As Boolean = False
                        lo.R_LockUnlockSub(R_eLockUnlock.Unlock, R_CloneCurrentData(), llRtn)
                    End If
                Catch ex As Exception
                    ' An unlock failure only shows a message, and loading continues.
                    MsgBox("_GetEntityInternal - " & ex.Message)
                End Try
                lo = Nothing
            End If


            loResultEntity = Nothing
            If poSender IsNot Nothing Then
                ' With a sender and mode None, nothing is raised and loResultEntity stays Nothing,
                ' so SetCurrentData below clears the binding instead of loading.
                If _eMode <> R_Conductor.e_Mode.None Then
                    RaiseEvent R_ServiceGetRecord(poEntity, loResultEntity)

                    If loResultEntity Is Nothing Then
                        If _DisableDataNotFound = False Then
                            loEx.Add(R_FrontEnd.R_ExternalException.R_GetClassError("EFC017", "", "", ""))
                        End If
                        _EmptyEntity()
                        Exit Try
                    End If

                    loGridEntity = R_Utility.Clone(loResultEntity)
                    RaiseEvent R_Display(loGridEntity, _eMode)
                    If plwithValidation = True Then
                        loGridEntity = R_Utility.Clone(loResultEntity)
                        ' R_EvaluateEntity gets its own clone, so changes made by a R_Display
                        ' handler to its argument do not reach it.
                        RaiseEvent R_EvaluateEntity(loGridEntity)
                    End If
                End If
            Else
                RaiseEvent R_ServiceGetRecord(poEntity, loResultEntity)

                If loResultEntity Is Nothing Then
                    If _DisableDataNotFound = False Then
                        loEx.Add(R_FrontEnd.R_ExternalException.R_GetClassError("EFC017", "", "", ""))
                    End If
                    _EmptyEntity()
                    Exit Try
                End If

                loGridEntity = R_Utility.Clone(loResultEntity)
                RaiseEvent R_Display(loGridEntity, _eMode)
                If plwithValidation = True Then
                    loGridEntity = R_Utility.Clone(loResultEntity)
                    RaiseEvent R_EvaluateEntity(loGridEntity)
                End If

            End If

            SetCurrentData(loResultEntity)
            _R_NotifyALL("normal")

            If _lIsHeader = True Then
                Dim lo As R_FormBase = _oForm

                Try
                    ' Relocks only if the previous status was "normal", compared ignoring case. A
                    ' load made while editing, when the status was "edit", takes no new lock.
                    If lo.R_FindWithLock = True AndAlso R_GetCurrentData() IsNot Nothing AndAlso lcCurrentStatus = "normal" Then
                        Dim llRtn As Boolean = False
                        lo.R_LockUnlockSub(R_eLockUnlock.Lock, R_CloneCurrentData(), llRtn)

                        If llRtn = True Then
                            lo.R_SetAlreadyLocked(True)
                            R_SetMeAndChildAccess(lo.R_Access)
                        Else
                            ' A False lock result is turned into an exception, so the catch below
                            ' clears AlreadyLocked and makes the tree view-only.
                            Throw New System.Exception((R_ExternalException.R_GetClassError("EFC018", "", "", "")).ErrDescp)
                        End If
                    End If
                Catch ex As Exception
                    loEx.Add(ex)
                    lo.R_SetAlreadyLocked(False)
                    R_SetMeAndChildAccess("V")
                End Try
                lo = Nothing
            End If

        Catch ex As Exception
            loEx.Add(ex)
            SetCurrentData(loOldCurrentData)
            _R_NotifyALL(lcCurrentStatus)
            _LockException()

        End Try

        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Applies one enabled state to a whole group, by control type. TextBox and MaskedTextBox
    ''' become read-only, R_PredefinedDock gets R_SetHasData, and batch-updating grids toggle
    ''' ReadOnly and their row permission flags. Other grids and other controls set Enabled.
    ''' R_RadButtons with R_IsAccess set follow the name list in _ListAccessButton, and all other
    ''' R_RadButtons follow the state. Members not listed are set late-bound, so a control without
    ''' that member throws, and the error is shown.
    ''' </summary>
    Private Sub _SetCol(status As Boolean, ByVal loColl As Collection)
        Dim loEx As New R_Common.R_Exception

        Try
            For Each lodataSource As Object In loColl
                If TypeOf (lodataSource) Is TextBox _
                    Or TypeOf (lodataSource) Is MaskedTextBox Then
                    lodataSource.ReadOnly = Not status

                ElseIf TypeOf (lodataSource) Is R_PredefinedDock Then
                    CType(lodataSource, R_PredefinedDock).R_SetHasData(status)

                ElseIf TypeOf (lodataSource) Is R_RadButton Then
                    If CType(lodataSource, R_RadButton).R_IsAccess = True Then
                        ' When enabling, an access button turns on only if listed. Enabled = Not
                        ' status then evaluates to False. Example: list "btnA,btnB" and status
                        ' True enable btnA and disable btnC.
                        If status Then
                            If Not String.IsNullOrWhiteSpace(_ListAccessButton) Then
                                ' Split does not trim, so "btnA, btnB" yields " btnB", which does
                                ' not match btnB. The name comparison ignores case under Option
                                ' Compare Text.
                                Dim lofilter As String =
                                    (From LoFontrol As String In _ListAccessButton.Split(",")
                                     Where LoFontrol = CType(lodataSource, R_RadButton).Name).FirstOrDefault
                                If Not String.IsNullOrEmpty(lofilter) Then
                                    CType(lodataSource, R_RadButton).Enabled = status
                                Else
                                    CType(lodataSource, R_RadButton).Enabled = Not status
                                End If
                            Else
                                CType(lodataSource, R_RadButton).Enabled = Not status

                            End If
                        Else
                            CType(lodataSource, R_RadButton).Enabled = status
                        End If

                    Else
                        CType(lodataSource, R_RadButton).Enabled = status
                    End If

                ElseIf TypeOf (lodataSource) Is R_RadGridView Then

                    Dim lo As R_RadGridView = CType(lodataSource, R_RadGridView)

                    If lo.R_GridType = R_eGridType.BatchUpdating Then
                        ' Batch-updating grids stay enabled for scrolling. Only editing is blocked
                        ' through ReadOnly and the three row permission flags.
                        lo.ReadOnly = Not status
                        lo._lAccessAllowAddNewRow = status
                        lo._lAccessAllowEditRow = status
                        lo._lAccessAllowDeleteRow = status
                    Else
                        lo.Enabled = status
                    End If
                    lo = Nothing
                Else
                    lodataSource.Enabled = status
                End If
            Next
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If

    End Sub

    ''' <summary>
    ''' Each _SetCol_* toggles its group and then raises the matching R_Set* event, so the host can
    ''' adjust controls that are not registered.
    ''' </summary>
    <Browsable(False)>
    Private Sub _SetCol_Add(status As Boolean) Implements R_IEnableConductorControl._SetCol_Add
        _SetCol(status, _oColEnableAdd)
        RaiseEvent R_SetAdd(status)
    End Sub

    <Browsable(False)>
    Private Sub _SetCol_Edit(status As Boolean) Implements R_IEnableConductorControl._SetCol_Edit
        _SetCol(status, _oColEnableEdit)
        RaiseEvent R_SetEdit(status)
    End Sub

    <Browsable(False)>
    Private Sub _SetCol_Hasdata(status As Boolean) Implements R_IEnableConductorControl._SetCol_Hasdata
        _SetCol(status, _oColEnableHasData)
        RaiseEvent R_SetHasData(status)
    End Sub

    <Browsable(False)>
    Private Sub _SetCol_Other(status As Boolean) Implements R_IEnableConductorControl._SetCol_Other
        _SetCol(status, _oColEnableOther)
        RaiseEvent R_SetOther(status)
    End Sub

    ''' <summary>
    ''' Each data control receives the status and the data flag through a late-bound NotifyStatus.
    ''' After that, R_OverwriteEnableDataControl gets a chance to override its Enabled state.
    ''' </summary>
    <Browsable(False)>
    Private Sub _SetCol_UpdSav(Status As String, NotEmpty As Boolean)
        Dim loEx As New R_Common.R_Exception

        Try
            For Each lodataSource As Object In _oColDataControl
                lodataSource.NotifyStatus(Status, NotEmpty)
                _OverwriteSetCol_UpdSav(lodataSource, Status)
            Next
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If

    End Sub

    ''' <summary>
    ''' Maps the status to a mode for the override event. An unrecognized status leaves lmode at its
    ''' default 0, which is NormalMode.
    ''' </summary>
    <Browsable(False)>
    Private Sub _OverwriteSetCol_UpdSav(poControl As Object, pcStatus As String)
        Dim loEx As New R_Common.R_Exception
        Dim lmode As R_FrontEnd.R_Conductor.e_Mode

        Try
            Select Case LCase(pcStatus)
                Case "init"
                    lmode = R_Conductor.e_Mode.NormalMode
                Case "add"
                    lmode = R_Conductor.e_Mode.AddMode
                Case "edit"
                    lmode = R_Conductor.e_Mode.EditMode
                Case "remove"
                    lmode = R_Conductor.e_Mode.NormalMode
                Case "save"
                    lmode = R_Conductor.e_Mode.NormalMode
                Case "cancel"
                    lmode = R_Conductor.e_Mode.NormalMode
                Case "normal"
                    lmode = R_Conductor.e_Mode.NormalMode
            End Select

            ' The control's Enabled value after NotifyStatus is the default offered to the
            ' handler. Name and Enabled are accessed late-bound.
            Dim llEnabled As Boolean = poControl.Enabled
            RaiseEvent R_OverwriteEnableDataControl(poControl.Name, lmode, llEnabled)
            poControl.Enabled = llEnabled

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If
    End Sub

    ''' <summary>
    ''' Only buttons still enabled are put to their check event. A False result disables the button,
    ''' and the final state of add, edit and delete is remembered for SetOldState. Types are matched
    ''' exactly, so a subclass of R_Add falls to Case Else. Each item must be a RadButton or the
    ''' cast throws. llValid is reset to True for every button.
    ''' </summary>
    <Browsable(False)>
    Private Sub _CheckCol_UpdSav()
        If _eMode <> R_Conductor.e_Mode.NormalMode Then
            Exit Sub
        End If

        For Each loControl As Object In _oColDataControl
            Dim llValid As Boolean = True
            Dim lbutton As Telerik.WinControls.UI.RadButton = CType(loControl, Telerik.WinControls.UI.RadButton)
            ' Find results are not remembered, so SetOldState leaves the find button as it is.
            Select Case lbutton.GetType
                Case GetType(R_Add)
                    If lbutton.Enabled = True Then
                        RaiseEvent R_CheckAdd(llValid)
                        If llValid = False Then
                            lbutton.Enabled = False
                        End If
                    End If
                    _CanAdd = lbutton.Enabled
                Case GetType(R_Edit)
                    If lbutton.Enabled = True Then
                        RaiseEvent R_CheckEdit(R_CloneCurrentData(), llValid)
                        If llValid = False Then
                            lbutton.Enabled = False
                        End If
                    End If
                    _CanEdit = lbutton.Enabled
                Case GetType(R_Delete)
                    If lbutton.Enabled = True Then
                        RaiseEvent R_CheckDelete(R_CloneCurrentData(), llValid)
                        If llValid = False Then
                            lbutton.Enabled = False
                        End If
                    End If
                    _CanDelete = lbutton.Enabled
                Case GetType(R_Find)
                    If lbutton.Enabled = True Then
                        RaiseEvent R_CheckFind(llValid)
                        If llValid = False Then
                            lbutton.Enabled = False
                        End If

                    End If
                Case Else
                    lbutton = Nothing
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Used when a record is not found. It leaves the conductor in normal mode with the has-data
    ''' group off.
    ''' </summary>
    Private Sub _EmptyEntity()
        SetCurrentData(Nothing)
        _R_NotifyALL("normal")
    End Sub

    ''' <summary>
    ''' Marks the active document window of the dock template as active during CRUD and inactive
    ''' afterwards. Any exception is ignored, including a dock parent that is not a TemplateProgram,
    ''' so this never blocks a CRUD step.
    ''' </summary>
    Private Sub _SetActivePredefined(plEnable As Boolean) Implements R_IConductor._SetActivePredefined
        Try
            If _oForm.R_DockParent IsNot Nothing Then
                With CType(_oForm.R_DockParent, TemplateProgram).RadDockTemplate
                    CType(.ActiveWindow, R_DocumentWindow).R_IsActive = plEnable
                End With
            End If
        Catch ex As Exception

        End Try
    End Sub


    Private Sub _SetAddGUID()
        ' Reset on every add, so a value from a previous add never reaches _SAVE when auto
        ' increment is off.
        _cAutoIncrementKeyGUID = ""

        If _lAutoIncrement = True Then
            ' Format "N" gives 32 hexadecimal digits without hyphens or braces.
            _cAutoIncrementKeyGUID = System.Guid.NewGuid().ToString("N")
        End If

    End Sub

    ''' <summary>
    ''' Returns R_Utility.Clone of the current item, or Nothing when the binding source holds no
    ''' rows.
    ''' </summary>
    Private Function R_CloneCurrentData() As Object Implements R_IConductor.R_CloneCurrentData
        Dim loEntity As Object = Nothing
        If _oBindingSource.Count > 0 Then
            loEntity = R_Utility.Clone(_oBindingSource.Current)
        End If

        Return loEntity
    End Function

    ''' <summary>
    ''' Returns the bound object itself, not a clone. Callers mostly use it to test whether a record
    ''' is present.
    ''' </summary>
    Private Function R_GetCurrentData() As Object Implements R_IConductor.R_GetCurrentData
        Dim loEntity As Object = Nothing
        If _oBindingSource.Count > 0 Then
            loEntity = _oBindingSource.Current
        End If
        Return loEntity
    End Function

    ''' <summary>
    ''' Set Old parameter for get Entity based on current Data
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetOldParameter(Optional poParameter As Object = Nothing)

        ' With no key yet, the current row of a navigator grid is used, and with several navigator
        ' grids the last one wins. Without grids, the current data is used. Once a key exists,
        ' only a navigator grid refreshes it. A passed parameter overrides both, as _SAVE does
        ' with the saved entity.
        If _OldParameter Is Nothing Then
            If _oColGrid.Count > 0 Then

                For Each lo As R_RadGridView In _oColGrid
                    With lo
                        If .R_GridType = R_eGridType.Navigator Then
                            _OldParameter = DirectCast(.DataSource, BindingSource).Current
                        End If


                    End With
                Next
            Else
                _OldParameter = R_CloneCurrentData()
            End If

        Else

            If _oColGrid.Count > 0 Then

                For Each lo As R_RadGridView In _oColGrid
                    With lo
                        If .R_GridType = R_eGridType.Navigator Then
                            _OldParameter = DirectCast(.DataSource, BindingSource).Current
                        End If
                    End With
                Next
            End If

        End If

        If Not poParameter Is Nothing Then
            _OldParameter = poParameter
        End If

    End Sub

    ''' <summary>
    ''' Reapplies the add, edit and delete enabled states recorded by the last _CheckCol_UpdSav, and
    ''' leaves other buttons unchanged.
    ''' </summary>
    Friend Sub SetOldState()
        For Each loControl As Object In _oColDataControl

            Dim lbutton As Telerik.WinControls.UI.RadButton = CType(loControl, Telerik.WinControls.UI.RadButton)

            ' Exact type match, as in _CheckCol_UpdSav, so only R_Add, R_Edit and R_Delete
            ' themselves are restored.
            Select Case lbutton.GetType

                Case GetType(R_Add)
                    lbutton.Enabled = _CanAdd

                Case GetType(R_Edit)
                    lbutton.Enabled = _CanEdit


                Case GetType(R_Delete)
                    lbutton.Enabled = _CanDelete

            End Select
            lbutton = Nothing
        Next
    End Sub

    ''' <summary>
    ''' Nothing empties the list. Any other value replaces the DataSource, and a single non-list
    ''' object becomes the one item of the binding source's list.
    ''' </summary>
    Private Sub SetCurrentData(loEntity As Object)
        If loEntity Is Nothing Then
            _oBindingSource.Clear()
        Else
            _oBindingSource.DataSource = loEntity
        End If
    End Sub

    <Browsable(False)>
    Public Sub CollectButtonAccess(ByVal poControl As Object)
        Dim loEx As New R_Exception()

        Try
            ' Appended without a key, so the same control can be registered more than once.
            _oColButtonAccess.Add(poControl)
        Catch ex As Exception
            loEx.Add(ex)
        End Try
        If loEx.Haserror Then
            _oForm.R_DisplayException(loEx)
        End If

    End Sub

    <Browsable(False)>
    Private Sub _SetCol_ButtonAccess(ByVal status As Boolean)
        ' Uses the same per-type rules as the other groups, so access-controlled buttons here also
        ' follow the name list.
        _SetCol(status, _oColButtonAccess)
    End Sub

    Public Enum e_Mode As Integer
        ''' <summary>
        ''' -1 keeps the state before initialization apart from NormalMode, which is 0 and also the
        ''' default Integer value.
        ''' </summary>
        None = -1
        NormalMode = 0
        AddMode = 1
        EditMode = 2
    End Enum

End Class
