' Plain note entry for the golf calendar that implements IEvent. By default it is editable, shows
' tooltips, has sequence number 1, and draws black 8-point Arial text on white.
Namespace R_GolfCalendar
Public Class NoteEvent
    Implements IEvent

    Public Property EventDate As DateTime Implements IEvent.EventDate
    Public Property EventColor As Color = Color.FromArgb(255, 255, 255) Implements IEvent.EventColor
    Public Property EventFont As Font = New Font("Arial", 8) Implements IEvent.EventFont
    Public Property EventText As String Implements IEvent.EventText
    Public Property EventTextColor As Color = Color.FromArgb(0, 0, 0) Implements IEvent.EventTextColor

    Public Property SeqNo As Integer = 1 Implements IEvent.SeqNo
    Public Property ReadOnlyEvent As Boolean = False Implements IEvent.ReadOnlyEvent
    Public Property TooltipEnabled As Boolean = True Implements IEvent.TooltipEnabled


    ''' <summary>
    ''' Copies every property into a new NoteEvent; the Font reference is shared with the copy
    ''' rather than duplicated.
    ''' </summary>
    Public Function Clone() As IEvent Implements IEvent.Clone
        Return New NoteEvent() With {
            .EventDate = EventDate,
            .EventColor = EventColor,
            .EventFont = EventFont,
            .EventText = EventText,
            .EventTextColor = EventTextColor,
            .SeqNo = SeqNo,
            .ReadOnlyEvent = ReadOnlyEvent,
            .TooltipEnabled = TooltipEnabled
        }
    End Function

    ''' <summary>
    ''' Always reads False and ignores assignments, so a note never counts as a status event.
    ''' </summary>
    Public Property IsStatusEvent As Boolean Implements IEvent.IsStatusEvent
        Get
            Return False
        End Get
        Set(value As Boolean)
        End Set
    End Property
End Class
End Namespace
