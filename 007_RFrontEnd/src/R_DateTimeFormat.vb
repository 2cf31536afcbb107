' Parses a custom date or time format pattern into enum settings for each field: day, month, year,
' separator, field order, hour, minute, second and 12- or 24-hour base. It stores them in shared
' fields that the rest of the assembly reads through the Friend properties. It also hands out
' fixed lists of pattern, separator and rounding choices wrapped in R_FormatValue. Option Compare
' Text makes the Select Case token matching below case-insensitive.
Option Compare Text

Public Class R_DateTimeFormat
#Region "Enum Collection"
    ''' <summary>
    ''' Every enum here starts at 1, so a zero value matches no named member.
    ''' </summary>
    Public Enum R_eDayFormat
        LeadingZeroNumericDay = 1
        NumericDay = 2
        LongDay = 3
        ShortDay = 4
    End Enum

    Public Enum R_eMonthFormat
        LeadingZeroNumericMonth = 1
        NumericMonth = 2
        LongMonth = 3
        ShortMonth = 4
    End Enum

    Public Enum R_eDateSeparator
        Hyphen = 1
        Slash = 2
    End Enum
    Public Enum R_eDateOrder
        DayMonthYear = 1
        MonthDayYear = 2
        YearMonthDay = 3
    End Enum
    Public Enum R_eYearFormat
        LongYear = 1
        ShortYear = 2
    End Enum

    Public Enum R_eHourFormat
        LeadingZeroNumericHour = 1
        NumericHour = 2
    End Enum

    Public Enum R_eMinuteFormat
        LeadingZeroNumericMinute = 1
        NumericMinute = 2
    End Enum

    Public Enum R_eSecondFormat
        LeadingZeroNumericSecond = 1
        NumericSecond = 2
    End Enum
    Public Enum R_eTimeBaseFormat
        HalfDay = 1
        FullDay = 2
    End Enum
#End Region

    ''' <summary>
    ''' Shared state for the whole application domain. These starting values hold until
    ''' R_GetFormatDateEnum or R_GetFormatTimeEnum overwrites them, and each later call overwrites
    ''' them again.
    ''' </summary>
    Private Shared _DayEnumValue As R_eDayFormat = R_eDayFormat.LeadingZeroNumericDay
    Private Shared _MonthEnumValue As R_eMonthFormat = R_eMonthFormat.LeadingZeroNumericMonth
    Private Shared _YearEnumValue As R_eYearFormat = R_eYearFormat.LongYear

    Private Shared _Separator As R_eDateSeparator = R_eDateSeparator.Hyphen
    Private Shared _DateOrder As R_eDateOrder = R_eDateOrder.DayMonthYear

    Private Shared _HourEnumValue As R_eHourFormat = R_eHourFormat.LeadingZeroNumericHour
    Private Shared _MinuteEnumValue As R_eMinuteFormat = R_eMinuteFormat.LeadingZeroNumericMinute
    Private Shared _SecondEnumValue As R_eSecondFormat = R_eSecondFormat.LeadingZeroNumericSecond
    Private Shared _TimeBaseEnumValue As R_eTimeBaseFormat = R_eTimeBaseFormat.HalfDay

    ''' <summary>
    ''' The read-only views below have no setters; the only writers are the two parsing subs in this
    ''' class.
    ''' </summary>
    Friend Shared ReadOnly Property R_DayEnum As R_eDayFormat
        Get
            Return _DayEnumValue
        End Get
    End Property

    Friend Shared ReadOnly Property R_MonthEnum As R_eMonthFormat
        Get
            Return _MonthEnumValue
        End Get
    End Property

    Friend Shared ReadOnly Property R_YearEnum As R_eYearFormat
        Get
            Return _YearEnumValue
        End Get
    End Property

    Friend Shared ReadOnly Property R_SeparatorFormat As R_eDateSeparator
        Get
            Return _Separator
        End Get
    End Property

    Friend Shared ReadOnly Property R_OrderFormat As R_eDateOrder
        Get
            Return _DateOrder
        End Get
    End Property

    Friend Shared ReadOnly Property R_HourEnum As R_eHourFormat
        Get
            Return _HourEnumValue
        End Get
    End Property

    Friend Shared ReadOnly Property R_MinuteEnum As R_eMinuteFormat
        Get
            Return _MinuteEnumValue
        End Get
    End Property

    Friend Shared ReadOnly Property R_SecondEnum As R_eSecondFormat
        Get
            Return _SecondEnumValue
        End Get
    End Property

    Friend Shared ReadOnly Property R_TimeBaseEnum As R_eTimeBaseFormat
        Get
            Return _TimeBaseEnumValue
        End Get
    End Property

    ''' <summary>
    ''' Builds a new list on each call, so a caller's changes do not affect later calls. Each entry
    ''' wraps one date pattern, such as "dd-MMM-yyyy", in OFORMAT.
    ''' </summary>
    Public Shared Function R_GetAvailableShortDateFormat() As List(Of R_FormatValue)
        Dim lcReturn As New List(Of R_FormatValue)

        lcReturn.Add(New R_FormatValue With {.OFORMAT = "M/d/yyyy"})
        lcReturn.Add(New R_FormatValue With {.OFORMAT = "M/d/yy"})
        lcReturn.Add(New R_FormatValue With {.OFORMAT = "MM/dd/yy"})
        lcReturn.Add(New R_FormatValue With {.OFORMAT = "MM/dd/yyyy"})
        lcReturn.Add(New R_FormatValue With {.OFORMAT = "yy/MM/dd"})
        lcReturn.Add(New R_FormatValue With {.OFORMAT = "yyyy-MM-dd"})
        lcReturn.Add(New R_FormatValue With {.OFORMAT = "dd-MMM-yy"})
        lcReturn.Add(New R_FormatValue With {.OFORMAT = "dd/MM/yyyy"})
        lcReturn.Add(New R_FormatValue With {.OFORMAT = "dd/MM/yy"})
        lcReturn.Add(New R_FormatValue With {.OFORMAT = "d-MMM-yy"})
        lcReturn.Add(New R_FormatValue With {.OFORMAT = "d-MMM-yyyy"})
        lcReturn.Add(New R_FormatValue With {.OFORMAT = "dd-MMM-yyyy"})

        Return lcReturn
    End Function

    Public Shared Function R_GetAvailableLongDateFormat() As List(Of R_FormatValue)
        Dim lcReturn As New List(Of R_FormatValue)

        lcReturn.Add(New R_FormatValue With {.OFORMAT = "dddd, MMMM d, yyyy"})
        lcReturn.Add(New R_FormatValue With {.OFORMAT = "MMMM d, yyyy"})
        lcReturn.Add(New R_FormatValue With {.OFORMAT = "dddd, d MMMM, yyyy"})
        lcReturn.Add(New R_FormatValue With {.OFORMAT = "d MMMM, yyyy"})

        Return lcReturn
    End Function

    ''' <summary>
    ''' These entries are single separator characters rather than date or time patterns.
    ''' </summary>
    Public Shared Function R_GetAvailableNumberFormat() As List(Of R_FormatValue)
        Dim lcReturn As New List(Of R_FormatValue)

        lcReturn.Add(New R_FormatValue With {.OFORMAT = "."})
        lcReturn.Add(New R_FormatValue With {.OFORMAT = ","})

        Return lcReturn
    End Function

    Public Shared Function R_GetAvailableShortTimeFormat() As List(Of R_FormatValue)
        Dim lcReturn As New List(Of R_FormatValue)

        lcReturn.Add(New R_FormatValue With {.OFORMAT = "h:mm tt"})
        lcReturn.Add(New R_FormatValue With {.OFORMAT = "hh:mm tt"})
        lcReturn.Add(New R_FormatValue With {.OFORMAT = "H:mm"})
        lcReturn.Add(New R_FormatValue With {.OFORMAT = "HH:mm"})
        Return lcReturn
    End Function

    Public Shared Function R_GetAvailableLongTimeFormat() As List(Of R_FormatValue)
        Dim lcReturn As New List(Of R_FormatValue)

        lcReturn.Add(New R_FormatValue With {.OFORMAT = "h:mm:ss tt"})
        lcReturn.Add(New R_FormatValue With {.OFORMAT = "hh:mm:ss tt"})
        lcReturn.Add(New R_FormatValue With {.OFORMAT = "H:mm:ss"})
        lcReturn.Add(New R_FormatValue With {.OFORMAT = "HH:mm:ss"})
        Return lcReturn
    End Function

    ''' <summary>
    ''' These entries are rounding direction names, carried in the same OFORMAT wrapper.
    ''' </summary>
    Public Shared Function R_GetAvailableRoundingMethod() As List(Of R_FormatValue)
        Dim lcReturn As New List(Of R_FormatValue)

        lcReturn.Add(New R_FormatValue With {.OFORMAT = "Up"})
        lcReturn.Add(New R_FormatValue With {.OFORMAT = "Down"})
        lcReturn.Add(New R_FormatValue With {.OFORMAT = "UpDown"})
        Return lcReturn
    End Function
    ''' <summary>
    ''' Receives a lower-cased day token. Any token not listed, including an empty one, falls back
    ''' to LeadingZeroNumericDay.
    ''' </summary>
    Private Shared Function R_GetDayEnum(pcStringFormat As String) As R_eDayFormat
        Select Case pcStringFormat
            Case "d"
                Return R_eDayFormat.NumericDay
            Case "dd"
                Return R_eDayFormat.LeadingZeroNumericDay
            Case "ddd"
                Return R_eDayFormat.ShortDay
            Case "dddd"
                Return R_eDayFormat.LongDay
            Case Else
                Return R_eDayFormat.LeadingZeroNumericDay
        End Select
    End Function
    ''' <summary>
    ''' Month tokens arrive lower-cased, so "MMM" becomes "mmm" and maps to ShortMonth. Unknown
    ''' tokens fall back to the two-digit month.
    ''' </summary>
    Private Shared Function R_GetMonthEnum(pcStringFormat As String) As R_eMonthFormat

        Select Case pcStringFormat
            Case "m"
                Return R_eMonthFormat.NumericMonth
            Case "mm"
                Return R_eMonthFormat.LeadingZeroNumericMonth
            Case "mmm"
                Return R_eMonthFormat.ShortMonth
            Case "mmmm"
                Return R_eMonthFormat.LongMonth
            Case Else
                Return R_eMonthFormat.LeadingZeroNumericMonth
        End Select

    End Function
    ''' <summary>
    ''' Only "yy" yields ShortYear; every other token, including "yyyy", gives LongYear.
    ''' </summary>
    Private Shared Function R_GetYearEnum(pcStringFormat As String) As R_eYearFormat

        Select Case pcStringFormat
            Case "yy"
                Return R_eYearFormat.ShortYear
            Case "yyyy"
                Return R_eYearFormat.LongYear
            Case Else
                Return R_eYearFormat.LongYear
        End Select


    End Function

    ''' <summary>
    ''' Splits the pattern on its separator, picks the field order from where the day and month
    ''' parts sit, then maps each part to its enum. For example, "dd-MMM-yyyy" splits into dd, MMM
    ''' and yyyy with Hyphen; day at index 0 gives DayMonthYear, and the parts give
    ''' LeadingZeroNumericDay, ShortMonth and LongYear.
    ''' </summary>
    Friend Shared Sub R_GetFormatDateEnum(pcStringFormat As String)
        Dim lcString As String
        Dim lacDateArray() As String

        ' A hyphen anywhere wins. Any other pattern is split on slashes; if it has neither
        ' character, the whole string becomes one part.
        If pcStringFormat.Contains("-") Then
            lacDateArray = pcStringFormat.Split("-")
            _Separator = R_eDateSeparator.Hyphen
        Else
            lacDateArray = pcStringFormat.Split("/")
            _Separator = R_eDateSeparator.Slash
        End If


        Dim lnDayIndexOrder As Integer
        Dim lnMonthIndexOrder As Integer

        ' FindIndex returns -1 when no part holds the letter.
        lnDayIndexOrder = Array.FindIndex(lacDateArray, Function(c) c.ToLower.Contains("d"))
        lnMonthIndexOrder = Array.FindIndex(lacDateArray, Function(c) c.ToLower.Contains("m"))

        ' Day is tested first. "MM/dd/yy" has month at 0 and gives MonthDayYear. "yyyy-MM-dd" has
        ' day at 2 and month at 1, so it falls to YearMonthDay, as does any pattern that starts
        ' with neither.
        If lnDayIndexOrder = 0 Then
            _DateOrder = R_eDateOrder.DayMonthYear
        ElseIf lnMonthIndexOrder = 0 Then
            _DateOrder = R_eDateOrder.MonthDayYear
        Else
            _DateOrder = R_eDateOrder.YearMonthDay
        End If

        ' A d, m and y part must each be present, because the first matching part is dereferenced
        ' directly and a missing one throws instead of keeping the old value.
        lcString = (From x In lacDateArray Where x.ToLower.Contains("d") Select x).FirstOrDefault.ToString.ToLower
        _DayEnumValue = R_GetDayEnum(lcString)

        lcString = (From x In lacDateArray Where x.ToLower.Contains("m") Select x).FirstOrDefault.ToString.ToLower
        _MonthEnumValue = R_GetMonthEnum(lcString)

        lcString = (From x In lacDateArray Where x.ToLower.Contains("y") Select x).FirstOrDefault.ToString.ToLower
        _YearEnumValue = R_GetYearEnum(lcString)
    End Sub

    Private Shared Function R_GetHourEnum(pcStringFormat As String) As R_eHourFormat
        Select Case pcStringFormat
            Case "h"
                Return R_eHourFormat.NumericHour
            Case "hh"
                Return R_eHourFormat.LeadingZeroNumericHour
            Case Else
                Return R_eHourFormat.LeadingZeroNumericHour
        End Select
    End Function
    Private Shared Function R_GetMinuteEnum(pcStringFormat As String) As R_eMinuteFormat
        Select Case pcStringFormat
            Case "m"
                Return R_eMinuteFormat.NumericMinute
            Case "mm"
                Return R_eMinuteFormat.LeadingZeroNumericMinute
            Case Else
                Return R_eMinuteFormat.LeadingZeroNumericMinute
        End Select
    End Function
    Private Shared Function R_GetSecondEnum(pcStringFormat As String) As R_eSecondFormat
        Select Case pcStringFormat
            Case "s"
                Return R_eSecondFormat.NumericSecond
            Case "ss"
                Return R_eSecondFormat.LeadingZeroNumericSecond
            Case Else
                Return R_eSecondFormat.LeadingZeroNumericSecond
        End Select
    End Function

    ''' <summary>
    ''' Splits on colons: the first part is the hour, the second holds the minutes and possibly a
    ''' space and the AM/PM token, and the last part decides seconds and the hour base. The pattern
    ''' needs at least one colon, because index 1 is read unconditionally.
    ''' </summary>
    Friend Shared Sub R_GetFormatTimeEnum(pcStringFormat As String)
        Dim lcString As String
        Dim lacTimeArray() As String
        Dim llArray() As String

        lacTimeArray = pcStringFormat.Split(":")

        ' Lower-casing turns "H" and "HH" into "h" and "hh", so the hour enum records only the
        ' digit count; 12 versus 24 hours comes from the "t" check below.
        lcString = lacTimeArray(0).ToLower

        _HourEnumValue = R_GetHourEnum(lcString)

        If Not String.IsNullOrEmpty(lacTimeArray(1)) Then
            ' For "h:mm tt" the last part is "mm tt", the same as index 1; for "HH:mm:ss" it is
            ' "ss".
            Dim lcLastPart As String = lacTimeArray(lacTimeArray.Length - 1)

            If lacTimeArray(1).Contains(" ") Then
                llArray = lacTimeArray(1).Split(" ")


                lcString = (From x In llArray Where x.ToLower.Contains("m") Select x).FirstOrDefault.ToString.ToLower

                _MinuteEnumValue = R_GetMinuteEnum(lcString)
            Else
                ' This token is passed without lower-casing, yet "MM" still matches "mm" under
                ' Option Compare Text.
                _MinuteEnumValue = R_GetMinuteEnum(lacTimeArray(1))
            End If

            ' When the last part has no "s", the second format keeps its previous value, as
            ' happens after parsing "HH:mm".
            If lcLastPart.ToLower.Contains("s") Then
                llArray = lcLastPart.Split(" ")

                lcString = (From x In llArray Where x.ToLower.Contains("s") Select x).FirstOrDefault.ToString.ToLower

                _SecondEnumValue = R_GetSecondEnum(lcString)
            End If

            ' For "h:mm tt" the result is NumericHour, LeadingZeroNumericMinute and HalfDay.
            ' "HH:mm:ss" has no "t" in its last part and gives FullDay.
            If lcLastPart.ToLower.Contains("t") Then
                _TimeBaseEnumValue = R_eTimeBaseFormat.HalfDay
            Else
                _TimeBaseEnumValue = R_eTimeBaseFormat.FullDay
            End If
        End If
    End Sub
End Class

''' <summary>
''' A serializable wrapper for one option string, used by every list returned above.
''' </summary>
<Serializable()> Public Class R_FormatValue
    Public Property OFORMAT As String
End Class
