' A toolbox button that starts adding a record. It enables or disables itself from status strings
' pushed in through NotifyStatus, and forwards clicks to the shared _Conductor's _ADD. On
' initialization it sets its caption and menu resource id, then applies language-based text.
Option Compare Text

<System.Drawing.ToolboxBitmap(GetType(Telerik.WinControls.UI.RadButton))> _
Public Class R_Add
    Inherits R_UpdSavBase

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Overrides Sub NotifyStatus(ByVal status As String, ByVal HasData As Boolean)
        ' Status matching ignores case, and an unrecognized status leaves Enabled unchanged.
        ' Adding is blocked while an add or edit is in progress; in every other listed status the
        ' button follows _HasAccess.
        Select Case LCase(status)
            Case "init"
                Me.Enabled = _HasAccess
            Case "add"
                Me.Enabled = False
            Case "edit"
                Me.Enabled = False
            Case "normal"
                Me.Enabled = _HasAccess
            Case "save"
                Me.Enabled = _HasAccess
            Case "cancel"
                Me.Enabled = _HasAccess
            Case "remove"
                Me.Enabled = _HasAccess

        End Select
    End Sub

    Protected Overrides Sub R_CRUD_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Without a conductor the click only shows a warning and starts nothing.
        If Not _Conductor Is Nothing Then
            _Conductor._ADD()
        Else
            MsgBox("Conductor Source Can't Empty", MsgBoxStyle.Exclamation, "Warning")
        End If
    End Sub

    Private Sub R_Add_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        ' This runs only at run time and only when a caption is already set, so an empty Text
        ' skips both the default caption and the language lookup.
        If Not Me.DesignMode AndAlso Not String.IsNullOrEmpty(DirectCast(Me, Global.Telerik.WinControls.UI.RadButtonBase).Text) Then
            If R_OverrideText = False Then
                DirectCast(Me, Global.Telerik.WinControls.UI.RadButtonBase).Text = "Add New"

                _ResourceIdMenu = "AddNew"

                R_RadControlExt.setTextLanguageBasedMenu(Me, Me)
            Else
                R_RadControlExt.setTextLanguageBased(Me, Me)
            End If
        End If
    End Sub
End Class
