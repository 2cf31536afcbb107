''' <summary>
''' Plain data holder for one tee time on a course date, with schedule flags and a left and right
''' flight. Each flight carries up to four player slots and its own request and check-in counts. The
''' three classes hold only public fields and no logic, so callers fill and read them directly.
''' </summary>
Public Class R_GolfDTO2Course
    Public CourseDate As String
    Public TeeTime As String
    Public TimeZone As R_GolfFlight.eTimeZone
    Public IsDayOff As Boolean
    Public IsCaptainTime As Boolean
    Public LeftFlight As R_GolfDTOFlight
    Public RightFlight As R_GolfDTOFlight
    ''' <summary>
    ''' The only flag given an explicit default; it is False, the same as the Boolean default.
    ''' </summary>
    Public IsAdditionalTeeTime As Boolean = False
    Public _IsRightClickOverwrite As Boolean
    Public _IsCaddyAssignment As Boolean
End Class

Public Class R_GolfDTOFlight
    Public Course As Integer
    Public CourseName As String
    Public IsMaintenance As Boolean
    Public Slot1 As R_GolfDTOSlot
    Public Slot2 As R_GolfDTOSlot
    Public Slot3 As R_GolfDTOSlot
    Public Slot4 As R_GolfDTOSlot
    Public IsBlock As Boolean
    Public AgentId As String
    Public IsCadyRequest As Boolean
    Public IsGolfCartRequest As Boolean
    Public CaddyId As String
    Public CaddyName As String
    ''' <summary>
    ''' These counts are plain integers; nothing here ties them to how many of Slot1 to Slot4 are
    ''' filled.
    ''' </summary>
    Public NumberOfPlayer As Integer
    Public NumberOfRequestCaddy As Integer
    Public NumberOfRequestCart As Integer
    Public NumberOfPlayerCI As Integer
    Public NumberOfPlayerCO As Integer
    Public NumberOfCaddy As Integer
    Public NumberOfCart As Integer
End Class

Public Class R_GolfDTOSlot
    Public ReservationName As String
    Public ReservationType As R_GolfSlot.eReservationType
    Public ReservationNumber As String
    Public NumberOfHoles As R_GolfSlot.eNumberOfHoles
    Public ReservationStatus As R_GolfSlot.eReservationStatus
    Public HoleSequence As Integer
    Public PlayerSequence As Integer
    Public PlayerStatus As R_GolfSlot.ePlayerStatus
    Public AgentId As String
    Public PlayerType As R_GolfSlot.ePlayerType
    Public PassportNo As String
    Public RateCode As String
    Public RateName As String
    Public RateType As R_GolfSlot.eRateType
    ''' <summary>
    ''' MemberId and the two player names start as empty strings, not Nothing like the other string
    ''' fields.
    ''' </summary>
    Public MemberId As String = ""
    Public PlayerFirstName As String = ""
    Public PlayerLastName As String = ""
    Public DiscountCardNo As String
    Public ReservedBy As String
    Public EventName As String
    Public Note As String
    Public IsCadyRequest As Boolean
End Class
