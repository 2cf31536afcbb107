Option Compare Text

''' <summary>
''' Find button of an R_Conductor: opens the form an R_Before_Open_Form handler gives, as a Find dialog; the record
''' chosen there (R_ILookUpAndFindButton) is fetched and shown by the conductor. Enabled with access when the
''' conductor is not adding or editing.
''' </summary>
<System.Drawing.ToolboxBitmap(GetType(Telerik.WinControls.UI.RadButton))>
Public Class R_Find
    Inherits R_UpdSavBase
    Implements R_ILookUpAndFindButton

    ''' <summary>
    ''' Handlers set the form to open and its initialisation parameter, both ByRef. If no handler
    ''' sets a form, the click opens nothing and shows nothing.
    ''' </summary>
    Public Event R_Before_Open_Form(ByRef poTargetForm As R_FormBase, ByRef poParameter As Object)

    Public Overrides Sub NotifyStatus(ByVal status As String, ByVal HasData As Boolean)
        Select Case LCase(status)
            Case "add", "edit"
                Me.Enabled = False
            ' Unlike Edit and Delete, Find needs only access, so it is enabled in init and with no
            ' data. Any other status leaves Enabled unchanged.
            Case "init", "normal", "save", "cancel", "remove"
                Me.Enabled = _HasAccess
        End Select
    End Sub

    Protected Overrides Sub R_CRUD_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim loTargetForm As R_FormBase = Nothing
        Dim loParameter As Object = Nothing
        ' Errors are collected and not thrown, so the Finally re-enables the owner and disposes
        ' the dialog before they are displayed.
        Dim loEx As New R_Common.R_Exception
        If _Conductor Is Nothing Then
            MsgBox("Conductor Source Can't Empty", MsgBoxStyle.Exclamation, "Warning")
            Exit Sub
        End If
        Try
            RaiseEvent R_Before_Open_Form(loTargetForm, loParameter)
            If loTargetForm IsNot Nothing Then
                loTargetForm.Owner = Me.FindForm()
                loTargetForm.StartPosition = FormStartPosition.CenterScreen
                CType(loTargetForm, R_IFormBase)._InitFromMaster(loParameter, R_eFormModel.Find, Me, Nothing)
                ' The owner stays disabled while the dialog is open. _ReturnLookUpAndFind and the
                ' Finally each enable it again.
                Me.FindForm().Enabled = False
                loTargetForm.ShowDialog()
            End If
        Catch ex As Exception
            loEx.Add(ex)
        Finally
            ' The owner is re-enabled and the form disposed only when a handler supplied a form.
            If loTargetForm IsNot Nothing Then
                Me.FindForm().Enabled = True
                loTargetForm.R_Dispose()
            End If
        End Try

        If loEx.Haserror Then
            ' The form that owns the button must be an R_FormBase, or this cast throws.
            CType(Me.FindForm(), R_FormBase).R_DisplayException(loEx)
        End If
    End Sub

    ''' <summary>
    ''' The find form calls this with the chosen record. The conductor fetches and shows it, and
    ''' this button is passed as the caller.
    ''' </summary>
    Private Sub _ReturnLookUpAndFind(ByVal poReturnObject As Object) Implements R_ILookUpAndFindButton._ReturnLookUpAndFind
        Me.FindForm().Enabled = True
        _Conductor.R_GetEntity(poReturnObject, Me)
    End Sub

End Class
