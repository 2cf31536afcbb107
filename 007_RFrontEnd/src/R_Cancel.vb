' A toolbox button that abandons an add or edit in progress. NotifyStatus enables it only for the
' "add" and "edit" statuses, and a click forwards to the shared _Conductor's _CANCEL. Its caption
' and menu resource id come from the R_Text enumeration value at initialization, unless
' R_OverrideText keeps the designer's own text.
Option Compare Text

<System.Drawing.ToolboxBitmap(GetType(Telerik.WinControls.UI.RadButton))> _
Public Class R_Cancel
    Inherits R_UpdSavBase

    Private _eText As R_eText.R_TextCancel = R_eText.R_TextCancel.Cancel
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DefaultValue(0)> _
    <System.ComponentModel.Category("Sollania FrontEnd Library")> _
    <System.ComponentModel.Description("Text enumeration for this button")> _
    Property R_Text() As R_eText.R_TextCancel
        Set(ByVal value As R_eText.R_TextCancel)
            _eText = value
            ' With R_OverrideText set, the value is still stored in _eText, but the visible
            ' caption is left as typed.
            If R_OverrideText = True Then
                Exit Property
            End If
            DirectCast(Me, Global.Telerik.WinControls.UI.RadButtonBase).Text = value.ToString
        End Set
        Get
            Return _eText
        End Get
    End Property

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Overrides Sub NotifyStatus(ByVal status As String, ByVal HasData As Boolean)
        ' Unlike the add button, this does not consult _HasAccess. The button is on only while an
        ' add or edit is pending, and any unrecognized status leaves Enabled as it was.
        Select Case LCase(status)
            Case "init"
                Me.Enabled = False
            Case "add"
                Me.Enabled = True
            Case "edit"
                Me.Enabled = True
            Case "normal"
                Me.Enabled = False
            Case "save"
                Me.Enabled = False
            Case "cancel"
                Me.Enabled = False
            Case "remove"
                Me.Enabled = False
        End Select
    End Sub

    Protected Overrides Sub R_CRUD_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not _Conductor Is Nothing Then
            _Conductor._CANCEL()
        Else
            MsgBox("Conductor Source Can't Empty", MsgBoxStyle.Exclamation, "Warning")
        End If
    End Sub

    Private Sub R_Cancel_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        If Not Me.DesignMode AndAlso Not String.IsNullOrEmpty(DirectCast(Me, Global.Telerik.WinControls.UI.RadButtonBase).Text) Then
            If R_OverrideText = False Then
                DirectCast(Me, Global.Telerik.WinControls.UI.RadButtonBase).Text = _eText.ToString

                ' The enumeration name doubles as the resource id passed on to
                ' setTextLanguageBasedMenu, so the caption and the lookup key always match the
                ' chosen R_Text value.
                _ResourceIdMenu = _eText.ToString

                R_RadControlExt.setTextLanguageBasedMenu(Me, Me)
            Else
                R_RadControlExt.setTextLanguageBased(Me, Me)
            End If
        End If
    End Sub
End Class
