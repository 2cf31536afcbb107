' Holds one shared R_LoggerBase, created once by the shared constructor for this type, which
' ReportEngine returns from GetLog. The private constructor prevents instances.
Imports R_Common
Public Class ReportEngineLogger
#Region "Variables"
    Private Shared loLogger As R_LoggerBase
#End Region

#Region "Constructor"
    Private Sub New()
    End Sub
#End Region

#Region "Public Shared Property"
    ''' <summary>
    ''' Logger object for R_ReportEngine
    ''' </summary>
    Public Shared ReadOnly Property Log() As R_LoggerBase
        Get
            Return loLogger
        End Get
    End Property

    Shared Sub New()
        loLogger = New R_LoggerBase(GetType(ReportEngineLogger))
    End Sub
#End Region
End Class

Public Enum eReportOutput
    Pdf
    Rpt
End Enum
