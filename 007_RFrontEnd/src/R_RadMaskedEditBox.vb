' Extends the Telerik masked edit box with two modes, chosen once when the control is initialized
' at run time. In amount mode the control applies a numeric mask and caps how many integer digits
' can be typed. In email mode it wires an error provider and checks the text when focus is lost.
' In amount mode, m_TextBox_TextChanging measures each proposed text and records the verdict in
' _IsCancel and _OldValue; MaskedEditBoxElement_ValueChanging then uses that flag to cancel the
' value change and put the saved text back. Either a plain conductor or a grid conductor is held,
' and the R_Enable flags register the control with it through late-bound Collect calls.
Imports System
Imports System.ComponentModel
Imports Telerik.WinControls
Imports Telerik.WinControls.Primitives
Imports Telerik.WinControls.Data
Imports Telerik.WinControls.Styles
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.UI.Localization
Imports Telerik.WinControls.Layouts

<ToolboxBitmap(GetType(Telerik.WinControls.UI.RadMaskedEditBox))> _
Public Class R_RadMaskedEditBox
    Inherits Telerik.WinControls.UI.RadMaskedEditBox
    Implements R_IEnableConductor

    ''' <summary>
    ''' At most one of _ConductorGrid and _Conductor is meant to be set; each source setter refuses
    ''' a non-null value while the other one is assigned.
    ''' </summary>
    Public _ConductorGrid As R_FrontEnd.R_ConductorGrid
    Public _Conductor As R_FrontEnd.R_Conductor

    ''' <summary>
    ''' Backing flags for R_EnableADD, R_EnableEDIT, R_EnableOTHER and R_EnableHASDATA; OTHER
    ''' excludes ADD and EDIT, and only the setters enforce that rule.
    ''' </summary>
    Private _ADD As Boolean = False
    Private _EDIT As Boolean = False
    Private _OTHER As Boolean = False
    Private _HASDATA As Boolean = False
    ''' <summary>
    ''' _DecimalPlaces and _OverrideDecimalPlaces pick the numeric mask in the Initialized handler,
    ''' while _MaximumDigit becomes the inner text box MaxLength that bounds the integer digits.
    ''' </summary>
    Private _DecimalPlaces As Integer = 2
    Private _IsAmount As Boolean = True
    Private _OverrideDecimalPlaces As Boolean
    Private _MaximumDigit As Integer = 4
    ''' <summary>
    ''' Handed to the email mask provider and to the plain conductor, and also set directly when
    ''' focus is lost.
    ''' </summary>
    Private _errProvider As New R_ErrorProvider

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
            ' Mirrors R_ConductorSource: the grid conductor is stored only while no plain
            ' conductor is set; otherwise a non-null value just shows a warning and Nothing is
            ' ignored.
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
            ' Typed Object so that CollectADD binds late on whichever conductor type is present;
            ' the plain conductor is used when it exists.
            Dim lcConductor As Object = Nothing
            ' A conductor has to be assigned before this flag, otherwise only a warning appears
            ' and _ADD keeps its old value.
            If Not _Conductor Is Nothing OrElse Not _ConductorGrid Is Nothing Then
                If Not _Conductor Is Nothing Then
                    lcConductor = _Conductor
                Else
                    lcConductor = _ConductorGrid
                End If

                If Not lcConductor Is Nothing Then
                    ' While R_EnableOTHER is True, any assignment is refused, False included, so
                    ' OTHER must be cleared before ADD can change.
                    If Not R_EnableOTHER Then
                        _ADD = value
                        ' Only True registers with the conductor, and each True assignment calls
                        ' CollectADD again; False just clears the local flag without telling the
                        ' conductor.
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
            ' Follows the same rules as R_EnableADD: it needs a conductor, is refused while OTHER
            ' is True, and only True calls CollectEDIT.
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
                    ' Refused while ADD or EDIT is True; together with the ADD and EDIT checks,
                    ' OTHER is never True at the same time as either of them.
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
    ''' Reports the base RadMaskedEditBox type name so that the base control's theme styling
    ''' applies; assigned values are ignored.
    ''' </summary>
    Public Overrides Property ThemeClassName() As String
        Get
            Return GetType(RadMaskedEditBox).FullName
        End Get
        Set(value As String)

        End Set
    End Property

    ''' <summary>
    ''' Read only in the Initialized handler, so a change made after initialization does not rebuild
    ''' the mask.
    ''' </summary>
    <Description("Set decimal places.")>
    <DefaultValue(2)>
    <Browsable(True)>
    <Category("Sollania FrontEnd Library")>
    Public Property R_DecimalPlaces As Integer
        Get
            Return _DecimalPlaces
        End Get
        Set(value As Integer)
            _DecimalPlaces = value
        End Set
    End Property

    <Description("Set true if this control for amount.")>
    <DefaultValue(True)>
    <Browsable(True)>
    <Category("Sollania FrontEnd Library")>
    Public Property R_IsAmount As Boolean
        Get
            Return _IsAmount
        End Get
        Set(value As Boolean)
            _IsAmount = value
        End Set
    End Property

    <Description("Set true if want to use own decimal places, if decimal places is 0 then this property is not used")>
    <DefaultValue(False)>
    <Browsable(True)>
    <Category("Sollania FrontEnd Library")>
    Public Property R_OverrideDecimalPlaces As Boolean
        Get
            Return _OverrideDecimalPlaces
        End Get
        Set(value As Boolean)
            _OverrideDecimalPlaces = value
        End Set
    End Property

    <Description("Set maximum digit.")>
    <DefaultValue(4)>
    <Browsable(True)>
    <Category("Sollania FrontEnd Library")>
    Public Property R_MaximumDigit As Integer
        Get
            Return _MaximumDigit
        End Get
        Set(value As Integer)
            _MaximumDigit = value
            ' Applied to the inner text box at once; the TextChanging check compares only the
            ' integer part of the text against this MaxLength, so separators don't count toward
            ' it.
            Me.MaskedEditBoxElement.TextBoxItem.MaxLength = _MaximumDigit
        End Set
    End Property

    'ini bug, disaat dijalankan textboxnya di tengah padahal nempel atas
    <DefaultValue(GetType(Font), "Segoe UI,8.25")>
    Public Overloads Property Font As Font
        Get
            ' Reads the font from the inner text box item; the setter writes both the control and
            ' that item so the two stay equal.
            Return MaskedEditBoxElement.TextBoxItem.Font
        End Get
        Set(value As Font)
            MyBase.Font = value
            MaskedEditBoxElement.TextBoxItem.Font = value
        End Set
    End Property

    <Browsable(True)>
    <DefaultValue(GetType(Color), "255, 255, 255")>
    Public Overloads Property BackColor As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(value As Color)
            ' The color goes to the control, the inner text box item and the fill;
            ' OnEnabledChanged overwrites the item and fill colors whenever Enabled changes.
            MyBase.BackColor = value
            Me.MaskedEditBoxElement.TextBoxItem.BackColor = value
            Me.MaskedEditBoxElement.Fill.BackColor = value
        End Set
    End Property

    <Description("Set enable mouse wheel.")>
    <DefaultValue(True)>
    <Browsable(True)>
    <Category("Sollania FrontEnd Library")>
    Public Property R_EnableMouseWheel As Boolean
        Get
            ' Passes straight through to the element's EnableMouseWheel, so no field backs this
            ' property.
            Return Me.MaskedEditBoxElement.EnableMouseWheel
        End Get
        Set(value As Boolean)
            Me.MaskedEditBoxElement.EnableMouseWheel = value
        End Set
    End Property

    ''' <summary>
    ''' Assigned only in amount mode, so the WithEvents TextChanging handler runs only for amount
    ''' fields.
    ''' </summary>
    Private WithEvents m_TextBox As RadTextBoxItem
    ''' <summary>
    ''' Set by m_TextBox_TextChanging and cleared by MaskedEditBoxElement_ValueChanging once used;
    ''' _OldValue holds the text to restore.
    ''' </summary>
    Dim _IsCancel As Boolean = False

    Dim _OldValue As String = String.Empty

    Public Sub New()
        ' Goes through the shadowing BackColor property, so the inner text box item and the fill
        ' start white as well.
        Me.BackColor = Color.White
    End Sub

    Private Sub R_RadMaskedEditBox_Initialized(sender As Object, e As EventArgs) Handles MyBase.Initialized
        ' Mode setup happens only at run time; in the designer the mask and handlers are left
        ' untouched.
        If Not Me.DesignMode Then

            If _IsAmount Then
                Me.MaskType = Telerik.WinControls.UI.MaskType.Numeric

                ' The culture's decimal digits are used unless R_OverrideDecimalPlaces is True or
                ' R_DecimalPlaces is 0. With override False, places 2 and a culture of 3 digits,
                ' the mask is n3. With override True and places 4, it is n4. With places 0 it is
                ' n0 either way.
                If Not _OverrideDecimalPlaces And _DecimalPlaces <> 0 Then
                    Me.Mask = "n" & R_GlobalVar.CultureFormat.NumberFormat.NumberDecimalDigits
                Else
                    Me.Mask = "n" & _DecimalPlaces
                End If

                ' MaxLength is set again here because it bounds the integer digits checked on
                ' every text change.
                Me.MaskedEditBoxElement.TextBoxItem.MaxLength = _MaximumDigit

                m_TextBox = Me.MaskedEditBoxElement.TextBoxItem
                ' Subscribed here rather than through Handles, so only amount fields get the
                ' cancel-and-restore step.
                AddHandler Me.MaskedEditBoxElement.ValueChanging, AddressOf MaskedEditBoxElement_ValueChanging

            Else
                ' Non-amount fields get extra setup only when the mask type is email.
                If Me.MaskType = MaskType.EMail Then
                    ' TryCast gives Nothing for any other provider type, and then no error
                    ' provider is wired.
                    Dim lcMaskProvider = TryCast(Me.MaskedEditBoxElement.Provider, EMailMaskTextBoxProvider)
                    With lcMaskProvider
                        If Not lcMaskProvider Is Nothing Then
                            .ErrorProvider = _errProvider
                            If Not _Conductor Is Nothing Then
                                ' Only a plain conductor receives the error provider; a grid
                                ' conductor is not given one.
                                _Conductor.CollectErrorProvider(.ErrorProvider)
                            End If
                            .ErrorMessage = R_ExternalException.R_GetClassError("EFC048", "", "", "").ErrDescp
                        End If
                    End With
                End If
            End If

        End If
    End Sub

    Private Sub MaskedEditBoxElement_ValueChanging(sender As Object, e As Object)
        ' e is typed Object, so Cancel is set late-bound; when TextChanging left _IsCancel True,
        ' this value change is cancelled.
        e.Cancel = _IsCancel

        If _IsCancel Then
            ' The flag is reset before the value is restored, so it covers a single change, and
            ' any ValueChanging raised by the assignment sees False.
            _IsCancel = False
            CType(sender, RadMaskedEditBoxElement).Value = _OldValue
        End If
    End Sub

    Private Sub m_TextBox_TextChanging(sender As Object, e As Telerik.WinControls.TextChangingEventArgs) Handles m_TextBox.TextChanging
        ' Only the integer part counts: the text is split on the culture's decimal separator and
        ' its group separators are removed. With '.' and ',' and MaxLength 4, '12,345.67' becomes
        ' '12345', whose length 5 exceeds 4, so the change is cancelled; '1,234.5' gives '1234'
        ' and passes.
        Dim lcValue As String = e.NewValue.Split(R_GlobalVar.CultureFormat.NumberFormat.NumberDecimalSeparator).First
        lcValue = lcValue.Replace(R_GlobalVar.CultureFormat.NumberFormat.NumberGroupSeparator, "")
        If lcValue.Length > Me.MaskedEditBoxElement.TextBoxItem.MaxLength Then
            e.Cancel = True
            ' The previous text is kept so MaskedEditBoxElement_ValueChanging can put it back.
            _OldValue = e.OldValue
        End If
        ' Copied on every change, so an accepted change leaves the flag False.
        _IsCancel = e.Cancel
    End Sub
    

    Protected Overrides Sub OnEnabledChanged(e As EventArgs)
        MyBase.OnEnabledChanged(e)
        ' A disabled field gets a fixed ARGB (255, 244, 244, 235) on the text item, fill and
        ' border; enabling sets all three to white, replacing any color given through BackColor.
        If Not Me.Enabled Then
            Me.MaskedEditBoxElement.TextBoxItem.BackColor = Color.FromArgb(255, 244, 244, 235)
            Me.MaskedEditBoxElement.Fill.BackColor = Color.FromArgb(255, 244, 244, 235)
            Me.MaskedEditBoxElement.Border.BackColor = Color.FromArgb(255, 244, 244, 235)
        Else
            Me.MaskedEditBoxElement.TextBoxItem.BackColor = Color.White
            Me.MaskedEditBoxElement.Fill.BackColor = Color.White
            Me.MaskedEditBoxElement.Border.BackColor = Color.White
        End If
    End Sub

    Private Sub R_RadMaskedEditBox_LostFocus(sender As Object, e As System.EventArgs) Handles Me.LostFocus
        Dim lcMaskProvider As EMailMaskTextBoxProvider
        ' Any exception raised by the check is caught and discarded, so losing focus never throws
        ' from this handler.
        Try
            ' Only non-amount email fields with a plain conductor are checked; every other field
            ' leaves the error provider untouched.
            If Not _IsAmount And Me.MaskType = MaskType.EMail And Not _Conductor Is Nothing Then
                lcMaskProvider = TryCast(Me.MaskedEditBoxElement.Provider, EMailMaskTextBoxProvider)
                If Not lcMaskProvider Is Nothing Then
                    ' An invalid address shows the EFC048 class error text; a valid one clears the
                    ' error with an empty string.
                    If Not R_IsValid() Then
                        _errProvider.SetError(Me, R_ExternalException.R_GetClassError("EFC048", "", "", "").ErrDescp)
                    Else
                        _errProvider.SetError(Me, "")
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' True only for a non-amount email field whose provider accepts the current text; amount
    ''' fields and every other mask type return False.
    ''' </summary>
    Public Function R_IsValid() As Boolean
        If Not _IsAmount And Me.MaskType = MaskType.EMail Then
            Dim lcMaskProvider As EMailMaskTextBoxProvider = TryCast(Me.MaskedEditBoxElement.Provider, EMailMaskTextBoxProvider)

            If Not lcMaskProvider Is Nothing Then
                Return lcMaskProvider.Validate(Me.Text)
            End If
        End If

        Return False
    End Function
End Class
