' Pairs a calendar event with its date and on-screen drawing area.
Namespace R_GolfCalendar
Friend Class CalendarEvent
    Public Property EventArea As Drawing.Rectangle
    Public Property [Event] As IEvent
    Public Property CalendarDate As Date
End Class
End Namespace
