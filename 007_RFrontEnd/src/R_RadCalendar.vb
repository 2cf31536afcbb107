' Extends the Telerik RadCalendar so that a form's conductor, an R_Conductor or an R_ConductorGrid
' but not both, can register it for the ADD, EDIT, OTHER and HASDATA modes. Each flag setter picks
' whichever source is assigned and makes a late-bound Collect call for that mode when the flag
' turns True, and it refuses changes with a warning while no source is set. Unlike the button,
' only the mode-specific Collect call is made, and there is no initialization step, text
' translation or inquiry registration.
Imports System.ComponentModel
Imports Telerik.WinControls.UI
<ToolboxBitmap(GetType(RadCalendar))>
Public Class R_RadCalendar
    Inherits RadCalendar
    Implements R_IEnableConductor

#Region "R_Conductor"
    '------------ Part R_Conductor ---------------
    Public _ConductorGrid As R_ConductorGrid
    ''' <summary>
    ''' These public fields back the source properties. The property setters keep at most one of
    ''' them non-null, and the flag setters check _Conductor first.
    ''' </summary>
    Public _Conductor As R_Conductor
    ''' <summary>
    ''' ADD and EDIT exclude OTHER and OTHER excludes them, while HASDATA combines with any flag.
    ''' </summary>
    Private _ADD As Boolean = False
    Private _EDIT As Boolean = False
    Private _OTHER As Boolean = False
    Private _HASDATA As Boolean = False

    <Category("Sollania Conductor Source")>
    Public Property R_ConductorSource As R_Conductor Implements R_IEnableConductor.R_ConductorSource
        Get
            Return _Conductor
        End Get
        Set(value As R_Conductor)
            ' While a grid source exists, a non-null value is refused with a warning, and Nothing
            ' is ignored.
            If _ConductorGrid Is Nothing Then
                _Conductor = value
            Else
                If Not (value Is Nothing) Then
                    MsgBox("Cannot set Conductor Source if Conductor Grid Source is set", MsgBoxStyle.Exclamation, "Warning")
                End If
            End If
        End Set
    End Property

    <Category("Sollania Conductor Source")>
    Public Property R_ConductorGridSource As R_ConductorGrid Implements R_IEnableConductor.R_ConductorGridSource
        Get
            Return _ConductorGrid
        End Get
        Set(value As R_ConductorGrid)
            ' A value, including Nothing, is accepted only while no conductor source is set.
            If _Conductor Is Nothing Then
                _ConductorGrid = value
            Else
                If Not (value Is Nothing) Then
                    MsgBox("Cannot set Conductor Grid Source if Conductor Source is set", MsgBoxStyle.Exclamation, "Warning")
                End If
            End If
        End Set
    End Property

    <Category("Sollania FrontEnd Library"), DefaultValue(False)>
    Public Property R_EnableADD As Boolean Implements R_IEnableConductor.R_EnableADD
        Get
            Return _ADD
        End Get
        Set(value As Boolean)
            ' Declaring this as Object makes CollectADD late-bound, so the call is resolved at run
            ' time against whichever conductor type was chosen.
            Dim lcls_Temp As Object = Nothing

            ' With no source, the value is discarded after a warning, so the source has to be
            ' assigned first.
            If (_Conductor IsNot Nothing) OrElse (_ConductorGrid IsNot Nothing) Then

                If _Conductor IsNot Nothing Then
                    lcls_Temp = _Conductor
                Else
                    lcls_Temp = _ConductorGrid
                End If

                If lcls_Temp IsNot Nothing Then
                    ' While OTHER is on, even False is refused. Otherwise, setting False just
                    ' clears the flag without telling the conductor.
                    If Not R_EnableOTHER Then
                        _ADD = value

                        If _ADD = True Then
                            lcls_Temp.CollectADD(Me)
                        End If
                    Else
                        MsgBox("You cannot set EnableADD Value as [TRUE] if you already set EnableOTHER property", MsgBoxStyle.Exclamation, "Warning")
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
    End Property

    <Category("Sollania FrontEnd Library"), DefaultValue(False)>
    Public Property R_EnableEDIT As Boolean Implements R_IEnableConductor.R_EnableEDIT
        Get
            Return _EDIT
        End Get
        Set(value As Boolean)
            Dim lcls_Temp As Object = Nothing

            If (_Conductor IsNot Nothing) OrElse (_ConductorGrid IsNot Nothing) Then

                If _Conductor IsNot Nothing Then
                    lcls_Temp = _Conductor
                Else
                    lcls_Temp = _ConductorGrid
                End If

                If lcls_Temp IsNot Nothing Then
                    ' This follows the same rules as R_EnableADD but registers through
                    ' CollectEDIT.
                    If Not R_EnableOTHER Then
                        _EDIT = value

                        If _EDIT = True Then
                            lcls_Temp.CollectEDIT(Me)
                        End If
                    Else
                        MsgBox("You cannot set EnableEDIT Value as [TRUE] if you already set EnableOTHER property", MsgBoxStyle.Exclamation, "Warning")
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
    End Property

    <Category("Sollania FrontEnd Library"), DefaultValue(False)>
    Public Property R_EnableOTHER As Boolean Implements R_IEnableConductor.R_EnableOTHER
        Get
            Return _OTHER
        End Get
        Set(value As Boolean)
            Dim lcls_Temp As Object = Nothing

            If (_Conductor IsNot Nothing) OrElse (_ConductorGrid IsNot Nothing) Then

                If _Conductor IsNot Nothing Then
                    lcls_Temp = _Conductor
                Else
                    lcls_Temp = _ConductorGrid
                End If

                If lcls_Temp IsNot Nothing Then
                    ' This is blocked while ADD or EDIT is on. For example, EDIT=True followed by
                    ' OTHER=True shows the warning and leaves OTHER False.
                    If Not R_EnableADD And Not R_EnableEDIT Then
                        _OTHER = value

                        If _OTHER = True Then
                            lcls_Temp.CollectOTHER(Me)
                        End If
                    Else
                        MsgBox("You cannot set EnableOTHER Value as [TRUE] if you already set EnableADD or EnableEDIT", MsgBoxStyle.Exclamation, "Warning")
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
    End Property

    <Category("Sollania FrontEnd Library"), DefaultValue(False)>
    Public Property R_EnableHASDATA As Boolean Implements R_IEnableConductor.R_EnableHASDATA
        Get
            Return _HASDATA
        End Get
        Set(value As Boolean)
            Dim lcls_Temp As Object = Nothing

            If (_Conductor IsNot Nothing) OrElse (_ConductorGrid IsNot Nothing) Then

                If _Conductor IsNot Nothing Then
                    lcls_Temp = _Conductor
                Else
                    lcls_Temp = _ConductorGrid
                End If

                If lcls_Temp IsNot Nothing Then
                    ' There is no exclusivity check here, and True registers through
                    ' CollectHASDATA.
                    _HASDATA = value

                    If _HASDATA = True Then
                        lcls_Temp.CollectHASDATA(Me)
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
    End Property
    '------------ End R_Conductor ----------------
#End Region

    Public Overrides Property ThemeClassName As String
        Get
            ' The getter always reports RadCalendar's type name so that the base theme applies,
            ' and the empty setter discards assigned values.
            Return GetType(RadCalendar).FullName
        End Get
        Set(value As String)

        End Set
    End Property
End Class
