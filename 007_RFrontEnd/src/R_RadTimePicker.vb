' A Telerik time picker that attaches to either a conductor or a grid conductor, never both, and
' registers itself with that source for add, edit, other or has-data modes. Each mode property
' stores its flag and, when set to True, calls the matching Collect method on whichever source is
' attached. ADD and EDIT exclude OTHER, and OTHER excludes them. Setting any mode while no source
' is attached only shows a warning and leaves the flag unchanged, so sources must be assigned
' before mode flags. The control also keeps the base theme, follows the current UI culture and
' clears its value on Delete.
Imports Telerik.WinControls

<Global.System.Drawing.ToolboxBitmap(GetType(Telerik.WinControls.UI.RadTimePicker))> _
Public Class R_RadTimePicker
    Inherits Telerik.WinControls.UI.RadTimePicker
    Implements R_IEnableConductor

    ''' <summary>
    ''' The property setters keep at most one of these two fields non-null; assigning the fields
    ''' directly skips that check.
    ''' </summary>
    Public _Conductor As R_Conductor
    Public _ConductorGrid As R_ConductorGrid

    ''' <summary>
    ''' Mode flags, changed only through the properties below, and only when a source is attached.
    ''' </summary>
    Private _ADD As Boolean = False
    Private _EDIT As Boolean = False
    Private _OTHER As Boolean = False
    Private _HASDATA As Boolean = False

#Region "PROPERTIES"

    <ComponentModel.Category("Sollania Conductor Source")> Public Property R_ConductorSource As R_Conductor Implements R_IEnableConductor.R_ConductorSource
        Set(value As R_Conductor)
            ' Example: with a grid source attached, assigning a conductor warns and keeps the old
            ' value, while assigning Nothing is silently ignored. To switch source types, clear
            ' the attached one first.
            If _ConductorGrid Is Nothing Then
                _Conductor = value
            Else
                If value IsNot Nothing Then
                    MsgBox("Cannot set Conductor Source if Conductor Grid Source is set", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Warning")
                End If
            End If
        End Set
        Get
            Return _Conductor
        End Get
    End Property

    <ComponentModel.Category("Sollania Conductor Source")> Public Property R_ConductorGridSource As R_ConductorGrid Implements R_IEnableConductor.R_ConductorGridSource
        Set(value As R_ConductorGrid)
            If _Conductor Is Nothing Then
                _ConductorGrid = value
            Else
                If value IsNot Nothing Then
                    MsgBox("Cannot set Conductor Grid Source if Conductor Source is set", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Warning")
                End If
            End If
        End Set
        Get
            Return _ConductorGrid
        End Get
    End Property

    <ComponentModel.Category("Sollania FrontEnd Library"), ComponentModel.DefaultValue(False)> Public Property R_EnableADD As Boolean Implements R_IEnableConductor.R_EnableADD
        Set(value As Boolean)
            ' Declared as Object so CollectADD is resolved by late binding at run time, which
            ' needs Option Strict Off; both source types must expose a method of that name.
            Dim lRConductor As Object = Nothing

            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    lRConductor = _Conductor
                Else
                    lRConductor = _ConductorGrid
                End If

                If lRConductor IsNot Nothing Then
                    ' The check ignores the incoming value: while OTHER is True, even setting ADD
                    ' to False shows the warning and ADD stays as it was.
                    If Me.R_EnableOTHER = False Then
                        _ADD = value
                        ' Only True registers with the source. Setting False clears the local flag
                        ' but calls nothing on the source, so an earlier registration stays there.
                        If _ADD = True Then
                            lRConductor.CollectADD(Me)
                        End If
                    Else
                        MsgBox("You cannot set EnableADD Value as [TRUE] if you already set EnableOTHER property", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Warning")
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Warning")
            End If

        End Set
        Get
            Return _ADD
        End Get
    End Property

    <ComponentModel.Category("Sollania FrontEnd Library"), ComponentModel.DefaultValue(False)> Public Property R_EnableEDIT As Boolean Implements R_IEnableConductor.R_EnableEDIT
        Set(value As Boolean)
            Dim lRConductor As Object = Nothing

            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    lRConductor = _Conductor
                Else
                    lRConductor = _ConductorGrid
                End If

                If lRConductor IsNot Nothing Then
                    ' Same exclusivity rule as ADD: while OTHER is True, every assignment is
                    ' refused with a warning.
                    If Me.R_EnableOTHER = False Then
                        _EDIT = value
                        If _EDIT = True Then
                            lRConductor.CollectEDIT(Me)
                        End If
                    Else
                        MsgBox("You cannot set EnableEDIT Value as [TRUE] if you already set EnableOTHER property", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Warning")
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
        Get
            Return _EDIT
        End Get
    End Property

    <ComponentModel.Category("Sollania FrontEnd Library"), ComponentModel.DefaultValue(False)> Public Property R_EnableOTHER As Boolean Implements R_IEnableConductor.R_EnableOTHER
        Set(value As Boolean)
            Dim lRConductor As Object = Nothing

            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    lRConductor = _Conductor
                Else
                    lRConductor = _ConductorGrid
                End If

                If lRConductor IsNot Nothing Then
                    ' OTHER is accepted only when both ADD and EDIT are False, checked through
                    ' their getters; otherwise the flag keeps its previous value.
                    If Me.R_EnableADD = False And Me.R_EnableEDIT = False Then
                        _OTHER = value
                        If _OTHER = True Then
                            lRConductor.CollectOTHER(Me)
                        End If
                    Else
                        MsgBox("You cannot set EnableOTHER Value as [TRUE] if you already set EnableADD or EnableEDIT", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Warning")
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
        Get
            Return _OTHER
        End Get
    End Property

    <ComponentModel.Category("Sollania FrontEnd Library"), ComponentModel.DefaultValue(False)> Public Property R_EnableHASDATA As Boolean Implements R_IEnableConductor.R_EnableHASDATA
        Set(value As Boolean)
            Dim lRConductor As Object = Nothing

            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    lRConductor = _Conductor
                Else
                    lRConductor = _ConductorGrid
                End If

                If lRConductor IsNot Nothing Then
                    ' HASDATA has no exclusivity rule and can be combined with any other mode.
                    _HASDATA = value
                    If _HASDATA = True Then
                        lRConductor.CollectHASDATA(Me)
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
        Get
            Return _HASDATA
        End Get
    End Property

#End Region


    ''' <summary>
    ''' Reports the base RadTimePicker type name so the theme engine styles this subclass like the
    ''' stock control; the setter discards any assigned value.
    ''' </summary>
    Public Overrides Property ThemeClassName() As String
        Get
            Return GetType(Telerik.WinControls.UI.RadTimePicker).FullName
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' The culture comes from the current thread's UI culture. It is applied again in the
        ' Initialized handler, so a culture assigned during initialization is overridden.
        Me.Culture = Threading.Thread.CurrentThread.CurrentUICulture
        Me.NullText = "No time selected"
    End Sub

    Private Sub R_RadTimePicker_KeyUp(sender As Object, e As KeyEventArgs) Handles MyBase.KeyUp
        ' KeyData includes modifier keys, so only a plain Delete matches; for example,
        ' Shift+Delete leaves the value unchanged. A Nothing value makes the control show
        ' NullText.
        If e.KeyData = Keys.Delete Then
            Me.Value = Nothing
        End If
    End Sub

    Private Sub R_RadTimePicker_LostFocus(sender As Object, e As EventArgs) Handles Me.LostFocus
        ' Resets the placeholder on every focus loss, so a NullText changed elsewhere reverts to
        ' this text.
        Me.NullText = "No time selected"
    End Sub

    Private Sub R_RadTimePicker_Initialized(sender As Object, e As EventArgs) Handles MyBase.Initialized
        ' Runs after initialization completes, re-applying the thread UI culture as the final
        ' culture setting.
        Me.Culture = Threading.Thread.CurrentThread.CurrentUICulture
    End Sub
End Class
