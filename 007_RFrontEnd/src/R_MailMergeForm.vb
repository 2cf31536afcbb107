''' <summary>
''' Shows a document read-only in richTxtView. fSetDataMailMerge must store the bytes before
''' R_Init_From_Master runs, because that handler loads them into the viewer. Maximizing the form
''' resets the zoom to 1:1.
''' </summary>
Public Class R_MailMergeForm
    Private oDocByte As Byte()
    Private goDoc As Object

    Friend Sub fSetDataMailMerge(ByVal poData As Object, ByVal poByte As Byte(), ByVal pcFilePath As String)
        goDoc = poData
        oDocByte = poByte
    End Sub

    Private Sub R_MailMergeForm_R_Init_From_Master(poParameter As Object) Handles Me.R_Init_From_Master
        With richTxtView
            .R_ReadOnly = True
        End With

        ' With no bytes supplied, the viewer stays empty rather than failing.
        If oDocByte IsNot Nothing Then
            richTxtView.R_SetDocument(oDocByte)
        End If
    End Sub

    Private Sub R_MailMergeForm_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Other resizes keep the current zoom.
        If Me.WindowState = FormWindowState.Maximized Then
            richTxtView.ScaleFactor = New Telerik.WinForms.Documents.Model.SizeF(1, 1)
        End If
    End Sub
End Class
