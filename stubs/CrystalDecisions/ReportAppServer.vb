' Stand-in for the Crystal Reports runtime, namespaces CrystalDecisions.ReportAppServer.*: the report client document
' object model through which field objects get their display formats (date, time and number), which the exports use.
Imports System.Globalization
Imports ReportDocument = CrystalDecisions.CrystalReports.Engine.ReportDocument
Imports CrystalDecisions.ReportAppServer.Controllers
Imports CrystalDecisions.ReportAppServer.DataDefModel
Imports CrystalDecisions.ReportAppServer.ReportDefModel

Namespace CrystalDecisions.ReportAppServer.DataDefModel
    ''' <summary>
    ''' Locale ids (Windows LCIDs).
    ''' </summary>
    Public Enum CeLocale
        ''' <summary>
        ''' Only three locales exist in this stub; the Crystal Reports CeLocale enum lists many
        ''' more.
        ''' </summary>
        ceLocaleEnglish = 1033
        ceLocaleJapanese = 1041
        ceLocaleIndonesian = 1057
    End Enum

    Public Enum CrFieldValueTypeEnum
        crFieldValueTypeStringField
        crFieldValueTypeNumberField
        crFieldValueTypeDateField
        crFieldValueTypeDateTimeField
        crFieldValueTypeTimeField
        crFieldValueTypeBooleanField
    End Enum
End Namespace

Namespace CrystalDecisions.ReportAppServer.ReportDefModel

#Region "Enums"
    Public Enum CrReportObjectKindEnum
        crReportObjectKindField
        crReportObjectKindText
    End Enum

    Public Enum CrDateTimeOrderEnum
        crDateTimeOrderDateThenTime
        crDateTimeOrderTimeThenDate
        crDateTimeOrderDateOnly
        crDateTimeOrderTimeOnly
    End Enum

    Public Enum CrDateOrderEnum
        crDateOrderYearMonthDay
        crDateOrderDayMonthYear
        crDateOrderMonthDayYear
    End Enum

    Public Enum CrHourFormatEnum
        crHourFormatNumericHour
        crHourFormatNoLeadingZeroNumericHour
    End Enum

    Public Enum CrMinuteFormatEnum
        crMinuteFormatNumericMinute
        crMinuteFormatNoLeadingZeroNumericMinute
    End Enum

    Public Enum CrSecondFormatEnum
        crSecondFormatNumericSecond
        crSecondFormatNoSecond
    End Enum

    Public Enum CrTimeBaseEnum
        crTimeBase12Hour
        crTimeBase24Hour
    End Enum
#End Region

#Region "Objects"
    Public Class ReportObject
        Public Property Name As String
        Public Property Kind As CrReportObjectKindEnum
    End Class

    Public Class ReportObjects
        Inherits List(Of ReportObject)
    End Class

    Public Interface ISCRFieldObject
        Property FieldValueType As CrFieldValueTypeEnum
        ReadOnly Property FieldFormat As FieldFormat
    End Interface

    ''' <summary>
    ''' A data field of a report table, with its value type and display format.
    ''' </summary>
    Public Class FieldObject
        Inherits ReportObject
        Implements ISCRFieldObject

        Public Sub New()
            Kind = CrReportObjectKindEnum.crReportObjectKindField
        End Sub

        Public Property FieldValueType As CrFieldValueTypeEnum Implements ISCRFieldObject.FieldValueType
        Public ReadOnly Property FieldFormat As New FieldFormat Implements ISCRFieldObject.FieldFormat

        ''' <summary>
        ''' The value as this field shows it: with the system default format (current culture) unless
        ''' CommonFormat.EnableSystemDefault is False, then with the date, time or number format.
        ''' </summary>
        Friend Function FormatValue(poValue As Object) As String
            If poValue Is Nothing OrElse IsDBNull(poValue) Then Return ""
            Dim llDefault As Boolean = FieldFormat.CommonFormat.EnableSystemDefault
            If TypeOf poValue Is Date Then
                Dim ldValue As Date = CDate(poValue)
                If llDefault Then
                    Return ldValue.ToString(If(FieldValueType = CrFieldValueTypeEnum.crFieldValueTypeDateField, "d",
                                            If(FieldValueType = CrFieldValueTypeEnum.crFieldValueTypeTimeField, "t", "g")), CultureInfo.CurrentCulture)
                End If
                Dim lcDate As String = FieldFormat.DateFormat.Format(ldValue)
                Dim lcTime As String = FieldFormat.TimeFormat.Format(ldValue)
                Select Case If(FieldValueType = CrFieldValueTypeEnum.crFieldValueTypeTimeField, CrDateTimeOrderEnum.crDateTimeOrderTimeOnly, FieldFormat.DateTimeFormat.DateTimeOrder)
                    Case CrDateTimeOrderEnum.crDateTimeOrderDateOnly : Return lcDate
                    Case CrDateTimeOrderEnum.crDateTimeOrderTimeOnly : Return lcTime
                    Case CrDateTimeOrderEnum.crDateTimeOrderTimeThenDate : Return lcTime & " " & lcDate
                    Case Else : Return lcDate & " " & lcTime
                End Select
            End If
            If Not llDefault AndAlso FieldValueType = CrFieldValueTypeEnum.crFieldValueTypeNumberField AndAlso
               TypeOf poValue Is IConvertible AndAlso Not TypeOf poValue Is String Then
                Return FieldFormat.NumericFormat.Format(Convert.ToDecimal(poValue))
            End If
            Return Convert.ToString(poValue, CultureInfo.CurrentCulture)
        End Function
    End Class
