' Stand-in for the Crystal Reports runtime, namespace CrystalDecisions.Shared: export formats, object kinds, date
' part formats and the report's parameter fields.
Namespace CrystalDecisions.Shared

    Public Enum ExportFormatType
        CrystalReport = 1
        PortableDocFormat = 5
    End Enum

    Public Enum ReportObjectKind
        FieldObject = 1
        TextObject = 2
    End Enum

    Public Enum DayFormat
        NumericDay = 0
        LeadingZeroNumericDay = 1
    End Enum

    Public Enum MonthFormat
        NumericMonth = 0
        LeadingZeroNumericMonth = 1
        ShortMonth = 2
    End Enum

    Public Enum YearFormat
        ShortYear = 0
        LongYear = 1
    End Enum

    ''' <summary>
    ''' A parameter field of a report (ReportName "") or of one of its sub-reports.
    ''' </summary>
    Public Class ParameterField
        Friend Sub New(pcName As String, pcReportName As String)
            Name = pcName
            ReportName = pcReportName
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property ReportName As String
        ''' <summary>
        ''' The value given by SetParameterValue; Nothing while none is given.
        ''' </summary>
        Friend Property Value As Object
    End Class

    ''' <summary>
    ''' The parameter fields of a report and its sub-reports.
    ''' </summary>
    Public Class ParameterFields
        Inherits List(Of ParameterField)

        ''' <summary>
        ''' The field named pcName (any letter case) of the main report, or of the sub-report pcReportName;
        ''' Nothing when there is none.
        ''' </summary>
        Default Public Overloads ReadOnly Property Item(pcName As String, Optional pcReportName As String = "") As ParameterField
            Get
                Return Find(Function(x) String.Equals(x.Name, pcName, StringComparison.OrdinalIgnoreCase) AndAlso
                                        String.Equals(x.ReportName, pcReportName, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
    End Class

End Namespace
