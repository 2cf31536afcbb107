' A Telerik scrollable panel that turns itself on or off from a status string passed to
' NotifyStatus, and that can be linked to one conductor source, an R_Conductor or an
' R_ConductorGrid. Each R_Enable setter needs a source set first, keeps ADD and EDIT apart from
' OTHER, and on True passes the panel only to the matching Collect method, with no CollectButton
' call. Option Compare Text makes string comparisons in this file ignore case.
Option Compare Text

Imports System.ComponentModel
Imports Telerik.WinControls.UI

Public Class R_RadScrollablePanel
    Inherits RadScrollablePanel
    Implements R_IEnableGroup, R_IEnableConductor

    ''' <summary>
    ''' Public, so other code can set both fields directly without the one-source check the setters
    ''' make; the R_Enable setters then use _Conductor when it is set.
    ''' </summary>
    Public _Conductor As R_Conductor
    Public _ConductorGrid As R_ConductorGrid

    Private _ADD As Boolean = False
    Private _EDIT As Boolean = False
    Private _OTHER As Boolean = False
    Private _HASDATA As Boolean = False

    Sub NotifyStatus(pcStatus As String) Implements R_IEnableGroup.NotifyStatus
        ' LCase plus Option Compare Text both make the match ignore case. "add" and "edit" disable
        ' the panel; "init", "normal", "save", "cancel" and "remove" enable it; any other text,
        ' empty included, leaves Enabled unchanged. Example: "EDIT" lowers to "edit" and disables
        ' the panel.
        Select Case LCase(pcStatus)
            Case "init"
                Me.Enabled = True
            Case "add"
                Me.Enabled = False
            Case "edit"
                Me.Enabled = False
            Case "normal"
                Me.Enabled = True
            Case "save"
                Me.Enabled = True
            Case "cancel"
                Me.Enabled = True
            Case "remove"
                Me.Enabled = True
        End Select
    End Sub

    <Category("Sollania Conductor Source")>
    Public Property R_ConductorSource() As R_Conductor Implements R_IEnableConductor.R_ConductorSource
        Set(ByVal value As R_Conductor)
            ' Ignored while a grid source is held; clearing to Nothing in that state is also
            ' skipped silently.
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

    <Category("Sollania Conductor Source")>
    Public Property R_ConductorGridSource() As R_ConductorGrid Implements R_IEnableConductor.R_ConductorGridSource
        Set(ByVal value As R_ConductorGrid)
            ' While a conductor is held, the grid value is dropped; the warning shows when the new
            ' value is set.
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

    <Category("Sollania FrontEnd Library")>
    <DefaultValue(False)>
    Public Property R_EnableADD() As Boolean Implements R_IEnableConductor.R_EnableADD
        Set(ByVal value As Boolean)
            ' Late binding through Object resolves CollectADD on whichever source is held; no
            ' CollectButton call follows here.
            Dim loVSR_Conductor As Object = Nothing
            If (_Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing) Then
                If _Conductor IsNot Nothing Then
                    loVSR_Conductor = _Conductor
                Else
                    loVSR_Conductor = _ConductorGrid
                End If

                If loVSR_Conductor IsNot Nothing Then
                    ' OTHER must be False whatever value is assigned, so while OTHER is True even
                    ' False is refused.
                    If Me.R_EnableOTHER = False Then
                        _ADD = value

                        If _ADD = True Then
                            ' Called only when the stored flag becomes True; assigning False
                            ' reports nothing to the source.
                            loVSR_Conductor.CollectADD(Me)
                        End If
                    Else
                        MsgBox("You cannot set EnableADD Value as [TRUE] if you already set EnableOTHER property", MsgBoxStyle.Exclamation, "Warning")
                    End If
                End If
            Else
                ' With no source the warning appears and the flag keeps its old value, so the
                ' source must be assigned before any flag.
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
                    ' Same guard as ADD: while OTHER is True, EDIT cannot be changed at all.
                    If Me.R_EnableOTHER = False Then
                        _EDIT = value

                        If _EDIT = True Then
                            loVSR_Conductor.CollectEDIT(Me)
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

                    ' HASDATA has no exclusion rule; a source alone is enough for it to be stored.
                    _HASDATA = value

                    If _HASDATA = True Then
                        loVSR_Conductor.CollectHASDATA(Me)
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
                    ' Stores only while ADD and EDIT are both False, so OTHER never becomes True
                    ' alongside either of them.
                    If R_EnableADD = False And R_EnableEDIT = False Then
                        _OTHER = value
                        If _OTHER = True Then
                            loVSR_Conductor.CollectOTHER(Me)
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

End Class
