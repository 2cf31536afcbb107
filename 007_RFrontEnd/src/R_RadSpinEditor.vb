' A Telerik spin editor that joins the same conductor scheme as the other R_ controls: one
' R_Conductor or R_ConductorGrid, with ADD, EDIT, OTHER and HASDATA flags registered through the
' conductor's Collect methods. The constructor turns the thousands separator on and attaches the
' text-changing hook. The Font override copies the font to the inner text box item. At
' initialization a nonzero DecimalPlaces is replaced by the culture's digit count unless
' overridden. Typed text length is tracked in _iCount, and once that reaches 25 the next focus
' loss forces Value to Maximum.
Imports Telerik.WinControls
Imports Telerik.WinControls.Primitives
Imports System.ComponentModel

<System.Drawing.ToolboxBitmap(GetType(Telerik.WinControls.UI.RadSpinEditor))> _
Public Class R_RadSpinEditor
    Inherits Telerik.WinControls.UI.RadSpinEditor
    Implements R_IEnableConductor

#Region " Declaration "
    Public _Conductor As R_Conductor
    Public _ConductorGrid As R_ConductorGrid
    Private _ADD As Boolean = False
    Private _EDIT As Boolean = False
    Private _OTHER As Boolean = False
    Private _HASDATA As Boolean = False
    ''' <summary>
    ''' When True, the designer's DecimalPlaces is kept instead of being replaced at initialization.
    ''' </summary>
    Private _OverrideDecimalPlaces As Boolean = False
    ''' <summary>
    ''' Character count before the decimal part. SpinElement_TextChanging writes it, and the
    ''' LostFocus handler reads and resets it. It is only written once the text reaches 25
    ''' characters and otherwise keeps its last value.
    ''' </summary>
    Private _iCount As Integer = 0
#End Region

#Region " Constructor "

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        ' MyClass.New runs this class's parameterless constructor, so the separator, the
        ' text-changing hook and the disabled painting are set up before the control joins the
        ' container.
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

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
            ' is ignored.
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
            ' is ignored.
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
            ' on every True assignment.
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
                    ' Same gate as R_EnableADD: OTHER being True blocks the change, and only True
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
                    ' Refused while ADD or EDIT is True; only a True value calls CollectOTHER.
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

                ' HASDATA has no exclusion with the other flags and only needs a conductor.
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

#Region " R_ThousandsSeparator "
    ''' <summary>
    ''' Hides the base property from the property grid while still forwarding to it, so designers
    ''' edit R_ThousandsSeparator instead.
    ''' </summary>
    <Browsable(False)>
    Public Shadows Property ThousandsSeparator As Boolean
        Get
            Return MyBase.ThousandsSeparator
        End Get
        Set(value As Boolean)
            MyBase.ThousandsSeparator = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the same base value. Its DefaultValue of True matches what the constructor
    ''' sets, so the designer only serializes a False choice.
    ''' </summary>
    <Browsable(True)>
    <DefaultValue(True)>
    Public Property R_ThousandsSeparator() As Boolean
        Get
            Return MyBase.ThousandsSeparator
        End Get
        Set(ByVal value As Boolean)
            MyBase.ThousandsSeparator = value
        End Set
    End Property
#End Region

#Region " R_OverrideDecimalPlaces "
    <Description("Set true if want to use own decimal places, if decimal places is 0 then this property is not used"),
   DefaultValue(False),
   Browsable(True)>
    Public Property R_OverrideDecimalPlaces() As Boolean
        Get
            ' Only read in the Initialized handler, so changing it afterwards does not alter
            ' DecimalPlaces.
            Return _OverrideDecimalPlaces
        End Get
        Set(ByVal value As Boolean)
            _OverrideDecimalPlaces = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Returns the stock spin editor's type name and ignores assignments, so the base control's
    ''' theme applies.
    ''' </summary>
    Public Overrides Property ThemeClassName() As String
        Get
            Return GetType(Telerik.WinControls.UI.RadSpinEditor).FullName
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public Overrides Property Font As Font
        Get
            Return MyBase.Font
        End Get
        Set(value As Font)
            MyBase.Font = value
            ' The text box item inside the spin element gets the same font, so the typed text
            ' follows the control's font.
            Me.SpinElement.TextBoxItem.Font = value
        End Set
    End Property
#End Region

#Region " Constructor Overload "
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Me.R_ThousandsSeparator = True 'turn on ThousandsSeparator
        ' Attached once per instance; this handler is the only writer of _iCount while text is
        ' typed.
        AddHandler Me.SpinElement.TextBoxItem.TextChanging, AddressOf SpinElement_TextChanging

        Me.RootElement.UseDefaultDisabledPaint = True
        Me.SpinElement.UseDefaultDisabledPaint = True
    End Sub
#End Region

    Private Sub R_RadSpinEditor_Initialized(sender As Object, e As System.EventArgs) Handles Me.Initialized
        If Not Me.DesignMode Then
            ' Outside the designer, a nonzero DecimalPlaces becomes NumberDecimalDigits from
            ' R_GlobalVar.CultureFormat; for example, 4 becomes 2 under a two-digit culture. A
            ' value of 0 stays 0, so whole-number editors are left alone, and
            ' R_OverrideDecimalPlaces keeps the designer's value.
            If Not R_OverrideDecimalPlaces And Me.DecimalPlaces <> 0 Then
                Me.DecimalPlaces = R_GlobalVar.CultureFormat.NumberFormat.NumberDecimalDigits
            End If
        End If
    End Sub

    Private Sub R_RadSpinEditor_LostFocus(sender As Object, e As System.EventArgs) Handles Me.LostFocus
        ' At 25 or more, the value is forced to Maximum and the counter cleared, so tracking
        ' starts again from zero; below 25, focus loss changes nothing.
        If Not _iCount < 25 Then  'iCount >= 25 atau Sama Dengan 25
            Me.Value = Me.Maximum
            _iCount = 0
        End If
    End Sub

    Private Sub SpinElement_TextChanging(sender As Object, e As TextChangingEventArgs)
        ' Only text of 25 or more characters with DecimalPlaces above 0 updates _iCount. The count
        ' is the length minus the decimal digits and their separator. For example, 28 characters
        ' with 2 decimals gives 28 - 3 = 25, enough for LostFocus to set Maximum, while 27 gives
        ' 24. Thousands separators in the text are counted as characters too.
        If Not DirectCast(sender, Telerik.WinControls.UI.RadTextBoxItem).Text.Length < 25 Then 'Text.Length >= 25 atau Samadengan 25
            If Me.DecimalPlaces > 0 Then
                _iCount = DirectCast(sender, Telerik.WinControls.UI.RadTextBoxItem).Text.Length - (Me.DecimalPlaces + 1)
            End If
        End If
    End Sub
End Class
