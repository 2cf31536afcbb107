' A Telerik text box that joins the conductor scheme shared by the R_ controls: one R_Conductor or
' R_ConductorGrid, with ADD, EDIT, OTHER and HASDATA flags registered through Collect calls. It
' adds input rules: apostrophes are swallowed at key press unless allowed, and single-byte mode
' turns the IME off and cancels validation with an error box when the text fails R_IsAscii. A
' user-defined type string is handed to R_RadControlExt.setMaxLengthUDTBase, and Multiline drives
' AcceptsReturn too. Background colors are managed by hand, and Option Compare Text makes string
' comparisons in this file case-insensitive.
Option Compare Text

Imports Telerik.WinControls
Imports Telerik.WinControls.UI
Imports System.ComponentModel
Imports R_Common.R_Utility

<ToolboxBitmap(GetType(Telerik.WinControls.UI.RadTextBox))> _
Public Class R_RadTextBox
    Inherits Telerik.WinControls.UI.RadTextBox
    Implements R_IUserDefineType
    Implements R_IEnableConductor

#Region " Declaration "
    ''' <summary>
    ''' Public fields backing the conductor properties; assigning them directly skips the rule that
    ''' only one may be set.
    ''' </summary>
    Public _Conductor As R_Conductor
    Public _ConductorGrid As R_ConductorGrid
    Private _ADD As Boolean = False
    Private _EDIT As Boolean = False
    Private _OTHER As Boolean = False
    Private _HASDATA As Boolean = False

    ''' <summary>
    ''' Only stored, then handed to R_RadControlExt when it is non-empty.
    ''' </summary>
    Private _UDT As String
    Private _IsSingleByte As Boolean = False
    Private _AllowSingleQuote As Boolean = False
    Private _DisabledColor As Color = Color.FromArgb(255, 244, 244)
    ''' <summary>
    ''' Never changed here; it is the baseline R_DisabledColor is compared with to decide whether a
    ''' custom disabled color was chosen.
    ''' </summary>
    Private _DefaultDisabledColor As Color = Color.FromArgb(255, 244, 244)
#End Region

#Region " Property "

#Region " R_ConductorSource "
    <Category("Sollania Conductor Source")>
    Public Property R_ConductorSource() As R_Conductor Implements R_IEnableConductor.R_ConductorSource
        Get
            Return _Conductor
        End Get
        Set(ByVal Value As R_Conductor)
            ' A grid conductor already set blocks this; a non-null value only warns, and Nothing
            ' is ignored silently.
            If _ConductorGrid Is Nothing Then
                _Conductor = Value
            Else
                If Value IsNot Nothing Then
                    MsgBox("Cannot set Conductor Source if Conductor Grid Source is set", MsgBoxStyle.Exclamation, "Warning")
                Else

                End If
            End If
        End Set
    End Property
#End Region

#Region " R_ConductorGridSource "
    <Category("Sollania Conductor Source")>
    Public Property R_ConductorGridSource() As R_ConductorGrid Implements R_IEnableConductor.R_ConductorGridSource
        Get
            Return _ConductorGrid
        End Get
        Set(ByVal Value As R_ConductorGrid)
            ' A plain conductor already set blocks this; a non-null value only warns, and Nothing
            ' is ignored silently.
            If _Conductor Is Nothing Then
                _ConductorGrid = Value
            Else
                If Value IsNot Nothing Then
                    MsgBox("Cannot set Conductor Grid Source if Conductor Source is set", MsgBoxStyle.Exclamation, "Warning")
                Else

                End If
            End If
        End Set
    End Property
#End Region

#Region " R_EnableADD "

    <Category("Sollania FrontEnd Library")>
    <DefaultValue(False)>
    Public Property R_EnableADD() As Boolean Implements R_IEnableConductor.R_EnableADD
        Get
            Return _ADD
        End Get
        Set(ByVal Value As Boolean)
            Dim LoopObject As Object = Nothing
            ' No conductor means the value is dropped after a warning. OTHER being True blocks any
            ' change. Only True calls CollectADD, late bound through Object, and it does so again
            ' each time True is assigned.
            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    LoopObject = DirectCast(_Conductor, R_Conductor)
                Else
                    LoopObject = DirectCast(_ConductorGrid, R_ConductorGrid)
                End If

                If LoopObject IsNot Nothing Then
                    If R_EnableOTHER = False Then
                        _ADD = Value
                        If _ADD = True Then
                            LoopObject.CollectADD(Me)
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

#End Region

#Region " R_EnableEDIT "
    <Category("Sollania FrontEnd Library")>
    <DefaultValue(False)>
    Public Property R_EnableEDIT() As Boolean Implements R_IEnableConductor.R_EnableEDIT
        Get
            Return _EDIT
        End Get
        Set(ByVal Value As Boolean)
            Dim LoopObject As Object = Nothing
            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    LoopObject = DirectCast(_Conductor, R_Conductor)
                Else
                    LoopObject = DirectCast(_ConductorGrid, R_ConductorGrid)
                End If

                If LoopObject IsNot Nothing Then
                    ' Same gate as R_EnableADD: OTHER being True refuses the change, and only True
                    ' calls CollectEDIT.
                    If R_EnableOTHER = False Then
                        _EDIT = Value
                        If _EDIT = True Then
                            LoopObject.CollectEDIT(Me)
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


#End Region

#Region " R_EnableOTHER "
    <Category("Sollania FrontEnd Library")>
    <DefaultValue(False)>
    Public Property R_EnableOTHER() As Boolean Implements R_IEnableConductor.R_EnableOTHER
        Get
            Return _OTHER
        End Get
        Set(ByVal Value As Boolean)
            Dim LoopObject As Object = Nothing
            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    LoopObject = DirectCast(_Conductor, R_Conductor)
                Else
                    LoopObject = DirectCast(_ConductorGrid, R_ConductorGrid)
                End If

                If LoopObject IsNot Nothing Then
                    ' Refused while ADD or EDIT is True, whatever the new value; only True calls
                    ' CollectOTHER.
                    If R_EnableADD = False And R_EnableEDIT = False Then
                        _OTHER = Value
                        If _OTHER = True Then
                            LoopObject.CollectOTHER(Me)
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
#End Region

#Region " R_EnableHASDATA "
    <Category("Sollania FrontEnd Library")>
    <DefaultValue(False)>
    Public Property R_EnableHASDATA() As Boolean Implements R_IEnableConductor.R_EnableHASDATA
        Get
            Return _HASDATA
        End Get
        Set(ByVal Value As Boolean)
            Dim LoopObject As Object = Nothing
            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    LoopObject = DirectCast(_Conductor, R_Conductor)
                Else
                    LoopObject = DirectCast(_ConductorGrid, R_ConductorGrid)
                End If

                ' HASDATA needs only a conductor and has no exclusion with the other flags.
                If LoopObject IsNot Nothing Then
                    _HASDATA = Value
                    If _HASDATA = True Then
                        LoopObject.CollectHASDATA(Me)
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
    End Property

#End Region

#Region " UserDefineType "
    <Category("Sollania UserDefineType"),
     Description("User define type that will be used in current control, that will set maximum length of current control."),
     Browsable(False),
     TypeConverter(GetType(R_UserDefineTypeConverter))>
    Public Property R_UDT() As String Implements R_IUserDefineType.R_UDT
        Get
            Return _UDT
        End Get
        Set(value As String)
            _UDT = value
            ' Nothing or an empty string is stored but leaves the length limit as it was. Any
            ' other value passes the control to setMaxLengthUDTBase, on every assignment, even
            ' when the value repeats.
            If Not String.IsNullOrEmpty(_UDT) Then
                R_RadControlExt.setMaxLengthUDTBase(Me, Me)
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Returns the stock text box's type name and ignores assignments, so the base control's theme
    ''' applies.
    ''' </summary>
    Public Overrides Property ThemeClassName() As String
        Get
            Return GetType(Telerik.WinControls.UI.RadTextBox).FullName
        End Get
        Set(value As String)
        End Set
    End Property

    <Description("AcceptsReturn property will be set true if this property is true. And otherwise")>
    Public Overloads Property Multiline As Boolean
        Get
            Return MyBase.Multiline
        End Get
        Set(value As Boolean)
            ' AcceptsReturn always follows Multiline, so a multiline box takes Enter as a new
            ' line, and turning Multiline off turns AcceptsReturn off too.
            MyBase.Multiline = value
            MyBase.AcceptsReturn = value
        End Set
    End Property

#Region " IsSingleByte "
    <DefaultValue(False),
     Browsable(True),
     Category("Sollania FrontEnd Library"),
     Description("Set true if input only accept single byte character.")>
    Public Property R_IsSingleByte() As Boolean
        Get
            Return _IsSingleByte
        End Get
        Set(ByVal Value As Boolean)
            ' Only stored here. It is read in the Initialized handler to switch the IME off and in
            ' Validating, so a change after initialization affects validation but not the IME
            ' mode.
            _IsSingleByte = Value
        End Set
    End Property
#End Region

    <DefaultValue(False),
     Browsable(True),
     Description("Set true if allow single quote."),
     Category("Sollania FrontEnd Library")>
    Public Property R_AllowSingleQuote() As Boolean
        Get
            Return _AllowSingleQuote
        End Get
        Set(ByVal Value As Boolean)
            ' Read on every key press, so a change applies to the next keystroke.
            _AllowSingleQuote = Value
        End Set
    End Property

#Region " R_DisabledColor "
    <Browsable(True)>
    <DefaultValue(GetType(Color), "255, 244, 244")>
    Public Property R_DisabledColor As Color
        Get
            Return _DisabledColor
        End Get
        Set(value As Color)
            _DisabledColor = value
            ' A custom color only applies to a disabled box, which is re-enabled as read-only so
            ' it can show that color. ReadOnly is set before the colors because OnReadOnlyChanged
            ' repaints the background, and the next two lines then overwrite it. Example: Enabled
            ' False with color 220,220,220 ends Enabled True, ReadOnly True, with a gray fill.
            ' Every other case, including an enabled box, resets both backgrounds to white.
            If Not Me.Enabled And _DisabledColor <> _DefaultDisabledColor Then
                Me.Enabled = True
                Me.ReadOnly = True
                Me.TextBoxElement.TextBoxItem.BackColor = _DisabledColor
                Me.TextBoxElement.Fill.BackColor = _DisabledColor
            Else
                Me.TextBoxElement.TextBoxItem.BackColor = Color.White
                Me.TextBoxElement.Fill.BackColor = Color.White
            End If
        End Set
    End Property
#End Region

#End Region

#Region " Method "
    Protected Overrides Sub OnReadOnlyChanged(e As System.EventArgs)
        MyBase.OnReadOnlyChanged(e)
        ' Read-only boxes are removed from the tab order and editable ones put back, on every
        ' ReadOnly change.
        Me.TabStop = Not Me.ReadOnly
        Dim oldDefaultBackColor As Color = Me.TextBoxElement.TextBoxItem.BackColor
        Dim oldBackColor As Color = Me.TextBoxElement.Fill.BackColor
        If Me.TextBoxElement.TextBoxItem.BackColor <> oldDefaultBackColor Or Me.TextBoxElement.Fill.BackColor <> oldBackColor Then
            Me.TextBoxElement.TextBoxItem.BackColor = Color.White
            Me.TextBoxElement.Fill.BackColor = Color.White
        Else
            ' Read-only or disabled boxes get a fixed opaque tint, given in alpha-first ARGB form,
            ' on both the text item and the fill; editable, enabled boxes go white.
            If Me.ReadOnly Or Not Me.Enabled Then
                Me.TextBoxElement.TextBoxItem.BackColor = Color.FromArgb(255, 244, 244, 235)
                Me.TextBoxElement.Fill.BackColor = Color.FromArgb(255, 244, 244, 235)
            Else
                Me.TextBoxElement.TextBoxItem.BackColor = Color.White
                Me.TextBoxElement.Fill.BackColor = Color.White
            End If
        End If
    End Sub
#End Region

#Region " Constructor "
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        ' MyClass.New runs this class's parameterless constructor first, so disabled painting is
        ' set up before the control joins the container.
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.RootElement.UseDefaultDisabledPaint = True
        Me.TextBoxElement.UseDefaultDisabledPaint = True

        'Add any initialization after the InitializeComponent() call.
    End Sub
#End Region

#Region " Event Handler "

    Private Sub R_RadTextBox_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        ' Text is emptied when initialization ends, so any text assigned before that point is
        ' discarded.
        Me.Text = ""

        ' The IME is switched off only here, so R_IsSingleByte must be True by the end of
        ' initialization for this to apply.
        If _IsSingleByte Then
            Me.ImeMode = Windows.Forms.ImeMode.Off
        End If
    End Sub

    Private Sub R_RadTextBox_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' Setting Handled drops the apostrophe before it reaches the text; every other character
        ' passes through untouched.
        If Not _AllowSingleQuote Then
            If e.KeyChar = "'" Then
                e.Handled = True
                Exit Sub
            End If
        End If
    End Sub

    Private Sub R_RadTextBox_Validating(sender As Object, e As CancelEventArgs) Handles Me.Validating
        Dim lResult As Boolean = True

        ' Any exception from R_IsAscii counts as a failure, the same as non-ASCII text. On
        ' failure, the error description looked up for code EFC047 is shown, and e.Cancel keeps
        ' focus in the box until the text passes. Empty text goes through the same check.
        If _IsSingleByte Then

            Try
                If Not R_IsAscii(DirectCast(sender, R_RadTextBox).Text) Then
                    lResult = False
                End If
            Catch ex As Exception
                lResult = False
            End Try

            If Not lResult Then
                R_RadMessageBox.Show(R_ExternalException.R_GetClassError("EFC047", "", "", "").ErrDescp)
                e.Cancel = True
            End If

        End If
    End Sub

#End Region


End Class