#End Region

#Region "Formats"
    Public MustInherit Class FormatPart
        Friend Function Copy() As FormatPart
            Return DirectCast(MemberwiseClone(), FormatPart)
        End Function
    End Class

    ''' <summary>
    ''' The display format of a field.
    ''' </summary>
    Public Class FieldFormat
        Public Property CommonFormat As New CommonFieldFormat
        Public Property DateTimeFormat As New DateTimeFieldFormat
        Public Property DateFormat As New DateFieldFormat
        Public Property TimeFormat As New TimeFieldFormat
        Public Property NumericFormat As New NumericFieldFormat

        ''' <summary>
        ''' Copies every part of this format into poTarget (as copies when plDeep, else shared).
        ''' </summary>
        Public Sub CopyTo(poTarget As FieldFormat, plDeep As Boolean)
            For Each loProperty As Reflection.PropertyInfo In GetType(FieldFormat).GetProperties
                Dim loPart As FormatPart = DirectCast(loProperty.GetValue(Me), FormatPart)
                loProperty.SetValue(poTarget, If(plDeep, loPart.Copy, loPart))
            Next
        End Sub
    End Class

    Public Class CommonFieldFormat
        Inherits FormatPart
        Public Property EnableSystemDefault As Boolean = True
    End Class

    Public Class DateTimeFieldFormat
        Inherits FormatPart
        Public Property DateTimeOrder As CrDateTimeOrderEnum
    End Class

    Public Class DateFieldFormat
        Inherits FormatPart
        Public Property DayFormat As [Shared].DayFormat
        Public Property MonthFormat As [Shared].MonthFormat
        Public Property YearFormat As [Shared].YearFormat = [Shared].YearFormat.LongYear
        Public Property DateFirstSeparator As String = "/"
        Public Property DateSecondSeparator As String = "/"
        Public Property DateOrder As CrDateOrderEnum

        Friend Function Format(pdValue As Date) As String
            Dim lcDay As String = pdValue.Day.ToString(If(DayFormat = [Shared].DayFormat.LeadingZeroNumericDay, "00", "0"))
            Dim lcMonth As String = If(MonthFormat = [Shared].MonthFormat.ShortMonth, pdValue.ToString("MMM", CultureInfo.CurrentCulture),
                                       pdValue.Month.ToString(If(MonthFormat = [Shared].MonthFormat.LeadingZeroNumericMonth, "00", "0")))
            Dim lcYear As String = If(YearFormat = [Shared].YearFormat.ShortYear, (pdValue.Year Mod 100).ToString("00"), pdValue.Year.ToString)
            Select Case DateOrder
                Case CrDateOrderEnum.crDateOrderDayMonthYear : Return lcDay & DateFirstSeparator & lcMonth & DateSecondSeparator & lcYear
                Case CrDateOrderEnum.crDateOrderMonthDayYear : Return lcMonth & DateFirstSeparator & lcDay & DateSecondSeparator & lcYear
                Case Else : Return lcYear & DateFirstSeparator & lcMonth & DateSecondSeparator & lcDay
            End Select
        End Function
    End Class

    Public Class TimeFieldFormat
        Inherits FormatPart
        Public Property HourMinuteSeparator As String = ":"
        Public Property MinuteSecondSeparator As String = ":"
        Public Property AMString As String = "AM"
        Public Property PMString As String = "PM"
        Public Property HourFormat As CrHourFormatEnum
        Public Property MinuteFormat As CrMinuteFormatEnum
        Public Property SecondFormat As CrSecondFormatEnum
        Public Property TimeBase As CrTimeBaseEnum = CrTimeBaseEnum.crTimeBase24Hour

        Friend Function Format(pdValue As Date) As String
            Dim ll12Hour As Boolean = TimeBase = CrTimeBaseEnum.crTimeBase12Hour
            Dim liHour As Integer = If(ll12Hour, (pdValue.Hour + 11) Mod 12 + 1, pdValue.Hour)
            Dim lcText As String = liHour.ToString(If(HourFormat = CrHourFormatEnum.crHourFormatNumericHour, "00", "0")) & HourMinuteSeparator &
                                   pdValue.Minute.ToString(If(MinuteFormat = CrMinuteFormatEnum.crMinuteFormatNumericMinute, "00", "0"))
            If SecondFormat <> CrSecondFormatEnum.crSecondFormatNoSecond Then lcText &= MinuteSecondSeparator & pdValue.Second.ToString("00")
            Return If(ll12Hour, lcText & " " & If(pdValue.Hour < 12, AMString, PMString), lcText)
        End Function
    End Class

    Public Class NumericFieldFormat
        Inherits FormatPart
        Public Property DecimalSymbol As String = "."
        Public Property NDecimalPlaces As Integer = 2
        Public Property EnableUseLeadZero As Boolean = True
        Public Property ThousandsSeparator As Boolean = True
        Public Property ThousandSymbol As String = ","
        ''' <summary>
        ''' Shown for zero instead of the number; Nothing shows the number.
        ''' </summary>
        Public Property ZeroValueString As String

        Friend Function Format(pnValue As Decimal) As String
            If pnValue = 0 AndAlso ZeroValueString IsNot Nothing Then Return ZeroValueString
            Dim lcText As String = Math.Abs(pnValue).ToString("N" & NDecimalPlaces, CultureInfo.InvariantCulture)
            lcText = lcText.Replace(",", vbNullChar).Replace(".", DecimalSymbol).Replace(vbNullChar, If(ThousandsSeparator, ThousandSymbol, ""))
            If Not EnableUseLeadZero AndAlso lcText.StartsWith("0" & DecimalSymbol) Then lcText = lcText.Substring(1)
            Return If(pnValue < 0, "-", "") & lcText
        End Function
    End Class
#End Region

End Namespace

Namespace CrystalDecisions.ReportAppServer.Controllers
    ''' <summary>
    ''' The field objects of one report (main or sub-report).
    ''' </summary>
    Public Class ReportObjectController
        Private ReadOnly _oReport As ReportDocument

        Friend Sub New(poReport As ReportDocument)
            _oReport = poReport
        End Sub

        Public Function GetReportObjectsByKind(peKind As CrReportObjectKindEnum) As ReportObjects
            Dim loResult As New ReportObjects
            ' Only the field definitions of the tables' columns are searched, so
            ' crReportObjectKindText gives an empty list in this stub even when the layout has a
            ' title and headings, while Crystal Reports returns the report's text objects for that
            ' kind.
            loResult.AddRange(_oReport._AllColumns.Select(Function(c) c.Definition).Where(Function(x) x.Kind = peKind))
            Return loResult
        End Function

        ''' <summary>
        ''' Puts poNew in the place of poOld.
        ''' </summary>
        Public Sub Modify(poOld As ReportObject, poNew As ReportObject)
            For Each loColumn In _oReport._AllColumns.Where(Function(c) c.Definition Is poOld)
                loColumn.Definition = DirectCast(poNew, ReportDefModel.FieldObject)
            Next
        End Sub
    End Class

    Public Class ReportDefController
        Friend Sub New(poReport As ReportDocument)
            ReportObjectController = New ReportObjectController(poReport)
        End Sub
        Public ReadOnly Property ReportObjectController As ReportObjectController
    End Class

    Public Class SubreportClientDocument
        Friend Sub New(poReport As ReportDocument)
            ReportDefController = New ReportDefController(poReport)
        End Sub
        Public ReadOnly Property ReportDefController As ReportDefController
    End Class

    Public Class SubreportController
        Private ReadOnly _oReport As ReportDocument

        Friend Sub New(poReport As ReportDocument)
            _oReport = poReport
        End Sub

        ''' <summary>
        ''' The sub-report named pcName (any letter case); Nothing when there is none.
        ''' </summary>
        Public Function GetSubreport(pcName As String) As SubreportClientDocument
            Dim loSub As ReportDocument = _oReport.Subreports.FirstOrDefault(Function(x) String.Equals(x.Name, pcName, StringComparison.OrdinalIgnoreCase))
            Return If(loSub Is Nothing, Nothing, New SubreportClientDocument(loSub))
        End Function
    End Class
