Partial Public Class R_Golf2Course
    ''' <summary>
    ''' Booked slots of the given side, or of both sides with AllFlight. The reservation board
    ''' counts this tee time as taken while it is above 0.
    ''' </summary>
    Public Function Count(ByVal peWhichFlight As eWhichFlight) As Integer
        Return R_GetSlotCount(peWhichFlight)
    End Function
End Class
