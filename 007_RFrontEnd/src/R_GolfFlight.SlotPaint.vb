Partial Public Class R_GolfFlight
    ''' <summary>
    ''' Shared paint handler of the four slot panels (attached in the constructor). A panel holding
    ''' a slot is covered by it. An empty panel of a blocked flight shows the agent id in the
    ''' flight's text colour, where a booked slot shows its agent; _DisplayBlockAgent repaints the
    ''' panels after it sets those colours.
    ''' </summary>
    Private Sub PnlSlot_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
        If CType(sender, Control).Controls.Count > 0 OrElse Not _IsBlock OrElse String.IsNullOrWhiteSpace(_AgentId) Then
            Exit Sub
        End If

        Using loFont As New Font(Me.Font.FontFamily, 6.75F), loBrush As New SolidBrush(Me.ForeColor)
            e.Graphics.DrawString(_AgentId.Trim, loFont, loBrush, 0, 0)
        End Using
    End Sub
End Class