End Namespace

Namespace CrystalDecisions.ReportAppServer.ClientDoc
    Public Interface ISCDReportClientDocument
        Property LocaleID As CeLocale
        Property PreferredViewingLocaleID As CeLocale
        Property ProductLocaleID As CeLocale
        ReadOnly Property SubreportController As SubreportController
        ReadOnly Property ReportDefController As ReportDefController
    End Interface

    Friend Class ReportClientDocument
        Implements ISCDReportClientDocument

        Friend Sub New(poReport As ReportDocument)
            SubreportController = New SubreportController(poReport)
            ReportDefController = New ReportDefController(poReport)
        End Sub

        ''' <summary>
        ''' The three locale ids are only stored in this stub: FieldObject.FormatValue and the
        ''' format parts format with the current culture whatever these hold, whereas in Crystal
        ''' Reports the report client document's locale governs how the report's dates and numbers
        ''' are formatted.
        ''' </summary>
        Public Property LocaleID As CeLocale = CeLocale.ceLocaleEnglish Implements ISCDReportClientDocument.LocaleID
        Public Property PreferredViewingLocaleID As CeLocale = CeLocale.ceLocaleEnglish Implements ISCDReportClientDocument.PreferredViewingLocaleID
        Public Property ProductLocaleID As CeLocale = CeLocale.ceLocaleEnglish Implements ISCDReportClientDocument.ProductLocaleID
        Public ReadOnly Property SubreportController As SubreportController Implements ISCDReportClientDocument.SubreportController
        Public ReadOnly Property ReportDefController As ReportDefController Implements ISCDReportClientDocument.ReportDefController
    End Class
End Namespace
