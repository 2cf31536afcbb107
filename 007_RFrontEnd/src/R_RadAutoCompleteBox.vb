' Extends the Telerik auto-complete box with a link to a form conductor and with input rules. A
' control is tied to at most one conductor, either R_Conductor or R_ConductorGrid. Each of the
' four enable flags registers the control with that conductor through a late-bound Collect call
' when the flag is set True. Every flag setter checks the conductor fields, so the conductor
' source must be assigned before any flag; otherwise the flag is not stored and a warning box
' appears. Typed apostrophes are dropped unless allowed, and single-byte mode turns the IME off
' and keeps focus in the box while the text fails an ASCII check.
Option Compare Text

Imports System.ComponentModel
Imports Telerik.WinControls
Imports R_Common

<ToolboxBitmap(GetType(Telerik.WinControls.UI.RadAutoCompleteBox))>
Public Class R_RadAutoCompleteBox
    Inherits Telerik.WinControls.UI.RadAutoCompleteBox
    Implements R_IEnableConductor

    ''' <summary>
    ''' Backing field for R_ConductorSource. It is public, so writing it directly skips the
    ''' exclusion check in the property.
    ''' </summary>
    Public _Conductor As R_Conductor
    Public _ConductorGrid As R_ConductorGrid
    ''' <summary>
    ''' Mode flags. ADD and EDIT may both be True, but neither is stored while OTHER is True, and
    ''' OTHER is refused while either is True. HASDATA is independent of the rest.
    ''' </summary>
    Private _ADD As Boolean = False
    Private _EDIT As Boolean = False
    Private _OTHER As Boolean = False
    Private _HASDATA As Boolean = False
    ''' <summary>
    ''' Input-rule flags read by the Initialized, KeyPress and Validating handlers below.
    ''' </summary>
    Private _IsSingleByte As Boolean = False
    Private _AllowSingleQuote As Boolean = False

    Public Sub New()
        MyBase.New()

    End Sub

    <Category("Sollania Conductor Source")>
    Public Property R_ConductorSource() As R_Conductor Implements R_IEnableConductor.R_ConductorSource
        Get
            Return _Conductor
        End Get
        Set(ByVal value As R_Conductor)
            ' The two sources exclude each other. When the grid source is already set, a
            ' non-Nothing value is refused with a warning and Nothing is ignored, so clearing a
            ' link means clearing the source that is actually set.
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
    Public Property R_ConductorGridSource() As R_ConductorGrid Implements R_IEnableConductor.R_ConductorGridSource
        Get
            Return _ConductorGrid
        End Get
        Set(ByVal value As R_ConductorGrid)
            ' Mirror of R_ConductorSource: while a conductor is set, the grid source stays
            ' unchanged whatever is assigned.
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
    Public Property R_EnableADD() As Boolean Implements R_IEnableConductor.R_EnableADD
        Get
            Return CBool(_ADD)
        End Get
        Set(ByVal value As Boolean)
            ' Declared as Object so the CollectADD call below is bound at run time. Either
            ' conductor type works as long as it has a CollectADD method that accepts this
            ' control.
            Dim LconductorTemp As Object = Nothing

            ' With no conductor at all the value is discarded, so in designer code the conductor
            ' source must be set before this flag.
            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    LconductorTemp = _Conductor
                Else
                    LconductorTemp = _ConductorGrid
                End If

                If LconductorTemp IsNot Nothing Then
                    If R_EnableOTHER = False Then
                        ' Registration happens only on True; setting False just clears the local
                        ' flag and makes no call to the conductor. Example: with OTHER False, a
                        ' value of True is stored and CollectADD(Me) is called; with OTHER True
                        ' nothing is stored.
                        _ADD = value
                        If _ADD Then
                            LconductorTemp.CollectADD(Me)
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
    Public Property R_EnableEDIT() As Boolean Implements R_IEnableConductor.R_EnableEDIT
        Get
            Return CBool(_EDIT)
        End Get
        Set(ByVal value As Boolean)
            Dim LconductorTemp As Object = Nothing

            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    LconductorTemp = _Conductor
                Else
                    LconductorTemp = _ConductorGrid
                End If

                If LconductorTemp IsNot Nothing Then
                    ' Same guard as R_EnableADD: EDIT is only stored while OTHER is False.
                    If R_EnableOTHER = False Then
                        _EDIT = value
                        If _EDIT Then
                            LconductorTemp.CollectEDIT(Me)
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
    Public Property R_EnableOTHER() As Boolean Implements R_IEnableConductor.R_EnableOTHER
        Get
            Return CBool(_OTHER)
        End Get
        Set(ByVal value As Boolean)
            Dim LconductorTemp As Object = Nothing

            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    LconductorTemp = _Conductor
                Else
                    LconductorTemp = _ConductorGrid
                End If

                If LconductorTemp IsNot Nothing Then
                    ' Reads the property getters, so the check sees the stored ADD and EDIT
                    ' values; if either is True, OTHER keeps its old value.
                    If R_EnableADD = False And R_EnableEDIT = False Then
                        _OTHER = value
                        If _OTHER Then
                            LconductorTemp.CollectOTHER(Me)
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
    Public Property R_EnableHASDATA() As Boolean Implements R_IEnableConductor.R_EnableHASDATA
        Get
            Return CBool(_HASDATA)
        End Get
        Set(ByVal value As Boolean)

            Dim LconductorTemp As Object = Nothing

            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    LconductorTemp = _Conductor
                Else
                    LconductorTemp = _ConductorGrid
                End If

                If LconductorTemp IsNot Nothing Then

                    ' HASDATA has no exclusion rule; it only needs a conductor to be present.
                    _HASDATA = value
                    If _HASDATA Then
                        LconductorTemp.CollectHASDATA(Me)
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
    End Property

    <DefaultValue(False)>
    <Browsable(True)>
    <Category("Sollania FrontEnd Library")>
    <Description("Set true if input only accept single byte character.")>
    Public Property R_IsSingleByte() As Boolean
        Get
            Return _IsSingleByte
        End Get
        Set(ByVal value As Boolean)
            _IsSingleByte = value
        End Set
    End Property

    <DefaultValue(False)>
    <Browsable(True)>
    <Category("Sollania FrontEnd Library")>
    <Description("Set true if allow single quote.")>
    Public Property R_AllowSingleQuote() As Boolean
        Get
            Return _AllowSingleQuote
        End Get
        Set(ByVal value As Boolean)
            _AllowSingleQuote = value
        End Set
    End Property

    ''' <summary>
    ''' Clears any text at initialization. If single-byte mode is already on, it then switches the
    ''' IME off so composed input is not entered from the keyboard. This happens only here, so
    ''' changing R_IsSingleByte later does not change ImeMode.
    ''' </summary>
    Private Sub R_RadAutoCompleteBox_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        Me.Text = ""

        If _IsSingleByte = True Then
            Me.ImeMode = Windows.Forms.ImeMode.Off 'Set IME Mode to Off when Single Byte Char
        End If
    End Sub

    Private Sub R_RadAutoCompleteBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        ' Marking the key as handled stops the apostrophe from reaching the text; other characters
        ' pass through unchanged.
        If _AllowSingleQuote = False Then
            If e.KeyChar = "'" Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub R_RadAutoCompleteBox_Validating(sender As Object, e As CancelEventArgs) Handles Me.Validating
        Dim b As Boolean = True

        ' In single-byte mode the text is checked with R_IsAscii. A False result and any exception
        ' from the check both count as failure, and cancelling the event keeps focus in the box
        ' until the text passes.
        If _IsSingleByte = True Then
            Try
                If Not R_Utility.R_IsAscii(DirectCast(sender, R_RadAutoCompleteBox).Text) Then
                    b = False
                End If
            Catch ex As Exception
                b = False
            End Try

            If Not b Then
                R_RadMessageBox.Show("This field must fill with character.")
                e.Cancel = True
            End If
        End If
    End Sub

End Class
