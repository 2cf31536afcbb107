' Stand-in for the Touchless.Vision camera library: one camera device whose frame source draws frames (a moving
' test picture with the time and frame number) on its own capture thread at the camera's frame rate.
Imports System.Threading
Imports Touchless.Vision.Contracts

Namespace Touchless.Vision.Contracts
    ''' <summary>
    ''' A source of frames.
    ''' </summary>
    Public Interface IFrameSource
        Function StartFrameCapture() As Boolean
        Sub StopFrameCapture()
    End Interface

    ''' <summary>
    ''' One captured frame.
    ''' </summary>
    Public Class Frame
        Public Sub New(poImage As Bitmap)
            Image = poImage
        End Sub
        Public ReadOnly Property Image As Bitmap
    End Class
End Namespace

Namespace Touchless.Vision.Camera

    Public Enum CameraProperty
        Pan
        Tilt
        Roll
        Zoom
        Exposure
        Iris
        Focus
        Flash
        Brightness
        Contrast
        Hue
        Saturation
        Sharpness
        Gamma
        ColorEnable
        WhiteBalance
        BacklightCompensation
        Gain
    End Enum

    Public Class CameraPropertyCapabilities
        Public Property IsGetSupported As Boolean
        Public Property IsSetSupported As Boolean
    End Class

    Public Class CameraPropertyRange
        Public Property Minimum As Integer
        Public Property Maximum As Integer
    End Class

    ''' <summary>
    ''' The cameras attached to this machine: the one stand-in camera.
    ''' </summary>
    Public NotInheritable Class CameraService
        Public Shared ReadOnly Property AvailableCameras As IList(Of Camera) = New List(Of Camera) From {New Camera("Stand-in camera")}
    End Class

    ''' <summary>
    ''' A camera; its only adjustable property is Brightness (-100 to 100).
    ''' </summary>
    Public Class Camera
        Implements IDisposable

        Friend _iBrightness As Integer
        Friend _oFrameSource As CameraFrameSource

        Friend Sub New(pcName As String)
            Name = pcName
        End Sub

        Public ReadOnly Property Name As String
        Public Property Fps As Integer = 30
        Public ReadOnly Property CameraPropertyCapabilities As IDictionary(Of CameraProperty, CameraPropertyCapabilities) =
            New Dictionary(Of CameraProperty, CameraPropertyCapabilities) From {{CameraProperty.Brightness, New CameraPropertyCapabilities With {.IsGetSupported = True, .IsSetSupported = True}}}

        ''' <summary>
        ''' The camera's settings dialog (a brightness slider); changes show in the next frames.
        ''' </summary>
        Public Sub ShowPropertiesDialog()
            Using loDialog As New Form With {.Text = Name & " properties", .FormBorderStyle = FormBorderStyle.FixedDialog, .ClientSize = New Size(300, 60)},
                  loSlider As New TrackBar With {.Minimum = -100, .Maximum = 100, .TickFrequency = 20, .Value = _iBrightness, .Dock = DockStyle.Top}
                AddHandler loSlider.ValueChanged, Sub() _iBrightness = loSlider.Value
                loDialog.Controls.Add(loSlider)
                loDialog.ShowDialog()
            End Using
        End Sub

        ''' <summary>
        ''' Releases the camera: a running capture stops. The camera can be captured from again.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If _oFrameSource IsNot Nothing Then _oFrameSource.StopFrameCapture()
        End Sub
    End Class

    ''' <summary>
    ''' Captures frames from a camera on a capture thread and raises NewFrame for each.
    ''' </summary>
    Public Class CameraFrameSource
        Implements IFrameSource

        Private _lRunning As Boolean

        ''' <summary>
        ''' Raised on the capture thread with the frame and the frame rate measured since the previous frame.
        ''' </summary>
        Public Event NewFrame(frameSource As IFrameSource, frame As Frame, fps As Double)

        Public Sub New(poCamera As Camera)
            Camera = poCamera
        End Sub

        Public ReadOnly Property Camera As Camera

        Public Function StartFrameCapture() As Boolean Implements IFrameSource.StartFrameCapture
            If _lRunning Then Return True
            If Camera._oFrameSource IsNot Nothing Then Camera._oFrameSource.StopFrameCapture()
            Camera._oFrameSource = Me
            _lRunning = True
            Dim loThread As New Thread(AddressOf _Capture) With {.IsBackground = True, .Name = Camera.Name}
            loThread.Start()
            Return True
        End Function

        Public Sub StopFrameCapture() Implements IFrameSource.StopFrameCapture
            _lRunning = False
            If Camera._oFrameSource Is Me Then Camera._oFrameSource = Nothing
        End Sub

        Private Sub _Capture()
            Dim loClock As Stopwatch = Stopwatch.StartNew
            Dim liFrame As Integer = 0
            Dim lnLast As Double = 0
            While _lRunning
                Dim lnPeriod As Double = 1000 / Math.Max(1, Camera.Fps)
                liFrame += 1
                Dim lnNow As Double = loClock.Elapsed.TotalMilliseconds
                RaiseEvent NewFrame(Me, New Frame(_DrawFrame(liFrame)), If(lnNow > lnLast, 1000 / (lnNow - lnLast), 0))
                lnLast = lnNow
                Thread.Sleep(CInt(Math.Max(0, lnPeriod - (loClock.Elapsed.TotalMilliseconds - lnNow))))
            End While
        End Sub

        Private Function _DrawFrame(piFrame As Integer) As Bitmap
            Dim loImage As New Bitmap(640, 480)
            Using loGraphics As Graphics = Graphics.FromImage(loImage), loFont As New Font(FontFamily.GenericSansSerif, 14)
                loGraphics.Clear(Color.FromArgb(40, 60 + piFrame Mod 120, 90))
                loGraphics.FillEllipse(Brushes.Orange, (piFrame * 8) Mod 640 - 40, 200, 80, 80)
                loGraphics.DrawString(Camera.Name & "  frame " & piFrame & "  " & Now.ToString("HH:mm:ss.fff"), loFont, Brushes.White, 10, 10)
                If Camera._iBrightness <> 0 Then
                    Using loVeil As New SolidBrush(Color.FromArgb(Math.Abs(Camera._iBrightness) * 2, If(Camera._iBrightness > 0, Color.White, Color.Black)))
                        loGraphics.FillRectangle(loVeil, 0, 0, 640, 480)
                    End Using
                End If
            End Using
            Return loImage
        End Function
    End Class

End Namespace
