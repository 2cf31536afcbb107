' Lets the user pick a camera, watch its live feed, freeze one frame and hand that frame as JPEG
' bytes to the owning R_TakingPictureButton. Load fills the camera list, and Change camera
' releases any previous frame source and starts a new one. The new source's NewFrame event stores
' each frame in _latestFrame and repaints pbDisplay. Capture clones the latest frame into
' pbResult, and Save encodes pbResult and passes the bytes through goTakingPictureButton.
' _latestFrame is shared by the frame handler, the paint handler and Capture, so each access goes
' through _frameLock.
Imports System.Windows.Forms
Imports R_Common
Imports Touchless.Vision.Camera
Imports Touchless.Vision.Contracts
Imports System.IO

Public Class R_TakingPictureForm

#Region "Attribute"
    ''' <summary>
    ''' Active frame source; Nothing means no camera is running, which Capture and Configuration
    ''' check before doing anything.
    ''' </summary>
    Private _frameSource As CameraFrameSource
    ''' <summary>
    ''' Latest frame from this form's camera. Read and replaced only under _frameLock.
    ''' </summary>
    Private _latestFrame As Bitmap
    Private ReadOnly _frameLock As New Object
    Private ReadOnly Property CurrentCamera As Camera
        Get
            Return DirectCast(BSAvailableCamera.Current, Camera)
        End Get
    End Property
    ''' <summary>
    ''' Receives the saved image bytes; Save uses it without a Nothing check, so it must be assigned
    ''' before Save is pressed.
    ''' </summary>
    Friend goTakingPictureButton As R_TakingPictureButton
#End Region

#Region "Method"

#Region "Form basics"
    Private Sub R_TakingPictureForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' DesignMode stops camera enumeration while the form is hosted by the designer.
        If DesignMode Then
            Exit Sub
        Else
            Dim AvailableCameras As New List(Of Camera)

            ' Clearing the data source first makes the binding drop the old list before the new
            ' one is bound.
            BSAvailableCamera.DataSource = Nothing

            For Each camera As Camera In CameraService.AvailableCameras
                AvailableCameras.Add(camera)
            Next

            BSAvailableCamera.DataSource = AvailableCameras

            ' Preselects the first camera when any exist; capturing still waits for a Change
            ' camera click.
            If BSAvailableCamera.Count > 0 Then
                rrddlCameraList.SelectedIndex = 0
            End If
            ' Capture stays disabled until startCapturing reaches the point where it enables it.
            rrbCapture.Enabled = False
        End If
    End Sub

    Private Sub R_TakingPictureForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Errors while releasing the camera are swallowed so they cannot stop the form from
        ' closing.
        Try
            thrashOldCamera()
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Change camera"
    Private Sub rrbChangeCamera_Click(sender As Object, e As EventArgs) Handles rrbChangeCamera.Click
        If _frameSource IsNot Nothing Then
            ' Choosing the camera that is already running returns without restarting it; otherwise
            ' the old source is released first, so only one source holds the handlers.
            If _frameSource.Camera Is BSAvailableCamera.Current Then
                Return

            End If
            thrashOldCamera()
        End If

        startCapturing()
    End Sub
#End Region

#Region "Capture"
    Private Sub rrbCapture_Click(sender As Object, e As EventArgs) Handles rrbCapture.Click
        Try
            If _frameSource Is Nothing Then
                Exit Sub
            End If
            
            ' The old image is kept so it can be disposed only after pbResult no longer shows it.
            Dim loOldImage As Image = pbResult.Image
            SyncLock _frameLock
                ' Cloned under the lock, so pbResult holds its own copy and later swaps of
                ' _latestFrame do not affect it.
                pbResult.Image = CType(_latestFrame.Clone(), Bitmap)
            End SyncLock
            If loOldImage IsNot Nothing Then
                loOldImage.Dispose()
            End If
            ' Save becomes available once a frame has been captured.
            rrbSave.Enabled = True
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
#End Region

#Region "Configuration"
    Private Sub rrbConfiguration_Click(sender As Object, e As EventArgs) Handles rrbConfiguration.Click
        If _frameSource Is Nothing Then
            Exit Sub
        End If

        _frameSource.Camera.ShowPropertiesDialog()
    End Sub
#End Region

#Region "Camera Property Control Initialization"
    Private m_displayPropertyValues As IDictionary(Of String, CameraProperty)
    Private ReadOnly Property DisplayPropertyValues() As IDictionary(Of String, CameraProperty)
        Get
            ' Built on first read and reused afterwards; keys are display labels and values are
            ' the matching CameraProperty.
            If m_displayPropertyValues Is Nothing Then
                m_displayPropertyValues = New Dictionary(Of String, CameraProperty)() From
                    {
                        {"Pan (Degrees)", CameraProperty.Pan},
                        {"Tilt (Degrees)", CameraProperty.Tilt},
                        {"Roll (Degrees)", CameraProperty.Roll},
                        {"Zoom (mm)", CameraProperty.Zoom},
                        {"Exposure (log2(seconds))", CameraProperty.Exposure},
                        {"Iris (10f)", CameraProperty.Iris},
                        {"Focal Length (mm)", CameraProperty.Focus},
                        {"Flash", CameraProperty.Flash},
                        {"Brightness", CameraProperty.Brightness},
                        {"Contrast", CameraProperty.Contrast},
                        {"Hue", CameraProperty.Hue},
                        {"Saturation", CameraProperty.Saturation},
                        {"Sharpness", CameraProperty.Sharpness},
                        {"Gamma", CameraProperty.Gamma},
                        {"Color Enable", CameraProperty.ColorEnable},
                        {"White Balance", CameraProperty.WhiteBalance},
                        {"Backlight Compensation", CameraProperty.BacklightCompensation},
                        {"Gain", CameraProperty.Gain}
                    }
            End If
            Return m_displayPropertyValues
        End Get
    End Property

    Private m_CurrentCameraPropertyCapabilities As IDictionary(Of CameraProperty, CameraPropertyCapabilities)
    Private Property CurrentCameraPropertyCapabilities() As IDictionary(Of CameraProperty, CameraPropertyCapabilities)
        Get
            Return m_CurrentCameraPropertyCapabilities
        End Get
        Set(value As IDictionary(Of CameraProperty, CameraPropertyCapabilities))
            m_CurrentCameraPropertyCapabilities = value
        End Set
    End Property

    Private m_CurrentCameraPropertyRanges As IDictionary(Of CameraProperty, CameraPropertyRange)
    Private Property CurrentCameraPropertyRanges() As IDictionary(Of CameraProperty, CameraPropertyRange)
        Get
            Return m_CurrentCameraPropertyRanges
        End Get
        Set(value As IDictionary(Of CameraProperty, CameraPropertyRange))
            m_CurrentCameraPropertyRanges = value
        End Set
    End Property

    Private m_IsSelectedCameraPropertySupported As Boolean
    Private Property IsSelectedCameraPropertySupported() As Boolean
        Get
            Return m_IsSelectedCameraPropertySupported
        End Get
        Set(value As Boolean)
            m_IsSelectedCameraPropertySupported = value
        End Set
    End Property

    Private m_SuppressCameraPropertyValueValueChangedEvent As Boolean
    Private Property SuppressCameraPropertyValueValueChangedEvent() As Boolean
        Get
            Return m_SuppressCameraPropertyValueValueChangedEvent
        End Get
        Set(value As Boolean)
            m_SuppressCameraPropertyValueValueChangedEvent = value
        End Set
    End Property

    Private m_CameraPropertyControlInitializationComplete As Boolean
    Private Property CameraPropertyControlInitializationComplete() As Boolean
        Get
            Return m_CameraPropertyControlInitializationComplete
        End Get
        Set(value As Boolean)
            m_CameraPropertyControlInitializationComplete = value
        End Set
    End Property

    Private Sub InitializeCameraPropertyControls()
        ' The completion flag is False while capabilities are reloaded from the selected camera
        ' and the range map is reset to empty, then set back to True.
        CameraPropertyControlInitializationComplete = False

        CurrentCameraPropertyCapabilities = CurrentCamera.CameraPropertyCapabilities
        CurrentCameraPropertyRanges = New Dictionary(Of CameraProperty, CameraPropertyRange)()

        CameraPropertyControlInitializationComplete = True
    End Sub

    Private Shared Function InlineAssignHelper(Of T)(ByRef target As T, value As T) As T
        target = value
        Return value
    End Function
#End Region
#End Region

#Region "Capturing"
    Private Sub startCapturing()
        Try
            Dim c As Camera = DirectCast(BSAvailableCamera.Current, Camera)
            ' A new frame source is created for the selected camera, and the frame rate is set on
            ' that camera before capture starts.
            setFrameSource(New CameraFrameSource(c))
            _frameSource.Camera.Fps = 50

            ' Each start attaches one NewFrame handler and one Paint handler; thrashOldCamera
            ' detaches both, so switching cameras does not stack handlers.
            AddHandler _frameSource.NewFrame, AddressOf OnImageCaptured
            AddHandler pbDisplay.Paint, AddressOf drawLatestImage

            _frameSource.StartFrameCapture()
            ' The buttons are enabled only after StartFrameCapture returns; an exception skips
            ' them, resets the list text and shows the message.
            rrbCapture.Enabled = True
            rrbConfiguration.Enabled = True
        Catch ex As Exception
            rrddlCameraList.Text = "Select A Camera"
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub drawLatestImage(sender As Object, e As PaintEventArgs)
        SyncLock _frameLock
            If _latestFrame IsNot Nothing Then
                ' Draws at the frame's own width and height from the top-left corner, without
                ' scaling to pbDisplay.
                e.Graphics.DrawImage(_latestFrame, 0, 0, _latestFrame.Width, _latestFrame.Height)
            End If
        End SyncLock
    End Sub

    Private Sub OnImageCaptured(frameSource As IFrameSource, frame As Frame, fps As Double)
        SyncLock _frameLock
            ' Swaps the latest frame under the lock; Invalidate then makes drawLatestImage paint
            ' it.
            _latestFrame = frame.Image
        End SyncLock
        pbDisplay.Invalidate()
    End Sub

    Private Sub setFrameSource(cameraFrameSource As CameraFrameSource)
        ' Assigning the source that is already set does nothing.
        If _frameSource Is cameraFrameSource Then
            Return
        End If
        _frameSource = cameraFrameSource
    End Sub

    Private Sub thrashOldCamera()
        If _frameSource IsNot Nothing Then
            ' The NewFrame handler is removed before the camera is disposed, so no further frames
            ' reach _latestFrame. Clearing _frameSource makes Capture and Configuration exit early
            ' until a new camera starts.
            RemoveHandler _frameSource.NewFrame, AddressOf OnImageCaptured
            _frameSource.Camera.Dispose()
            setFrameSource(Nothing)
            RemoveHandler pbDisplay.Paint, AddressOf drawLatestImage
        End If
    End Sub

    Private Sub rrbSave_Click(sender As Object, e As EventArgs) Handles rrbSave.Click
        ' Errors are collected in R_Exception and shown once after the Try block instead of
        ' propagating.
        Dim lcEx As New R_Exception
        Try
            If pbResult.Image IsNot Nothing Then
                Dim lcimgbit As Bitmap
                Dim lccrtfStream As New MemoryStream
                Dim lcImageByte As Byte()

                lcimgbit = CType(pbResult.Image, Bitmap)
                ' Encodes the captured bitmap as JPEG into memory; ToArray copies the stream
                ' contents into the byte array that is passed on.
                lcimgbit.Save(lccrtfStream, Imaging.ImageFormat.Jpeg)
                lcImageByte = lccrtfStream.ToArray()
                goTakingPictureButton._SetImageData(lcImageByte)
                ' pbResult is cleared before the bitmap is disposed, so the picture box is not
                ' left pointing at a disposed image.
                pbResult.Image = Nothing
                lcimgbit.Dispose()
                lccrtfStream.Close()
            Else
                ' With nothing captured, Nothing is passed on in place of image bytes.
                goTakingPictureButton._SetImageData(Nothing)
            End If

        Catch ex As Exception
            lcEx.Add(ex)
        End Try

        If lcEx.Haserror Then
            R_DisplayException(lcEx)
        End If
    End Sub
#End Region
End Class
