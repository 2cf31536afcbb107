''' <summary>
''' Lets a user capture an image: a click opens R_TakingPictureForm as a modal dialog, centered and
''' owned by the containing form, and gives it a reference to this button. _SetImageData stores the
''' bytes that R_ImageData returns, and on OK they are raised through R_GetResult by reference, so a
''' handler may replace them. Any error is shown through the containing form, which must be an
''' R_FormBase.
''' </summary>
Public Class R_TakingPictureButton
    Inherits R_RadButton

    Private _oImageData As Byte()

    <System.ComponentModel.Browsable(False)>
    Public ReadOnly Property R_ImageData As Byte()
        Get
            Return _oImageData
        End Get
    End Property

    Public Event R_GetResult(ByRef poPictureResult As Byte())

    Private Sub R_TakingPictureButton_Click(sender As Object, e As EventArgs) Handles Me.Click
        Dim loEx As New R_Common.R_Exception
        Try
            Using loTakingPictureForm As New R_TakingPictureForm
            If loTakingPictureForm IsNot Nothing Then
                loTakingPictureForm.Owner = FindForm()
                loTakingPictureForm.goTakingPictureButton = Me
                loTakingPictureForm.StartPosition = FormStartPosition.CenterScreen
                If loTakingPictureForm.ShowDialog() = DialogResult.OK Then
                    RaiseEvent R_GetResult(_oImageData)
                End If
            End If
            End Using
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            CType(FindForm(), R_FormBase).R_DisplayException(loEx)
        End If
    End Sub

    Public Sub _SetImageData(ByVal poImageData As Byte())
        _oImageData = poImageData
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
End Class
