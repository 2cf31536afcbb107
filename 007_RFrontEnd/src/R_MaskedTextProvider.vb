' Customizes numeric parsing for masked edit boxes. A character provider strips currency, percent,
' group-separator and space characters from typed text, parses what remains according to its
' numeric format type, and re-formats it with the mask and culture. A mask provider swaps that
' character provider into its base class through reflection, so text entered there goes through
' the interval branch. Option Compare Text makes the = string tests case-insensitive.
Option Compare Text

Imports Telerik.WinControls.UI

Friend Class R_NumericCharacterTextBoxProvider
    Inherits NumericCharacterTextBoxProvider

    ''' <summary>
    ''' Kept from the constructor because ParseTextCore branches on it for every parse.
    ''' </summary>
    Private numericType As RadNumericMaskFormatType

    Public Sub New(mask As String, culture As System.Globalization.CultureInfo, type As NumericCharacterTextBoxProvider.RadNumericMaskFormatType, owner As RadMaskedEditBoxElement)
        MyBase.New(mask, culture, type, owner)

        Me.numericType = type
    End Sub

    ''' <summary>
    ''' Reports Success and returns the re-formatted text. If any step throws, the hint becomes
    ''' UnavailableEditPosition, and the text stays empty when the parse itself failed.
    ''' </summary>
    Protected Overrides Function ParseTextCore(value As String, ByRef testPosition As Integer, ByRef resultHint As System.ComponentModel.MaskedTextResultHint) As String
        testPosition = 0
        resultHint = System.ComponentModel.MaskedTextResultHint.Success
        Dim formattedString As String = ""

        If (Not String.IsNullOrEmpty(Culture.NumberFormat.CurrencySymbol)) Then
            value = value.Replace(Culture.NumberFormat.CurrencySymbol, "")
        End If

        If (Not String.IsNullOrEmpty(Culture.NumberFormat.PercentSymbol)) Then
            value = value.Replace(Culture.NumberFormat.PercentSymbol, "")
        End If

        value = value.Trim()
        ' Blank input or a lone negative sign is treated as zero, so the parse below does not fail
        ' on it.
        If (String.IsNullOrEmpty(value) OrElse value = Culture.NumberFormat.NegativeSign) Then
            value = "0"
        End If

        ' Currency formats use their own group separator. Spaces are dropped too, so "1 234"
        ' becomes "1234".
        If (numericType = NumericCharacterTextBoxProvider.RadNumericMaskFormatType.CurrencyDecimal) Then
            value = value.Replace(Culture.NumberFormat.CurrencyGroupSeparator, "").Replace(" ", "")
        Else
            value = value.Replace(Culture.NumberFormat.NumberGroupSeparator, "").Replace(" ", "")
        End If

        Try
            Select Case numericType
                Case NumericCharacterTextBoxProvider.RadNumericMaskFormatType.Standard
                Case NumericCharacterTextBoxProvider.RadNumericMaskFormatType.CurrencyDecimal
                    ' Parentheses mark accounting-style negatives. "(1234.50)" is stripped and
                    ' becomes "-1234.50", while "(0.00)" has no nonzero digit and stays unsigned.
                    Dim isNegative As Boolean = (value.IndexOf("(") > -1)
                    value = value.Replace(Culture.NumberFormat.CurrencySymbol, "").Replace(Culture.NumberFormat.CurrencyDecimalSeparator, Culture.NumberFormat.NumberDecimalSeparator).Replace("(", "").Replace(")", "")
                    If (isNegative AndAlso value.IndexOfAny("123456789".ToCharArray()) > -1 AndAlso Not value.StartsWith(Culture.NumberFormat.NegativeSign)) Then
                        value = Culture.NumberFormat.NegativeSign + value
                    End If

                    formattedString = String.Format(Culture, "{0:" & Mask & "}", Decimal.Parse(value, Culture))
                Case NumericCharacterTextBoxProvider.RadNumericMaskFormatType.Integer
                    formattedString = String.Format(Culture, "{0:" & Mask & "}", Long.Parse(value, Culture))
                Case NumericCharacterTextBoxProvider.RadNumericMaskFormatType.Percent
                    Dim lf_value As Double = Double.Parse(value.Replace("%", ""), Culture)

                    ' The base class keeps the value in a private floatValue field. After both
                    ' assignments it holds the entered value divided by 100, so typing "12.5"
                    ' stores 0.125 before PercentageFloatValue is formatted.
                    Me.GetType().BaseType.GetField("floatValue", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).SetValue(Me, lf_value)
                    Me.GetType().BaseType.GetField("floatValue", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).SetValue(Me, lf_value / 100)

                    formattedString = String.Format(Culture, "{0:" & Mask & "}", PercentageFloatValue)
                Case NumericCharacterTextBoxProvider.RadNumericMaskFormatType.Decimal
                    formattedString = String.Format(Culture, "{0:" & Mask & "}", Decimal.Parse(value, Culture))
                ' This constant comes from the interval provider's enumeration. It is the branch
                ' that R_NumericMaskTextBoxProvider selects.
                Case IntervalNumericCharacterTextBoxProvider.RadNumericMaskFormatType.NumericInterval
                    formattedString = CDec(value).ToString(Mask, Culture)
            End Select

            formattedString = EnsureMinusSign(value, formattedString)
        Catch ex As Exception
            ' Failures are reported through the hint instead of propagating to the caller.
            resultHint = System.ComponentModel.MaskedTextResultHint.UnavailableEditPosition
        End Try

        Return formattedString
    End Function
End Class

Friend Class R_NumericMaskTextBoxProvider
    Inherits NumericMaskTextBoxProvider

    Public Sub New(mask As String, culture As System.Globalization.CultureInfo, owner As RadMaskedEditBoxElement)
        MyBase.New(mask, culture, owner)
        ' Replaces the base class's private provider field after base construction. As a result,
        ' this box's parsing goes through ParseTextCore above with the NumericInterval type.
        Me.GetType().BaseType.GetField("provider", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).SetValue(Me, New R_NumericCharacterTextBoxProvider(mask, culture, NumericCharacterTextBoxProvider.RadNumericMaskFormatType.NumericInterval, owner))
    End Sub

End Class
