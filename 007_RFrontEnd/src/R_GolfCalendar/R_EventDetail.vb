' Dialog that edits an event's text: setting R_Event fills the text box and clones the event into
' R_NewEvent, OK writes the text onto that clone and closes with OK, and Cancel closes with
' Cancel. R_Event must be set before OK is pressed, since OK writes to the clone made then.
Namespace R_GolfCalendar
Public Class R_EventDetail
    Private _event As IEvent
    Private _newEvent As IEvent

    Public Sub New()
        InitializeComponent()
    End Sub

    Public ReadOnly Property R_NewEvent() As _
        IEvent
        Get
            Return Me._newEvent
        End Get
    End Property

    Public Property R_Event() As IEvent
        Get
            Return Me._event
        End Get
        Set(ByVal value As IEvent)
            Me._event = value
            Me.FillValue()
        End Set
    End Property

    Private Sub FillValue()
        Me.txtEventName.Text = Me._event.EventText
        ' Edits from OK go to this clone, not to _event, so the caller takes the result from
        ' R_NewEvent.
        Me._newEvent = Me._event.Clone()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOk.Click
        Me._newEvent.EventText = Me.txtEventName.Text
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
End Namespace
