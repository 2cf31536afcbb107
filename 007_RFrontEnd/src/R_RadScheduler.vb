' A Telerik scheduler that opens in month view and can be linked to one conductor source, either
' an R_Conductor or an R_ConductorGrid but not both, passing itself to that source's Collect
' methods. Each R_Enable setter needs a source already assigned; otherwise it shows a warning and
' keeps the old flag, so the source must be set before any flag. ADD and EDIT exclude OTHER and
' the reverse, judged by the flags stored at that moment. A True flag calls the matching Collect
' method and then CollectButton on the source, while False only clears the field.
Imports System.ComponentModel
Imports Telerik.WinControls
Imports Telerik.WinControls.UI

Public Class R_RadScheduler
    Inherits RadScheduler
    Implements R_IEnableConductor

    ''' <summary>
    ''' The source setters let at most one of these be held; to switch sources, assign Nothing to
    ''' the one held before setting the other.
    ''' </summary>
    Private _Conductor As R_Conductor
    Private _ConductorGrid As R_ConductorGrid

    ''' <summary>
    ''' Flag fields change only through the R_Enable setters, which refuse every assignment while no
    ''' source is held.
    ''' </summary>
    Private _ADD As Boolean = False
    Private _EDIT As Boolean = False
    Private _OTHER As Boolean = False
    Private _HASDATA As Boolean = False

    <Category("Sollania Conductor Source")>
    Public Property R_ConductorGridSource() As R_ConductorGrid Implements R_IEnableConductor.R_ConductorGridSource
        Set(ByVal value As R_ConductorGrid)
            ' Only one source may be held. While a conductor is set, the grid value is dropped,
            ' and the warning shows when a grid source is being assigned.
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
            ' While a grid source is held the conductor value is ignored, and assigning Nothing in
            ' that state is dropped without a warning.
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
            ' Typed As Object so CollectADD and CollectButton bind late, at run time, against
            ' whichever source is held; _Conductor is chosen when it is set.
            Dim loVSR_Conductor As Object = Nothing
            If (_Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing) Then
                If _Conductor IsNot Nothing Then
                    loVSR_Conductor = _Conductor
                Else
                    loVSR_Conductor = _ConductorGrid
                End If

                If loVSR_Conductor IsNot Nothing Then
                    ' The OTHER test does not look at value, so while OTHER is True even assigning
                    ' False is refused with the warning.
                    If Me.R_EnableOTHER = False Then
                        _ADD = value

                        If _ADD = True Then
                            ' Example: conductor set, OTHER False, assign True: _ADD becomes True,
                            ' then CollectADD(Me) and CollectButton(Me) run in that order;
                            ' assigning True again repeats both calls. Assigning False calls
                            ' nothing.
                            loVSR_Conductor.CollectADD(Me)
                            loVSR_Conductor.CollectButton(Me)
                        End If
                    Else
                        MsgBox("You cannot set EnableADD Value as [TRUE] if you already set EnableOTHER property", MsgBoxStyle.Exclamation, "Warning")
                    End If
                End If
            Else
                ' Only a message box: nothing is thrown, and the flag keeps its previous value.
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
                    ' Same guard as ADD: any assignment is refused while OTHER is True.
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

                    ' HASDATA has no exclusion rule; a source alone is enough for any value to be
                    ' stored.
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
                    ' Stores only when ADD and EDIT are both False, so through these setters OTHER
                    ' and the ADD/EDIT pair are never True together.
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
    ''' Theming finds controls by ThemeClassName, so reporting the base RadScheduler name gives this
    ''' subclass the base control's themes; an assigned value goes to the base but is never returned
    ''' here.
    ''' </summary>
    Public Overrides Property ThemeClassName As String
        Get
            Return GetType(RadScheduler).FullName
        End Get
        Set(value As String)
            MyBase.ThemeClassName = value
        End Set
    End Property

    ''' <summary>
    ''' Shadows, not Overrides, so this attribute applies when the control is seen as
    ''' R_RadScheduler; DefaultValue(Month) matches the constructor, so the designer writes the view
    ''' only when it differs.
    ''' </summary>
    <System.ComponentModel.DefaultValue(SchedulerViewType.Month)>
    Public Shadows Property ActiveViewType() As SchedulerViewType
        Get
            Return MyBase.ActiveViewType
        End Get
        Set(value As SchedulerViewType)
            MyBase.ActiveViewType = value
        End Set
    End Property

    ''' <summary>
    ''' Browsable(False) hides it from the property grid; it just reads the base value.
    ''' </summary>
    <Browsable(False)>
    Public Shadows ReadOnly Property ActiveView() As SchedulerView
        Get
            Return MyBase.ActiveView
        End Get
    End Property

    ''' <summary>
    ''' Sets month view through the shadowing property, so a new control starts in the state the
    ''' DefaultValue above declares.
    ''' </summary>
    Public Sub New()
        ActiveViewType = SchedulerViewType.Month
    End Sub
End Class
