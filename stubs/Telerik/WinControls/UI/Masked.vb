' Stand-in for the masked editing of the third-party WinForms UI library that R_FrontEnd is built on
' (namespace Telerik.WinControls.UI): a text box element whose mask provider filters the typed characters, reads
' the value the text stands for and writes a value back as formatted text.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace Telerik.WinControls.UI

    ''' <summary>
    ''' Unlike the library's MaskType, this stub has no Standard, IP or Regex member, so only None,
    ''' DateTime, Numeric, EMail and FreeFormDateTime can be chosen.
    ''' </summary>
    Public Enum MaskType
        None
        DateTime
        Numeric
        EMail
        FreeFormDateTime
    End Enum

    ''' <summary>Data of a value change that handlers may cancel.</summary>
    Public Class ValueChangingEventArgs
        Inherits CancelEventArgs

        Public Sub New(poOldValue As Object, poNewValue As Object)
            OldValue = poOldValue
            NewValue = poNewValue
        End Sub

        Public ReadOnly Property OldValue As Object
        Public ReadOnly Property NewValue As Object
    End Class

    Public Delegate Sub ValueChangingEventHandler(sender As Object, e As ValueChangingEventArgs)

    ''' <summary>What a mask provider does for its RadMaskedEditBoxElement.</summary>
    Public Interface IMaskProvider
        ReadOnly Property Culture As CultureInfo
        ReadOnly Property Mask As String
        ''' <summary>The value the element's text stands for; setting it writes the formatted text.</summary>
        Property Value As Object
        Function AcceptsChar(pcChar As Char) As Boolean
        Function Validate(pcText As String) As Boolean
    End Interface

#Region "Numeric"
    ''' <summary>
    ''' Parses typed numeric text (currency and percent symbols, group separators, accounting parentheses) and formats
    ''' it with Mask (a .NET numeric format such as "n2", "c", "p").
    ''' </summary>
    Public Class NumericCharacterTextBoxProvider

        Public Enum RadNumericMaskFormatType
            None
            Standard
            Currency
            CurrencyDecimal
            Percent
            [Integer]
            [Decimal]
            NumericInterval
        End Enum

        Private floatValue As Double
        Private ReadOnly _Mask As String
        Private ReadOnly _Culture As CultureInfo
        Private ReadOnly _NumericType As RadNumericMaskFormatType

        Public Sub New(mask As String, culture As CultureInfo, numericType As RadNumericMaskFormatType, owner As RadMaskedEditBoxElement)
            _Mask = mask
            _Culture = If(culture, CultureInfo.CurrentCulture)
            _NumericType = numericType
            Me.Owner = owner
        End Sub

        Public ReadOnly Property Owner As RadMaskedEditBoxElement

        Public ReadOnly Property Mask As String
            Get
                Return _Mask
            End Get
        End Property

        Public ReadOnly Property Culture As CultureInfo
            Get
                Return _Culture
            End Get
        End Property

        Public ReadOnly Property NumericType As RadNumericMaskFormatType
            Get
                Return _NumericType
            End Get
        End Property

        ''' <summary>The last percent parsed, as a fraction (15 % gives 0.15).</summary>
        Public ReadOnly Property PercentageFloatValue As Double
            Get
                Return floatValue
            End Get
        End Property

        ''' <summary>The formatted text of the number in value; Nothing when it is no number.</summary>
        Public Function ParseText(value As String) As String
            Dim liPosition As Integer
            Dim leHint As MaskedTextResultHint
            Dim lcResult As String = ParseTextCore(If(value, ""), liPosition, leHint)
            Return If(leHint = MaskedTextResultHint.Success, lcResult, Nothing)
        End Function

        Protected Overridable Function ParseTextCore(value As String, ByRef testPosition As Integer, ByRef resultHint As MaskedTextResultHint) As String
            testPosition = 0
            resultHint = MaskedTextResultHint.Success
            Dim loFormat As NumberFormatInfo = Culture.NumberFormat
            Dim llNegative As Boolean = value.Contains("(")
            value = value.Replace(loFormat.CurrencySymbol, "").Replace(loFormat.PercentSymbol, "").Replace("(", "").Replace(")", "")
            value = value.Replace(loFormat.NumberGroupSeparator, "").Replace(loFormat.CurrencyGroupSeparator, "").Replace(" ", "").Trim()
            If value = "" OrElse value = loFormat.NegativeSign Then value = "0"
            If llNegative AndAlso Not value.StartsWith(loFormat.NegativeSign) Then value = loFormat.NegativeSign & value
            Dim lnValue As Decimal
            If Not Decimal.TryParse(value, NumberStyles.Number, Culture, lnValue) Then
                resultHint = MaskedTextResultHint.UnavailableEditPosition
                Return ""
            End If
            If _NumericType = RadNumericMaskFormatType.Percent Then
                floatValue = CDbl(lnValue) / 100
                Return EnsureMinusSign(value, String.Format(Culture, "{0:" & Mask & "}", floatValue))
            End If
            Return EnsureMinusSign(value, String.Format(Culture, "{0:" & Mask & "}", lnValue))
        End Function

        ''' <summary>Keeps the minus of a typed negative zero (for example "-0"), which formatting drops.</summary>
        Protected Function EnsureMinusSign(value As String, formattedValue As String) As String
            Dim lcMinus As String = Culture.NumberFormat.NegativeSign
            If value.Trim().StartsWith(lcMinus) AndAlso Not formattedValue.Contains(lcMinus) AndAlso Not formattedValue.Contains("(") Then Return lcMinus & formattedValue
            Return formattedValue
        End Function
    End Class

    ''' <summary>The numeric provider for NumericInterval masks.</summary>
    Public Class IntervalNumericCharacterTextBoxProvider
        Inherits NumericCharacterTextBoxProvider

        Public Sub New(mask As String, culture As CultureInfo, owner As RadMaskedEditBoxElement)
            MyBase.New(mask, culture, RadNumericMaskFormatType.NumericInterval, owner)
        End Sub
    End Class

    ''' <summary>
    ''' The provider of MaskType.Numeric: digits, separators, signs and symbols may be typed; the value is the Decimal
    ''' (for "p" masks the fraction) its NumericCharacterTextBoxProvider reads from the text.
    ''' </summary>
    Public Class NumericMaskTextBoxProvider
        Implements IMaskProvider

        Private provider As NumericCharacterTextBoxProvider
        Private ReadOnly _Owner As RadMaskedEditBoxElement

        Public Sub New(mask As String, culture As CultureInfo, owner As RadMaskedEditBoxElement)
            _Owner = owner
            provider = New NumericCharacterTextBoxProvider(mask, culture, FormatTypeOf(mask), owner)
        End Sub

        Private Shared Function FormatTypeOf(pcMask As String) As NumericCharacterTextBoxProvider.RadNumericMaskFormatType
            Select Case Char.ToLowerInvariant(If(pcMask, "n").FirstOrDefault())
                Case "c"c
                    Return NumericCharacterTextBoxProvider.RadNumericMaskFormatType.Currency
                Case "p"c
                    Return NumericCharacterTextBoxProvider.RadNumericMaskFormatType.Percent
                Case "d"c
                    Return NumericCharacterTextBoxProvider.RadNumericMaskFormatType.Integer
                Case Else
                    Return NumericCharacterTextBoxProvider.RadNumericMaskFormatType.Decimal
            End Select
        End Function

        Public ReadOnly Property Culture As CultureInfo Implements IMaskProvider.Culture
            Get
                Return provider.Culture
            End Get
        End Property

        Public ReadOnly Property Mask As String Implements IMaskProvider.Mask
            Get
                Return provider.Mask
            End Get
        End Property

        Public Property Value As Object Implements IMaskProvider.Value
            Get
                Dim lcText As String = provider.ParseText(_Owner.TextBoxItem.Text)
                If lcText Is Nothing Then Return Nothing
                If provider.NumericType = NumericCharacterTextBoxProvider.RadNumericMaskFormatType.Percent Then Return CDec(provider.PercentageFloatValue)
                Return Decimal.Parse(lcText.Replace(Culture.NumberFormat.CurrencySymbol, ""), NumberStyles.Number Or NumberStyles.AllowParentheses, Culture)
            End Get
            Set(value As Object)
                Dim lnValue As Decimal = 0
                If TypeOf value Is String Then
                    Dim lcText As String = provider.ParseText(CStr(value))
                    _Owner.TextBoxItem.Text = If(lcText, CStr(value))
                    Return
                End If
                If value IsNot Nothing AndAlso Not IsDBNull(value) Then lnValue = Convert.ToDecimal(value, Culture)
                _Owner.TextBoxItem.Text = String.Format(Culture, "{0:" & Mask & "}", lnValue)
            End Set
        End Property

        Public Function AcceptsChar(pcChar As Char) As Boolean Implements IMaskProvider.AcceptsChar
            Dim loFormat As NumberFormatInfo = Culture.NumberFormat
            Return Char.IsDigit(pcChar) OrElse (loFormat.NumberDecimalSeparator & loFormat.NumberGroupSeparator & loFormat.NegativeSign &
                                                loFormat.CurrencySymbol & loFormat.PercentSymbol & "()").Contains(pcChar)
        End Function

        Public Function Validate(pcText As String) As Boolean Implements IMaskProvider.Validate
            Return provider.ParseText(pcText) IsNot Nothing
        End Function
    End Class
#End Region

#Region "E-mail"
    ''' <summary>
    ''' The provider of MaskType.EMail: any text; Validate checks the address form, and writing a value shows the
    ''' ErrorMessage through ErrorProvider on the owning control while the text is no address.
    ''' </summary>
    Public Class EMailMaskTextBoxProvider
        Implements IMaskProvider

        Private ReadOnly _Owner As RadMaskedEditBoxElement
        Private ReadOnly _Culture As CultureInfo

        Public Sub New(culture As CultureInfo, owner As RadMaskedEditBoxElement)
            _Culture = culture
            _Owner = owner
        End Sub

        Public Property ErrorProvider As ErrorProvider
        Public Property ErrorMessage As String = "Invalid e-mail address"

        Public ReadOnly Property Culture As CultureInfo Implements IMaskProvider.Culture
            Get
                Return _Culture
            End Get
        End Property

        Public ReadOnly Property Mask As String Implements IMaskProvider.Mask
            Get
                Return ""
            End Get
        End Property

        Public Property Value As Object Implements IMaskProvider.Value
            Get
                Return _Owner.TextBoxItem.Text
            End Get
            Set(value As Object)
                _Owner.TextBoxItem.Text = Convert.ToString(value)
                Dim loControl As Control = If(_Owner.ElementTree Is Nothing, Nothing, _Owner.ElementTree.Control)
                If ErrorProvider IsNot Nothing AndAlso loControl IsNot Nothing Then
                    ErrorProvider.SetError(loControl, If(_Owner.TextBoxItem.Text = "" OrElse Validate(_Owner.TextBoxItem.Text), "", ErrorMessage))
                End If
            End Set
        End Property

        Public Function AcceptsChar(pcChar As Char) As Boolean Implements IMaskProvider.AcceptsChar
            Return Not Char.IsWhiteSpace(pcChar)
        End Function

        Public Function Validate(pcText As String) As Boolean Implements IMaskProvider.Validate
            Return Regex.IsMatch(If(pcText, ""), "^[^@\s]+@[^@\s]+\.[^@\s]+$")
        End Function
    End Class
#End Region

#Region "Dates"
    ''' <summary>The provider of MaskType.DateTime: the text is the date in Mask (a .NET date format).</summary>
    Public Class MaskDateTimeProvider
        Implements IMaskProvider

        Private ReadOnly _Mask As String
        Private ReadOnly _Culture As CultureInfo
        Private ReadOnly _Owner As RadMaskedEditBoxElement

        Public Sub New(mask As String, culture As CultureInfo, owner As RadMaskedEditBoxElement)
            _Mask = If(String.IsNullOrEmpty(mask), "d", mask)
            _Culture = If(culture, CultureInfo.CurrentCulture)
            _Owner = owner
        End Sub

        Public ReadOnly Property TextBoxItem As RadTextBoxItem
            Get
                Return _Owner.TextBoxItem
            End Get
        End Property

        Public ReadOnly Property Culture As CultureInfo Implements IMaskProvider.Culture
            Get
                Return _Culture
            End Get
        End Property

        Public ReadOnly Property Mask As String Implements IMaskProvider.Mask
            Get
                Return _Mask
            End Get
        End Property

        ''' <summary>A Date, or Nothing while the text is no date.</summary>
        Public Property Value As Object Implements IMaskProvider.Value
            Get
                Dim ldDate As Date
                If TryParse(TextBoxItem.Text, ldDate) Then Return ldDate
                Return Nothing
            End Get
            Set(value As Object)
                If value Is Nothing OrElse IsDBNull(value) Then
                    TextBoxItem.Text = ""
                ElseIf TypeOf value Is Date Then
                    TextBoxItem.Text = CDate(value).ToString(_Mask, _Culture)
                Else
                    TextBoxItem.Text = Convert.ToString(value)
                End If
            End Set
        End Property

        ''' <summary>The text read in the mask's format.</summary>
        Protected Overridable Function TryParse(pcText As String, ByRef pdDate As Date) As Boolean
            Return Date.TryParseExact(If(pcText, "").Trim(), _Mask, _Culture, DateTimeStyles.AllowWhiteSpaces, pdDate)
        End Function

        Public Function AcceptsChar(pcChar As Char) As Boolean Implements IMaskProvider.AcceptsChar
            ' This stub accepts any printable character, whereas the library's date-time mask
            ' edits the date part by part rather than taking free text.
            Return Not Char.IsControl(pcChar)
        End Function

        Public Function Validate(pcText As String) As Boolean Implements IMaskProvider.Validate
            Dim ldDate As Date
            Return TryParse(pcText, ldDate)
        End Function
    End Class

    ''' <summary>The provider of MaskType.FreeFormDateTime: text in the mask's format or any date the culture reads.</summary>
    Public Class FreeFormDateTimeProvider
        Inherits MaskDateTimeProvider

        Public Sub New(mask As String, culture As CultureInfo, owner As RadMaskedEditBoxElement)
            MyBase.New(mask, culture, owner)
        End Sub

        Protected Overrides Function TryParse(pcText As String, ByRef pdDate As Date) As Boolean
            Return MyBase.TryParse(pcText, pdDate) OrElse Date.TryParse(If(pcText, ""), Culture, DateTimeStyles.AllowWhiteSpaces, pdDate)
        End Function
    End Class
#End Region

    ''' <summary>
    ''' A text box element with a mask. With a provider (any MaskType but None) it takes the typed characters itself
    ''' (so MaxLength does not cut typing short), raises ValueChanging (which may cancel and put the old value back)
    ''' and ValueChanged when the typed text stands for another value, and formats the text when the box is left.
    ''' </summary>
    Public Class RadMaskedEditBoxElement
        Inherits RadTextBoxElement

        Private _MaskType As MaskType
        Private _Mask As String
        Private _Culture As CultureInfo
        Private _Provider As IMaskProvider
        Private _LastValue As Object
        Private _SettingValue As Boolean

        Public Event ValueChanging As ValueChangingEventHandler
        Public Event ValueChanged As EventHandler

        Protected Overrides Sub CreateChildElements()
            MyBase.CreateChildElements()
            AddHandler TextBoxItem.KeyPress, AddressOf TextBox_KeyPress
            AddHandler TextBoxItem.TextChanged, AddressOf TextBox_TextChanged
            AddHandler TextBoxItem.LostFocus, Sub(s, e) FormatText()
        End Sub

        Public Property EnableMouseWheel As Boolean = True

        Public Property Culture As CultureInfo
            Get
                Return If(_Culture, CultureInfo.CurrentCulture)
            End Get
            Set(value As CultureInfo)
                _Culture = value
                CreateProvider()
            End Set
        End Property

        Public Property Mask As String
            Get
                Return _Mask
            End Get
            Set(value As String)
                _Mask = value
                CreateProvider()
            End Set
        End Property

        Public Property MaskType As MaskType
            Get
                Return _MaskType
            End Get
            Set(value As MaskType)
                _MaskType = value
                CreateProvider()
            End Set
        End Property

        Public ReadOnly Property Provider As IMaskProvider
            Get
                Return _Provider
            End Get
        End Property

        ''' <summary>Makes the provider of MaskType and shows the current value through it.</summary>
        Private Sub CreateProvider()
            Dim loValue As Object = Value
            Select Case _MaskType
                Case MaskType.Numeric
                    _Provider = New NumericMaskTextBoxProvider(If(String.IsNullOrEmpty(_Mask), "n0", _Mask), Culture, Me)
                Case MaskType.EMail
                    _Provider = New EMailMaskTextBoxProvider(Culture, Me)
                Case MaskType.DateTime
                    _Provider = New MaskDateTimeProvider(_Mask, Culture, Me)
                Case MaskType.FreeFormDateTime
                    _Provider = New FreeFormDateTimeProvider(_Mask, Culture, Me)
                Case Else
                    _Provider = Nothing
            End Select
            SetValueCore(loValue)
        End Sub

        ''' <summary>The provider's value (the text without one).</summary>
        Public Property Value As Object
            Get
                Return If(_Provider Is Nothing, CObj(TextBoxItem.Text), _Provider.Value)
            End Get
            Set(value As Object)
                Dim loArgs As New ValueChangingEventArgs(Me.Value, value)
                RaiseEvent ValueChanging(Me, loArgs)
                If loArgs.Cancel Then Return
                Dim loOld As Object = Me.Value
                SetValueCore(value)
                If Not Object.Equals(loOld, Me.Value) Then RaiseEvent ValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Private Sub SetValueCore(poValue As Object)
            _SettingValue = True
            If _Provider Is Nothing Then TextBoxItem.Text = Convert.ToString(poValue) Else _Provider.Value = poValue
            _SettingValue = False
            _LastValue = Value
        End Sub

        ''' <summary>Writes the current value back as formatted text.</summary>
        Public Sub FormatText()
            If _Provider IsNot Nothing AndAlso _Provider.Value IsNot Nothing Then SetValueCore(_Provider.Value)
        End Sub

        Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs)
            If _Provider Is Nothing OrElse Char.IsControl(e.KeyChar) OrElse e.Handled Then Return
            e.Handled = True
            If Not _Provider.AcceptsChar(e.KeyChar) OrElse TextBoxItem.ReadOnly Then Return
            Dim loBox As HostedTextBoxBase = TextBoxItem.TextBoxControl
            Dim liStart As Integer = loBox.SelectionStart
            Dim lcNew As String = loBox.Text.Remove(liStart, loBox.SelectionLength).Insert(liStart, e.KeyChar)
            TextBoxItem.Text = lcNew
            If loBox.Text = lcNew Then loBox.SelectionStart = liStart + 1
        End Sub

        Private Sub TextBox_TextChanged(sender As Object, e As EventArgs)
            If _SettingValue OrElse _Provider Is Nothing Then Return
            Dim loNew As Object = _Provider.Value
            If Object.Equals(loNew, _LastValue) Then Return
            Dim loArgs As New ValueChangingEventArgs(_LastValue, loNew)
            RaiseEvent ValueChanging(Me, loArgs)
            If loArgs.Cancel Then
                SetValueCore(_LastValue)
                Return
            End If
            _LastValue = loNew
            RaiseEvent ValueChanged(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>A text box with a mask (see RadMaskedEditBoxElement).</summary>
    Public Class RadMaskedEditBox
        Inherits RadTextBoxBase

        Protected Overrides Function CreateTextBoxElement() As RadTextBoxElement
            Return New RadMaskedEditBoxElement()
        End Function

        Public ReadOnly Property MaskedEditBoxElement As RadMaskedEditBoxElement
            Get
                Return DirectCast(TextBoxElement, RadMaskedEditBoxElement)
            End Get
        End Property

        Public Property Mask As String
            Get
                Return MaskedEditBoxElement.Mask
            End Get
            Set(value As String)
                MaskedEditBoxElement.Mask = value
            End Set
        End Property

        Public Property MaskType As MaskType
            Get
                Return MaskedEditBoxElement.MaskType
            End Get
            Set(value As MaskType)
                MaskedEditBoxElement.MaskType = value
            End Set
        End Property
    End Class

End Namespace
