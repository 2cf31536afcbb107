' Extends the Telerik color box so it can be registered with a form conductor for add, edit, other
' and has-data enabling. One source is held at a time through the properties, either an
' R_Conductor or an R_ConductorGrid, and each enable flag requires that source to be present. ADD
' and EDIT each require OTHER to be off, while OTHER requires both to be off. Turning a flag on
' calls the conductor's matching Collect method. On initialization the control also turns off
' Telerik's default disabled painting and hides the system, web and professional palettes in its
' color dialog.
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.Primitives
Imports R_Common
Imports System.ComponentModel

<ToolboxBitmap(GetType(RadColorBox))> _
Public Class R_RadColorBox
    Inherits RadColorBox
    Implements R_IEnableConductor

    ''' <summary>
    ''' Conductor this control registers with; the source properties keep it and _ConductorGrid from
    ''' both being set through them.
    ''' </summary>
    Public _Conductor As R_Conductor
    Public _ConductorGrid As R_ConductorGrid
    Private _ADD As Boolean = False
    Private _EDIT As Boolean = False
    Private _OTHER As Boolean = False
    Private _HASDATA As Boolean = False

#Region "Propertioes"

#Region "Sollania Conductor Source"
    <DefaultValue("")> _
    <Category("Sollania Conductor Source")> _
    Public Property R_ConductorSource() As R_Conductor Implements R_IEnableConductor.R_ConductorSource
        Get
            Return _Conductor
        End Get
        Set(ByVal value As R_Conductor)
            ' Only one source is kept: a new conductor is stored only while no grid source is
            ' held, and assigning Nothing in that case is ignored without a warning.
            If _ConductorGrid Is Nothing Then
                _Conductor = value
            Else
                If value IsNot Nothing Then
                    MsgBox("Cannot set Conductor Source if Conductor Grid Source is set", MsgBoxStyle.Exclamation, "Warning")
                End If
            End If
        End Set
    End Property

    <Category("Sollania Conductor Source")> _
    Public Property R_ConductorGridSource() As R_ConductorGrid Implements R_IEnableConductor.R_ConductorGridSource
        Get
            Return _ConductorGrid
        End Get
        Set(ByVal value As R_ConductorGrid)
            ' The grid source is stored only while no plain conductor is held.
            If _Conductor Is Nothing Then
                _ConductorGrid = value
            Else
                If value IsNot Nothing Then
                    MsgBox("Cannot set Conductor Grid Source if Conductor Source is set", MsgBoxStyle.Exclamation, "Warning")
                End If
            End If
        End Set
    End Property
#End Region

#Region "Sollania FrontEnd Library"

#Region "ADD"
    <DefaultValue(False)> _
    <Category("Sollania FrontEnd Library")> _
    Public Property R_EnableADD() As Boolean Implements R_IEnableConductor.R_EnableADD
        Get
            Return _ADD
        End Get
        Set(ByVal value As Boolean)
            ' Typed as Object so CollectADD is resolved at run time for either conductor type.
            Dim ldbObject As Object = Nothing

            ' With no source assigned, the flag is not stored and only a warning is shown.
            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then

                ' The plain conductor is preferred when both fields hold a value.
                If _Conductor IsNot Nothing Then
                    ldbObject = _Conductor
                Else
                    ldbObject = _ConductorGrid
                End If

                If ldbObject IsNot Nothing Then
                    ' This check also applies when value is False, so with OTHER on, ADD cannot be
                    ' changed in either direction.
                    If R_EnableOTHER = False Then
                        _ADD = value
                        ' Only a True value notifies the conductor; False just clears the field.
                        If _ADD Then ldbObject.CollectADD(Me)
                    Else
                        MsgBox("You cannot set EnableADD Value as [TRUE] if you already set EnableOTHER property", MsgBoxStyle.Exclamation, "Warning")
                    End If
                End If

            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If

        End Set
    End Property
