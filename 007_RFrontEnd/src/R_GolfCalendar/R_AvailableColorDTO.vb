' Pairs an occupancy percentage with the color associated with it.
Namespace R_GolfCalendar
Public Class R_AvailableColorDTO
    Public Property PercentageOfAccupancy As Integer
    Public Property PercentageColor As Color
End Class
End Namespace
