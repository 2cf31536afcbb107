' A Telerik scheduler navigator that can be linked to a single conductor source, an R_Conductor or
' an R_ConductorGrid, and hands itself to that source's Collect methods when its add, edit, other
' or has-data flags are switched on. Every R_Enable setter needs a source already assigned,
' otherwise it warns and keeps the old value, so in designer code the source assignment must run
' first. ADD and EDIT cannot be stored while OTHER is True, nor OTHER while either is True. True
' triggers the matching Collect call followed by CollectButton; False only clears the field.
Imports System.ComponentModel
Imports Telerik.WinControls
Imports Telerik.WinControls.UI

Public Class R_RadSchedulerNavigator
    Inherits RadSchedulerNavigator
    Implements R_IEnableConductor

    ''' <summary>
    ''' Only one of these is held through the source setters; to swap, assign Nothing to the current
    ''' one first.
    ''' </summary>
    Private _Conductor As R_Conductor
    Private _ConductorGrid As R_ConductorGrid

    Private _ADD As Boolean = False
    Private _EDIT As Boolean = False
    Private _OTHER As Boolean = False
    Private _HASDATA As Boolean = False

    <Category("Sollania Conductor Source")>
    Public Property R_ConductorGridSource() As R_ConductorGrid Implements R_IEnableConductor.R_ConductorGridSource
        Set(ByVal value As R_ConductorGrid)
            ' Only one source is kept. While a conductor is held, a grid value is discarded; the
            ' warning shows when a grid source is being assigned.
            If _Conductor Is Nothing Then
                _ConductorGrid = value
            Else
                If Not value Is Nothing Then
                    MsgBox("Cannot set Conductor Grid Source if Conductor Source is set", MsgBoxStyle.Exclamation, "Warning")
                End If
            End If
        End Set
        Get
            Return _ConductorGrid
        End Get
    End Property
    <Category("Sollania Conductor Source")>
    Public Property R_ConductorSource() As R_Conductor Implements R_IEnableConductor.R_ConductorSource
        Set(ByVal value As R_Conductor)
            ' Refused while a grid source is held; assigning Nothing in that state is skipped
            ' without a warning.
            If _ConductorGrid Is Nothing Then
                _Conductor = value
            Else
                If Not value Is Nothing Then
                    MsgBox("Cannot set Conductor Source if Conductor Grid Source is set", MsgBoxStyle.Exclamation, "Warning")
                End If
            End If
        End Set
        Get
            Return _Conductor
        End Get
    End Property

    <Category("Sollania FrontEnd Library")>
    <DefaultValue(False)>
    Public Property R_EnableADD() As Boolean Implements R_IEnableConductor.R_EnableADD
        Set(ByVal value As Boolean)
            ' Object typing makes CollectADD and CollectButton bind late against whichever source
            ' is held, with _Conductor taking precedence.
            Dim loVSR_Conductor As Object = Nothing
            If (_Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing) Then
                If _Conductor IsNot Nothing Then
                    loVSR_Conductor = _Conductor
                Else
                    loVSR_Conductor = _ConductorGrid
                End If

                If loVSR_Conductor IsNot Nothing Then
                    ' Checked before value is considered, so with OTHER True even False is refused
                    ' and the warning shows.
                    If Me.R_EnableOTHER = False Then
                        _ADD = value

                        If _ADD = True Then
                            ' Example: conductor set, OTHER False, assign True: _ADD becomes True,
                            ' then CollectADD(Me) and CollectButton(Me) run; a second True makes
                            ' both calls again.
                            loVSR_Conductor.CollectADD(Me)
                            loVSR_Conductor.CollectButton(Me)
                        End If
                    Else
                        MsgBox("You cannot set EnableADD Value as [TRUE] if you already set EnableOTHER property", MsgBoxStyle.Exclamation, "Warning")
                    End If
                End If
            Else
                ' A message box only; nothing is thrown and _ADD stays as it was.
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
        Get
            Return _ADD
        End Get
    End Property
    <Category("Sollania FrontEnd Library")>
    <DefaultValue(False)>
    Public Property R_EnableEDIT() As Boolean Implements R_IEnableConductor.R_EnableEDIT
        Set(ByVal value As Boolean)
            Dim loVSR_Conductor As Object = Nothing

            If (_Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing) Then
                If _Conductor IsNot Nothing Then
                    loVSR_Conductor = _Conductor
                Else
                    loVSR_Conductor = _ConductorGrid
                End If

                If loVSR_Conductor IsNot Nothing Then
                    ' Any assignment to EDIT is refused while OTHER is True, whatever the value.
                    If Me.R_EnableOTHER = False Then
                        _EDIT = value

                        If _EDIT = True Then
                            loVSR_Conductor.CollectEDIT(Me)
                            loVSR_Conductor.CollectButton(Me)
                        End If
                    Else
                        MsgBox("You cannot set EnableEDIT Value as [TRUE] if you already set EnableOTHER property", MsgBoxStyle.Exclamation, "Warning")
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
        Get
            Return _EDIT
        End Get
    End Property
    <Category("Sollania FrontEnd Library")>
    <DefaultValue(False)>
    Public Property R_EnableHASDATA() As Boolean Implements R_IEnableConductor.R_EnableHASDATA
        Set(ByVal value As Boolean)
            Dim loVSR_Conductor As Object = Nothing

            If (_Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing) Then
                If _Conductor IsNot Nothing Then
                    loVSR_Conductor = _Conductor
                Else
                    loVSR_Conductor = _ConductorGrid
                End If

                If loVSR_Conductor IsNot Nothing Then

                    ' No exclusion applies here; with a source present any value is stored, and
                    ' only True is reported to the source.
                    _HASDATA = value

                    If _HASDATA = True Then
                        loVSR_Conductor.CollectHASDATA(Me)
                        loVSR_Conductor.CollectButton(Me)
                    End If

                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
        Get
            Return _HASDATA
        End Get
    End Property
    <Category("Sollania FrontEnd Library")>
    <DefaultValue(False)>
    Public Property R_EnableOTHER() As Boolean Implements R_IEnableConductor.R_EnableOTHER
        Set(ByVal value As Boolean)
            Dim loVSR_Conductor As Object = Nothing

            If (_Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing) Then

                If _Conductor IsNot Nothing Then
                    loVSR_Conductor = _Conductor
                Else
                    loVSR_Conductor = _ConductorGrid
                End If

                If loVSR_Conductor IsNot Nothing Then
                    ' Both ADD and EDIT must be False for OTHER to be stored, keeping the two
                    ' groups from being True together.
                    If R_EnableADD = False And R_EnableEDIT = False Then
                        _OTHER = value
                        If _OTHER = True Then
                            loVSR_Conductor.CollectOTHER(Me)
                            loVSR_Conductor.CollectButton(Me)
                        End If
                    Else
                        MsgBox("You cannot set EnableOTHER Value as [TRUE] if you already set EnableADD or EnableEDIT", MsgBoxStyle.Exclamation, "Warning")
                    End If
                End If

            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If

        End Set
        Get
            Return _OTHER
        End Get
    End Property

    ''' <summary>
    ''' Reporting the base RadSchedulerNavigator name lets theme lookup by ThemeClassName give this
    ''' subclass the base control's theme; the setter still forwards to the base.
    ''' </summary>
    Public Overrides Property ThemeClassName As String
        Get
            Return GetType(RadSchedulerNavigator).FullName
        End Get
        Set(value As String)
            MyBase.ThemeClassName = value
        End Set
    End Property

End Class
