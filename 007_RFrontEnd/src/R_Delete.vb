Option Compare Text

''' <summary>
''' Delete button of an R_Conductor: deletes the shown record. Enabled with data and access (letter D) when the
''' conductor is not adding or editing.
''' </summary>
<System.Drawing.ToolboxBitmap(GetType(Telerik.WinControls.UI.RadButton))>
Public Class R_Delete
    Inherits R_UpdSavBase

    Public Overrides Sub NotifyStatus(ByVal status As String, ByVal HasData As Boolean)
        Select Case LCase(status)
            Case "init", "add", "edit"
                Me.Enabled = False
            Case "normal", "save", "cancel", "remove"
                Me.Enabled = HasData AndAlso _HasAccess
        End Select
    End Sub

    Protected Overrides Sub R_CRUD_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not _Conductor Is Nothing Then
            _Conductor._DELETE()
        Else
            MsgBox("Conductor Source Can't Empty", MsgBoxStyle.Exclamation, "Warning")
        End If
    End Sub

End Class
