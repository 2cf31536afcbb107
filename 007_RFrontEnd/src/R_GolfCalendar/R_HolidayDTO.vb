' Names the holiday falling on a date given as an integer.
Namespace R_GolfCalendar
Public Class R_HolidayDTO
    Public Property HolidayDate As Integer
    Public Property HolidayName As String
End Class
End Namespace
