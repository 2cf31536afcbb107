' Holds reserved and available counts for one date given as an integer.
Namespace R_GolfCalendar
Public Class R_AvailableDTO
    Public Property AvailableDate As Integer
    Public Property Reserved As Integer
    Public Property Available As Integer
End Class
End Namespace
