''' <summary>
''' Writes log lines "time level type: text" to the System.Diagnostics trace listeners set in the
''' application's configuration.
''' </summary>
Public Class R_LoggerBase
    Private ReadOnly _cSource As String

    Public Sub New(ByVal poType As Type)
        _cSource = poType.FullName
    End Sub

    Private Sub _Write(ByVal pcLevel As String, ByVal pcText As String)
        Trace.WriteLine(String.Format("{0:yyyy-MM-dd HH:mm:ss} {1} {2}: {3}", Date.Now, pcLevel, _cSource, pcText))
    End Sub

    Public Sub Debug(ByVal pcText As String)
        _Write("DEBUG", pcText)
    End Sub

    Public Sub Info(ByVal pcText As String)
        _Write("INFO", pcText)
    End Sub

    Public Sub [Error](ByVal pcText As String)
        _Write("ERROR", pcText)
    End Sub

    Public Sub [Error](ByVal poException As Exception)
        _Write("ERROR", poException.ToString())
    End Sub
End Class
