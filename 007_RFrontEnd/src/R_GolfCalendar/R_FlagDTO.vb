' Flags a date, given as an integer, for full maintenance or day off.
Namespace R_GolfCalendar
Public Class R_FlagDTO
    Public Property FlagDate As Integer
    Public Property IsFullMaintenance As Boolean
    Public Property IsDayOff As Boolean
End Class
End Namespace
