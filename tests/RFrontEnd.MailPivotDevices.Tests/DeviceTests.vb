Imports System.IO
Imports R_FrontEnd
Imports Telerik.WinControls.UI
Imports Xunit

''' <summary>
''' The scanner, camera and crop buttons each hand a JPEG to their R_GetResult handler.
''' </summary>
<Collection("UI")>
Public Class DeviceTests

    ''' <summary>
    ''' Checks the FF D8 start-of-image marker that every JPEG begins with, then decodes the bytes;
    ''' if no handler ran, pbData is Nothing and the indexing throws.
    ''' </summary>
    Private Shared Function Jpeg(pbData As Byte()) As Bitmap
        Assert.True(pbData(0) = &HFF AndAlso pbData(1) = &HD8, "not a JPEG")
        Return New Bitmap(New MemoryStream(pbData))
    End Function

    <Fact>
    Public Sub ScanButton_ScansAPage_AndReturnsItAsJpeg()
        Dim loButton As New R_ScanButton
        Dim lbResult As Byte() = Nothing
        ' R_GetResult passes the array ByRef, and the handler keeps it for the size check.
        AddHandler loButton.R_GetResult, Sub(ByRef pbData As Byte()) lbResult = pbData
        ' Run hosts the button and clicks it; the scan form, the first modal, gets the first
        ' answer, and the next modal gets OK.
        Ui.Run(loButton, AddressOf loButton.PerformClick,
               Sub(f)
                   Ui.Find(Of RadButton)(f, "rrbScan").PerformClick()
                   ' The scanned page arrives later, so messages are pumped until the preview
                   ' holds an image, for at most 20 s.
                   Ui.WaitFor(Function() Ui.Find(Of PictureBox)(f, "PictureBox1").Image IsNot Nothing)
                   Ui.Find(Of RadButton)(f, "rrbSave").PerformClick()
               End Sub,
               Sub(f) f.DialogResult = DialogResult.OK)
        Assert.Equal(New Size(2481, 3507), Jpeg(lbResult).Size)
    End Sub

    <Fact>
    Public Sub ScanForm_ScanCancelledAtTheScanner_ShowsTheError_AndReturnsNothing()
        Dim loButton As New R_ScanButton
        Dim llRaised As Boolean
        AddHandler loButton.R_GetResult, Sub(ByRef pbData As Byte()) llRaised = True
        ' The next modal after the scan form is answered Cancel; the third shown form, at index 2,
        ' must carry the cancellation text, and the handler must not run.
        Dim loShown = Ui.Run(loButton, AddressOf loButton.PerformClick,
               Sub(f)
                   Ui.Find(Of RadButton)(f, "rrbScan").PerformClick()
                   f.Close()
               End Sub,
               Sub(f) f.DialogResult = DialogResult.Cancel)
        Assert.Contains("The scan was cancelled at the scanner.", loShown(2))
        Assert.False(llRaised)
    End Sub

    <Fact>
    Public Sub TakingPictureButton_CapturesAFrame_AndReturnsItAsJpeg()
        Dim loButton As New R_TakingPictureButton
        Dim lbResult As Byte() = Nothing
        Dim loShownStill As Image = Nothing
        AddHandler loButton.R_GetResult, Sub(ByRef pbData As Byte()) lbResult = pbData
        Ui.Run(loButton, AddressOf loButton.PerformClick,
               Sub(f)
                   Ui.Find(Of RadButton)(f, "rrbChangeCamera").PerformClick()
                   Ui.WaitFor(Function() Ui.Find(Of RadButton)(f, "rrbCapture").Enabled)
                   Threading.Thread.Sleep(300)
                   Ui.Find(Of RadButton)(f, "rrbCapture").PerformClick()
                   Ui.Find(Of RadButton)(f, "rrbSave").PerformClick()
                   loShownStill = Ui.Find(Of PictureBox)(f, "pbResult").Image
               End Sub)
        Assert.Equal(New Size(640, 480), Jpeg(lbResult).Size)
        ' The dialog is still on screen after Save: its still box must not hold a disposed image (a repaint would throw).
        Assert.True(loShownStill Is Nothing OrElse loShownStill.Width = 640)
    End Sub

    <Fact>
    Public Sub CropImageButton_CropsTheFrameOfAnImageFile_AndReturnsItAsJpeg()
        ' Writes a 300×200 white PNG with a red 100×100 square at (10,10) to the working folder;
        ' Using disposes the graphics and the bitmap after saving.
        Dim lcFile As String = Path.GetFullPath("crop-source.png")
        Using loBitmap As New Bitmap(300, 200), loGraphics As Graphics = Graphics.FromImage(loBitmap)
            loGraphics.Clear(Color.White)
            loGraphics.FillRectangle(Brushes.Red, 10, 10, 100, 100)
            loBitmap.Save(lcFile, Imaging.ImageFormat.Png)
        End Using
        Dim loButton As New R_CropImageButton
        Dim lbResult As Byte() = Nothing
        AddHandler loButton.R_GetResult, Sub(ByRef pbData As Byte()) lbResult = pbData
        ' The crop form gets the first answer; Browse opens the file dialog, the second modal,
        ' which ChooseFile fills with lcFile.
        Ui.Run(loButton, AddressOf loButton.PerformClick,
               Sub(f)
                   Ui.Find(Of RadButton)(f, "btnBrowse").PerformClick()
                   Ui.Find(Of RadButton)(f, "btnCrop").PerformClick()
               End Sub,
               Ui.ChooseFile(lcFile))
        Dim loCrop As Bitmap = Jpeg(lbResult)
        Assert.Equal(New Size(100, 100), loCrop.Size)
        ' JPEG is lossy, so the centre pixel is checked against thresholds (strong red, little
        ' green) rather than an exact colour.
        Assert.True(loCrop.GetPixel(50, 50).R > 200 AndAlso loCrop.GetPixel(50, 50).G < 60)
    End Sub

End Class
