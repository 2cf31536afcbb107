' Panel that joins the conductor scheme like the other R_ controls and also follows group status
' notices, disabling itself during add and edit. It holds either a plain conductor or a grid
' conductor, and its R_Enable flags register the panel with that conductor through late-bound
' Collect calls. Option Compare Text makes string comparisons in this file ignore case, including
' the Select Case in NotifyStatus. The border is shown or collapsed from R_BorderStyle both when
' that property is set and again once the control is initialized at run time.
Option Compare Text

Imports System.ComponentModel
Imports Telerik.WinControls
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.Primitives

<ToolboxBitmap(GetType(Telerik.WinControls.UI.RadPanel))> _
Public Class R_RadPanel
    Inherits Telerik.WinControls.UI.RadPanel
    Implements R_IEnableGroup, R_IEnableConductor

    ''' <summary>
    ''' At most one of _Conductor and _ConductorGrid is set; each source setter refuses a non-null
    ''' value while the other is assigned.
    ''' </summary>
    Public _Conductor As R_FrontEnd.R_Conductor
    Public _ConductorGrid As R_FrontEnd.R_ConductorGrid

    Private _ADD As Boolean = False
    Private _EDIT As Boolean = False
    Private _OTHER As Boolean = False
    Private _HASDATA As Boolean = False
    ''' <summary>
    ''' None by default, which collapses the panel border.
    ''' </summary>
    Private _BorderStyle As R_eBorderStyle = R_eBorderStyle.None

    <Category("Sollania Conductor Source")>
    Public Property R_ConductorSource As R_Conductor Implements R_IEnableConductor.R_ConductorSource
        Get
            Return _Conductor
        End Get
        Set(value As R_Conductor)
            ' With a grid conductor present the value is dropped; the warning shows when a
            ' conductor is being assigned.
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
    Public Property R_ConductorGridSource As R_ConductorGrid Implements R_IEnableConductor.R_ConductorGridSource
        Get
            Return _ConductorGrid
        End Get
        Set(value As R_ConductorGrid)
            ' The grid conductor is stored only while no plain conductor is set; otherwise a
            ' non-null value shows a warning and Nothing is ignored.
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
    Public Property R_EnableADD As Boolean Implements R_IEnableConductor.R_EnableADD
        Get
            Return _ADD
        End Get
        Set(value As Boolean)
            ' Typed Object so that CollectADD binds late on either conductor type; the plain
            ' conductor is used when present.
            Dim lcConductor As Object = Nothing
            ' A conductor is needed first; without one, only a warning appears and _ADD keeps its
            ' value.
            If Not _Conductor Is Nothing OrElse Not _ConductorGrid Is Nothing Then
                If Not _Conductor Is Nothing Then
                    lcConductor = _Conductor
                Else
                    lcConductor = _ConductorGrid
                End If

                If Not lcConductor Is Nothing Then
                    ' Any value, even False, is refused while R_EnableOTHER is True; only True
                    ' calls CollectADD, and False merely clears the local flag.
                    If Not R_EnableOTHER Then
                        _ADD = value
                        If _ADD Then
                            lcConductor.CollectADD(Me)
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

    <DefaultValue(False)>
    <Category("Sollania FrontEnd Library")>
    Public Property R_EnableEDIT As Boolean Implements R_IEnableConductor.R_EnableEDIT
        Get
            Return _EDIT
        End Get
        Set(value As Boolean)
            ' Same checks as R_EnableADD, calling CollectEDIT when the value is True.
            Dim lcConductor As Object = Nothing
            If Not _Conductor Is Nothing OrElse Not _ConductorGrid Is Nothing Then
                If Not _Conductor Is Nothing Then
                    lcConductor = _Conductor
                Else
                    lcConductor = _ConductorGrid
                End If

                If Not lcConductor Is Nothing Then
                    If Not R_EnableOTHER Then
                        _EDIT = value
                        If _EDIT Then
                            lcConductor.CollectEDIT(Me)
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

    <DefaultValue(False)>
    <Category("Sollania FrontEnd Library")>
    Public Property R_EnableOTHER As Boolean Implements R_IEnableConductor.R_EnableOTHER
        Get
            Return _OTHER
        End Get
        Set(value As Boolean)
            Dim lcConductor As Object = Nothing
            If Not _Conductor Is Nothing OrElse Not _ConductorGrid Is Nothing Then
                If Not _Conductor Is Nothing Then
                    lcConductor = _Conductor
                Else
                    lcConductor = _ConductorGrid
                End If

                If Not lcConductor Is Nothing Then
                    ' Refused while ADD or EDIT is True, so OTHER and ADD or EDIT are never True
                    ' together.
                    If Not R_EnableADD And Not R_EnableEDIT Then
                        _OTHER = value
                        If _OTHER Then
                            lcConductor.CollectOTHER(Me)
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

    <DefaultValue(False)>
    <Category("Sollania FrontEnd Library")>
    Public Property R_EnableHASDATA As Boolean Implements R_IEnableConductor.R_EnableHASDATA
        Get
            Return _HASDATA
        End Get
        Set(value As Boolean)
            ' HASDATA has no exclusion rule; it only needs a conductor, and True calls
            ' CollectHASDATA.
            Dim lcConductor As Object = Nothing
            If Not _Conductor Is Nothing OrElse Not _ConductorGrid Is Nothing Then
                If Not _Conductor Is Nothing Then
                    lcConductor = _Conductor
                Else
                    lcConductor = _ConductorGrid
                End If

                If Not lcConductor Is Nothing Then
                    _HASDATA = value
                    If _HASDATA Then
                        lcConductor.CollectHASDATA(Me)
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The theme is looked up under the RadListControl type name rather than the panel's own;
    ''' assigned values are ignored.
    ''' </summary>
    Public Overrides Property ThemeClassName() As String
        Get
            Return GetType(RadListControl).FullName
        End Get
        Set(value As String)

        End Set
    End Property

    <Browsable(True)>
    <Category("Sollania FrontEnd Library")>
    <Description("Set border on R_RadPanel, None to set R_RadPanel without border")>
    <DefaultValue(R_eBorderStyle.None)>
    Public Property R_BorderStyle() As R_eBorderStyle
        Get
            Return _BorderStyle
        End Get
        Set(ByVal value As R_eBorderStyle)
            ' Any value other than None makes the border visible; the Initialized handler applies
            ' the stored value again at run time.
            _BorderStyle = value
            If _BorderStyle = R_eBorderStyle.None Then
                'end bug resource control designer
                Me.PanelElement.PanelBorder.Visibility = ElementVisibility.Collapsed
            Else
                Me.PanelElement.PanelBorder.Visibility = ElementVisibility.Visible
            End If
        End Set
    End Property

    Public Sub NotifyStatus(pcStatus As String) Implements R_IEnableGroup.NotifyStatus
        ' Add and edit disable the panel; init, normal, save, cancel and remove enable it; any
        ' other status leaves Enabled unchanged. For example, 'EDIT' is lowered to 'edit' and
        ' disables the panel.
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

    ''' <summary>
    ''' Does nothing itself; border visibility is settled in R_RadPanel_Initialized.
    ''' </summary>
    Public Sub New()
    End Sub


    Private Sub R_RadPanel_Initialized(sender As Object, e As EventArgs) Handles MyBase.Initialized
        ' Runs only at run time; in the designer, border visibility comes from the R_BorderStyle
        ' setter alone.
        If Not Me.DesignMode Then
            If _BorderStyle = R_eBorderStyle.None Then
                'end bug resource control designer
                Me.PanelElement.PanelBorder.Visibility = ElementVisibility.Collapsed
            Else
                Me.PanelElement.PanelBorder.Visibility = ElementVisibility.Visible
            End If
        End If
    End Sub
End Class
