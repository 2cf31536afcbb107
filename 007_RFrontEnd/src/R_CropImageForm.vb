' Lets the user load a JPEG or PNG file, pick a region with an R_ImageFrame, and hand the cropped
' result back to the crop button as JPEG bytes. The owning button must be assigned through
' R_CropImageButton before the form is shown, because Load reads the frame colour and size limits
' from it and builds _Frame, which browsing and cropping then use. Crop closes the dialog with OK
' only when no error occurred.
Imports System.IO
Imports System.Drawing.Imaging
Imports R_Common
Imports LanreNixResources

Public Class R_CropImageForm
    Inherits R_FormBase

    Private _Image As Image = Nothing
    Private _Frame As R_ImageFrame = Nothing
    Private _CropImageButton As R_RadButton = Nothing
    ''' <summary>
    ''' Tracks only images loaded by browsing, so each new browse can dispose the previous one; an
    ''' image supplied through R_Image is never disposed here.
    ''' </summary>
    Private _BrowsedImage As Image = Nothing

    Public Property R_Image As Image
        Set(value As Image)
            _Image = value
        End Set
        Get
            Return _Image
        End Get
    End Property

    Public Property R_CropImageButton As R_RadButton
        Friend Set(value As R_RadButton)
            _CropImageButton = value
        End Set
        Get
            Return _CropImageButton
        End Get
    End Property


    Private Sub btnCrop_Click(sender As Object, e As EventArgs) Handles btnCrop.Click
        Dim loEx As New R_Exception
        Dim loImg() As Byte = Nothing

        Try
            ' The result must be generated before R_ImageResult is read; if it stays Nothing, no
            ' bytes are sent but the dialog still returns OK.
            _Frame.R_GenerateImage()

            If _CropImageButton IsNot Nothing AndAlso _Frame.R_ImageResult IsNot Nothing Then
                loImg = ConvertImageToBytes(_Frame.R_ImageResult)
                ' This cast throws unless the assigned button is actually an R_CropImageButton,
                ' and that exception is handled by the Catch below.
                Dim lobj = DirectCast(_CropImageButton, R_CropImageButton)
                lobj._SetImageData(loImg)
            End If

            DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            ' Any failure skips setting DialogResult, so the form stays open and shows the first
            ' error.
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            R_RadMessageBox.Show(loEx.ErrorList(0).ErrDescp)
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        Using loDiaglog As New OpenFileDialog()

        loDiaglog.InitialDirectory = Path.GetDirectoryName(My.Application.Info.DirectoryPath)
        loDiaglog.Filter = "Image Files|*.jpg;*.jpeg;*.png"
        If loDiaglog.ShowDialog() = DialogResult.OK Then
            If File.Exists(loDiaglog.FileName) Then
                Try
                    ' Copying into a new Bitmap lets the Using dispose the file-backed image,
                    ' releasing the lock GDI+ keeps on the file.
                    Using loFile As Image = Image.FromFile(loDiaglog.FileName)
                        _Image = New Bitmap(loFile)
                    End Using
                    pbImage.Image = _Image
                    _Frame.SetPictureBox(pbImage)
                    If _BrowsedImage IsNot Nothing Then _BrowsedImage.Dispose()
                    _BrowsedImage = _Image
                Catch ex As Exception
                    R_RadMessageBox.Show(ex.Message)
                End Try
            End If
        End If
        End Using
    End Sub

    Private Sub R_CropImageForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim loTemp As R_ICropImage = CType(_CropImageButton, R_ICropImage)

        ' The frame starts at offset 10,10, sized to the button's R_FrameSize.
        _Frame = New R_ImageFrame(New Rectangle(10, 10, loTemp.R_FrameSize.Width, loTemp.R_FrameSize.Height))
        _Frame.R_FrameColor = loTemp.R_FrameColor
        _Frame.R_FrameSize = loTemp.R_FrameSize
        _Frame.R_FrameMaxSize = loTemp.R_FrameMaxSize
        _Frame.R_FrameMinSize = loTemp.R_FrameMinSize

        loTemp = Nothing
    End Sub

    Private Function ConvertImageToBytes(poImage As Image) As [Byte]()
        Dim loEx As New R_Exception
        Dim ByteArray As Byte() = Nothing

        Try
            Dim stream = New MemoryStream()
            ' The image is always saved as JPEG, whatever the source format.
            poImage.Save(stream, ImageFormat.Jpeg)
            ByteArray = stream.ToArray()
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' Rethrows the collected error so the Catch in btnCrop_Click reports it.
        loEx.ThrowExceptionIfErrors()

        Return ByteArray
    End Function

    Private Function ConvertBytesToImage(poBytes As Byte()) As Image
        Dim loEx As New R_Exception
        Dim loRtn As Image = Nothing

        Try
            Using ms As MemoryStream = New MemoryStream(poBytes)
                loRtn = Image.FromStream(ms)
            End Using
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

        Return loRtn
    End Function
End Class