#End Region

#Region "EDIT"
    <DefaultValue(False)> _
    <Category("Sollania FrontEnd Library")> _
    Public Property R_EnableEDIT() As Boolean Implements R_IEnableConductor.R_EnableEDIT
        Get
            Return _EDIT
        End Get
        Set(ByVal value As Boolean)
            Dim ldbObject As Object = Nothing

            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then

                If _Conductor IsNot Nothing Then
                    ldbObject = _Conductor
                Else
                    ldbObject = _ConductorGrid
                End If

                If ldbObject IsNot Nothing Then
                    ' EDIT follows the same rule as ADD: it changes only while OTHER is off.
                    If R_EnableOTHER = False Then
                        _EDIT = value
                        If _EDIT Then ldbObject.CollectEDIT(Me)
                    Else
                        MsgBox("You cannot set EnableEDIT Value as [TRUE] if you already set EnableOTHER property", MsgBoxStyle.Exclamation, "Warning")
                    End If
                End If

            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If

        End Set
    End Property
#End Region

#Region "OTHER"
    <DefaultValue(False)> _
    <Category("Sollania FrontEnd Library")> _
    Public Property R_EnableOTHER() As Boolean Implements R_IEnableConductor.R_EnableOTHER
        Get
            Return _OTHER
        End Get
        Set(ByVal value As Boolean)
            Dim ldbObject As Object = Nothing

            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then

                If _Conductor IsNot Nothing Then
                    ldbObject = _Conductor
                Else
                    ldbObject = _ConductorGrid
                End If

                If ldbObject IsNot Nothing Then
                    ' OTHER can change only while both ADD and EDIT are off; for example,
                    ' EDIT=True alone blocks it.
                    If R_EnableADD = False And R_EnableEDIT = False Then
                        _OTHER = value
                        If _OTHER Then ldbObject.CollectOTHER(Me)
                    Else
                        MsgBox("You cannot set EnableOTHER Value as [TRUE] if you already set EnableADD or EnableEDIT", MsgBoxStyle.Exclamation, "Warning")
                    End If
                End If

            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If

        End Set
    End Property
#End Region

#Region "HASDATA"
    <DefaultValue(False)> _
    <Category("Sollania FrontEnd Library")> _
    Public Property R_EnableHASDATA() As Boolean Implements R_IEnableConductor.R_EnableHASDATA
        Get
            Return _HASDATA
        End Get
        Set(ByVal value As Boolean)
            Dim ldbObject As Object = Nothing

            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then

                If _Conductor IsNot Nothing Then
                    ldbObject = _Conductor
                Else
                    ldbObject = _ConductorGrid
                End If

                If ldbObject IsNot Nothing Then
                    ' HASDATA needs only a source, with no check against the other flags.
                    _HASDATA = value
                    If _HASDATA Then ldbObject.CollectHASDATA(Me)
                End If

            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If

        End Set
    End Property
#End Region

#End Region

#End Region

#Region "Function"
    ''' <summary>
    ''' The getter always reports the base Telerik type name so RadColorBox theme styling applies,
    ''' and the empty setter ignores any assigned name.
    ''' </summary>
    Public Overrides Property ThemeClassName() As String
        Get
            Return GetType(RadColorBox).FullName
        End Get
        Set(value As String)

        End Set
    End Property
#End Region

#Region "Event"
    Private Sub R_RadColorBox_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        ' Turning off default disabled painting lets the theme's own look show when the control is
        ' disabled.
        RootElement.UseDefaultDisabledPaint = False
        ' Hides the system, web and professional palettes so only the dialog's remaining color
        ' choices are offered.
        Me.ColorDialog.ColorDialogForm.ShowSystemColors = False
        Me.ColorDialog.ColorDialogForm.ShowWebColors = False
        Me.ColorDialog.ColorDialogForm.ShowProfessionalColors = False
    End Sub
#End Region

End Class
