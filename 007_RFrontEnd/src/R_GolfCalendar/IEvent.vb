' Calendar event contract: the date, colours, text and font, a sequence number, and flags for
' read-only, tooltip and status display, plus Clone returning another IEvent.
Namespace R_GolfCalendar
Public Interface IEvent
    Property EventDate() As DateTime
    Property EventColor() As Color
    Property EventText() As String
    Property EventFont() As Font
    Property EventTextColor() As Color
    Property SeqNo() As Integer
    Property ReadOnlyEvent() As Boolean
    Property TooltipEnabled() As Boolean
    Property IsStatusEvent() As Boolean
    Function Clone() As IEvent
End Interface

End Namespace
