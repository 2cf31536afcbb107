' A button that opens a modal scanning form. The form receives a reference to this button, and the
' scanned bytes are stored through _SetImageData. On OK the bytes are raised through R_GetResult.
' Any failure is collected into an R_Exception and shown by the hosting form.
Imports System.ComponentModel
Imports TwainDotNet
Imports TwainDotNet.TwainNative
Partial Public Class R_ScanButton
    Private _oImageData As Byte()

    Public Sub New()
        InitializeComponent()
    End Sub

    <Browsable(False)>
    Public ReadOnly Property R_ImageData As Byte()
        Get
            Return _oImageData
        End Get
    End Property
    ''' <summary>
    ''' Because the argument is ByRef and raised with the field itself, a handler that replaces the
    ''' array overwrites _oImageData.
    ''' </summary>
    Public Event R_GetResult(ByRef poPictureResult() As Byte)

    Private Sub R_ScanButton_Click(sender As Object, e As EventArgs) Handles Me.Click
        Dim loEx As New R_Common.R_Exception

        Try
            Using loForm As New R_ScanForm
            If loForm IsNot Nothing Then
                loForm.Owner = Me.FindForm
                ' The form gets this button so it can hand back image data before closing.
                loForm.goScanButton = Me
                loForm.StartPosition = FormStartPosition.CenterScreen
                Dim lcfResult As DialogResult = loForm.ShowDialog
                If lcfResult = DialogResult.OK Then
                    RaiseEvent R_GetResult(_oImageData)
                End If
            End If
            End Using


        Catch epex As TwainException
            ' A TWAIN cancel is reported as the EFC044 class error instead of the raw exception.
            If epex.ReturnCode = TwainResult.Cancel Then
                loEx.Add(R_ExternalException.R_GetClassError("EFC044", "", "", ""))
            Else
                loEx.Add(epex)
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            ' The hosting form must be an R_FormBase, because CType fails for any other form.
            CType(Me.FindForm, R_FormBase).R_DisplayException(loEx)
        End If
    End Sub

    ''' <summary>
    ''' Stores the bytes later exposed by R_ImageData and passed to R_GetResult.
    ''' </summary>
    Friend Sub _SetImageData(ByVal poImageData As Byte())
        _oImageData = poImageData
    End Sub
End Class
