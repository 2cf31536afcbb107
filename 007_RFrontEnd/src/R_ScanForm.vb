' Runs a TWAIN scan from a form and hands the result back to an owning scan button as JPEG bytes.
' The constructor wires the Twain events: each transferred image is shown in PictureBox1 and added
' to the images list, and ScanningComplete re-enables the form. Scanning disables the form and
' starts a session with fixed settings. Saving encodes whatever PictureBox1 currently shows.
' goScanButton must be assigned before the form loads, because Load clears its image data.
Imports R_Common
Imports TwainDotNet
Imports System.IO
Imports System.Drawing.Imaging

Public Class R_ScanForm

    ''' <summary>
    ''' Set by the caller; both Load and Save write to it through _SetImageData.
    ''' </summary>
    Friend goScanButton As R_ScanButton

#Region "Member"
    Private loTwain As Twain
    Private settings As ScanSettings
    Private images As List(Of Bitmap)
#End Region

    Sub New()
        Me.InitializeComponent()

        Me.loTwain = New Twain(New TwainDotNet.WinFroms.WinFormsWindowMessageHook(Me))
        ' Transfers with no image are skipped. With several pages the picture box ends up showing
        ' the last one received, while the list keeps all of them.
        AddHandler Me.loTwain.TransferImage, Sub(sender As Object, args As TransferImageEventArgs)
                                                 If args.Image IsNot Nothing Then
                                                     Me.PictureBox1.Image = args.Image
                                                     Me.images.Add(args.Image)
                                                 End If
                                             End Sub
        AddHandler Me.loTwain.ScanningComplete, Sub(sender As Object, e As ScanningCompleteEventArgs)
                                                    ' Undoes the Enabled = False set when scanning
                                                    ' starts.
                                                    Me.Enabled = True
                                                End Sub
    End Sub

    ''' <summary>
    ''' Behavior panel Load
    ''' </summary>
    Private Sub R_ScanForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lRex As New R_Exception

        Try
            'Clear Time Exist
            If Not Me.DesignMode Then
                ' Passing Nothing clears any earlier result, so the button holds no old image
                ' while this form is open.
                goScanButton._SetImageData(Nothing)
            End If
        Catch ex As Exception
            lRex.Add(ex)
        End Try

        If lRex.Haserror Then
            R_DisplayException(lRex)
        End If
    End Sub

    ''' <summary>
    ''' Behavior panel SelectSource_Click
    ''' </summary>
    Private Sub rrbSelectSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rrbSelectSource.Click
        Dim lrex As New R_Exception
        Try
            Me.loTwain.SelectSource()
        Catch ex As Exception
            lrex.Add(ex)
        End Try

        If lrex.Haserror Then
            R_DisplayException(lrex)
        End If
    End Sub

    ''' <summary>
    ''' Behavior panel rrbScan_Click
    ''' </summary>
    Private Sub rrbScan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rrbScan.Click
        Dim lRex As New R_Exception
        Try
            Me.Enabled = False
            ' A new list is made for each scan, so images holds only pages from the current
            ' session.
            Me.images = New List(Of Bitmap)()

            Me.settings = New ScanSettings()
            Me.settings.UseDocumentFeeder = False
            Me.settings.ShowTwainUI = True
            Me.settings.ShowProgressIndicatorUI = True
            Me.settings.UseDuplex = False
            Me.settings.Resolution = ResolutionSettings.ColourPhotocopier
            Me.settings.Area = Nothing
            Me.settings.ShouldTransferAllPages = True

            Me.settings.Rotation = New RotationSettings() With _
            {
                .AutomaticRotate = False,
                .AutomaticBorderDetection = False
            }

            Try
                ' A TwainException here is collected and the form is re-enabled, so a failed start
                ' does not leave it locked. Other errors go to the outer handler, which does the
                ' same.
                Me.loTwain.StartScanning(Me.settings)
            Catch ex As TwainException
                lRex.Add(ex)
                Me.Enabled = True
            End Try

        Catch ex As Exception
            lRex.Add(ex)
            Me.Enabled = True
        End Try

        If lRex.Haserror Then
            R_DisplayException(lRex)
        End If
    End Sub

    ''' <summary>
    ''' Behavior panel rrbSave_Click 
    ''' </summary>
    Private Sub rrbSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rrbSave.Click
        Dim lRex As New R_Exception

        Try
            ' Only the displayed image, which is the last transferred page, is saved. If nothing
            ' is shown, the button's data is left unchanged.
            If Me.PictureBox1.Image IsNot Nothing Then
                Dim lmemoryStream As New MemoryStream()

                Me.PictureBox1.Image.Save(lmemoryStream, ImageFormat.Jpeg)
                Dim lbytes() As Byte = lmemoryStream.ToArray()

                goScanButton._SetImageData(lbytes)
            End If
        Catch ex As Exception
            lRex.Add(ex)
        End Try

        If lRex.Haserror Then
            R_DisplayException(lRex)
        End If
    End Sub

End Class
