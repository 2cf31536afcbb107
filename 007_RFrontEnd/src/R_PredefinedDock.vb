' Holds the settings of a predefined dock component and connects a host form to the handlers of
' its events. At most one conductor source is bound, either an R_Conductor or an R_ConductorGrid,
' because each setter refuses a value while the other source is set. Turning on R_EnableHASDATA
' then registers this component with that source through CollectHASDATA. At run time,
' R_GetInstance lets a handler supply the target form, and R_GetParameterAndAccess collects a
' parameter and an access string through two events. R_SetFormParent and R_SetHasData store state
' that the Friend read-only properties return.
Imports System.ComponentModel

Public Class R_PredefinedDock
    Inherits System.ComponentModel.Component

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    Private _DockIndex As Integer = 0
    Private _HeaderTitle As String = ""
    Private _CopyAccess As Boolean = False
    Private _formParent As R_FormBase = Nothing
    Public _Conductor As R_Conductor
    Public _ConductorGrid As R_ConductorGrid
    ''' <summary>
    ''' _HASDATA backs the R_EnableHASDATA property, while _EnableHasData is a separate run-time
    ''' flag that defaults to True and is changed only by R_SetHasData.
    ''' </summary>
    Private _HASDATA As Boolean = False
    Private _EnableHasData As Boolean = True
    Private _DocumentWindow As R_DocumentWindow = Nothing
    Private _Enable As Boolean = True

    ''' <summary>
    ''' All three events pass their argument ByRef, so a handler can assign a value that the raising
    ''' method then sees.
    ''' </summary>
    Public Event R_InstantiateDock(ByRef poTargetForm As R_FormBase)
    Public Event R_AccessPredefined(ByRef pcAccessPredefined As String)
    Public Event R_PassParameter(ByRef poParameter As Object)

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        ' Calling the parameterless constructor first creates the components container before this
        ' instance is added to the designer's container.
        MyClass.New()

        If (container IsNot Nothing) Then
            container.Add(Me)
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Owned components are released only on explicit disposal, and the base Dispose in
            ' Finally still runs if that release throws.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

    <Browsable(False)>
    Friend ReadOnly Property R_HasData As Boolean
        Get
            ' Returns the flag stored by R_SetHasData, not the R_EnableHASDATA value.
            Return _EnableHasData
        End Get
    End Property

    <Browsable(False)>
    Friend ReadOnly Property R_FormParent As R_FormBase
        Get
            Return _formParent
        End Get
    End Property

    <Category("Sollania Conductor Source")>
    Public Property R_ConductorSource() As R_Conductor
        Get
            Return _Conductor
        End Get
        Set(value As R_Conductor)
            ' A conductor is stored only while no grid source is set; otherwise the value is
            ' discarded, with a warning shown only when it is non-null.
            If _ConductorGrid Is Nothing Then
                _Conductor = value

            Else
                If value IsNot Nothing Then
                    MsgBox("Cannot set Conductor Source if Conductor Grid Source is set", MsgBoxStyle.Exclamation, "Warning")
                End If

            End If

        End Set
    End Property

    <Category("Sollania Conductor Source")>
    Public Property R_ConductorGridSource() As R_ConductorGrid
        Get
            Return _ConductorGrid
        End Get
        Set(value As R_ConductorGrid)
            ' Mirrors the R_ConductorSource setter: a grid is stored only while no plain conductor
            ' is set.
            If _Conductor Is Nothing Then
                _ConductorGrid = value
            Else
                If value IsNot Nothing Then
                    MsgBox("Cannot set Conductor Grid Source if Conductor Source is set", MsgBoxStyle.Exclamation, "Warning")
                End If
            End If
        End Set
    End Property

    <DefaultValue(False)>
    <Category("Sollania FrontEnd Library")>
    Public Property R_EnableHASDATA() As Boolean
        Get
            Return _HASDATA
        End Get
        Set(value As Boolean)
            ' loTmp is typed Object, so CollectHASDATA is late-bound and works for either
            ' conductor type; the plain conductor wins if both fields are set.
            Dim loTmp As Object = Nothing
            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    loTmp = _Conductor
                Else
                    loTmp = _ConductorGrid
                End If
                If loTmp IsNot Nothing Then
                    _HASDATA = value
                    ' Only enabling registers this component; setting False just clears the flag
                    ' without telling the conductor.
                    If _HASDATA = True Then
                        loTmp.CollectHASDATA(Me)
                    End If
                End If
            Else
                ' With no conductor source the flag keeps its previous value.
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
    End Property

    <Category("Sollania FrontEnd Library"), DefaultValue(False), Description("If set to true, access will be copied (Predefined Header). If set to false, access will be set accordingly (Predefined Detail)")>
    Public Property R_CopyAccess() As Boolean
        Get
            Return _CopyAccess
        End Get
        Set(value As Boolean)
            _CopyAccess = value
        End Set
    End Property

    <Category("Sollania FrontEnd Library"), Description("Title for predefined dock")>
    Public Property R_HeaderTitle As String
        Get
            Return _HeaderTitle
        End Get
        Set(value As String)
            _HeaderTitle = value
        End Set
    End Property

    <Category("Sollania FrontEnd Library"), Description("Index for predefined dock")>
    Public Property R_DockIndex As Integer
        Get
            Return _DockIndex
        End Get
        Set(value As Integer)
            _DockIndex = value
        End Set
    End Property

    <Category("Sollania FrontEnd Library"), Description("Index for predefined dock"), Browsable(False)>
    Public Property R_DocumentWindow As R_DocumentWindow
        Get
            Return _DocumentWindow
        End Get
        Set(value As R_DocumentWindow)
            _DocumentWindow = value
        End Set
    End Property

    ''' <summary>
    ''' The parameter event is raised before the access event, and both values come back through
    ''' ByRef to the caller.
    ''' </summary>
    Friend Sub R_GetParameterAndAccess(ByRef poParameter As Object, ByRef pcAccessPredefined As String)
        RaiseEvent R_PassParameter(poParameter)
        RaiseEvent R_AccessPredefined(pcAccessPredefined)
    End Sub

    Public Sub R_GetInstance(ByRef poTargetForm As R_FormBase)
        Try
            ' If no handler assigns a form, poTargetForm comes back as it was passed in.
            RaiseEvent R_InstantiateDock(poTargetForm)
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    Public Sub R_SetFormParent(ByVal poForm As R_FormBase)
        _formParent = poForm
    End Sub

    Friend Sub R_SetHasData(ByVal poHasData As Boolean)
        _EnableHasData = poHasData
    End Sub

    <Category("Sollania FrontEnd Library"), DefaultValue(True), Browsable(False)>
    Public Property R_Enable As Boolean
        Get
            Return _Enable
        End Get
        Set(value As Boolean)
            _Enable = value
        End Set
    End Property
End Class
