' Stand-in for the TwainDotNet scanner library: one flatbed scanner device that "scans" a generated page image
' (drawn at the requested resolution and size) and hands it over through the window's message loop, as TWAIN does.

''' <summary>
''' The scanner session tied to a window through its message hook.
''' </summary>
Public Class Twain

#Region "Variable"
    Private Const C_SourceName As String = "Stand-in flatbed scanner"
    Private ReadOnly _oMessageHook As WinFroms.WinFormsWindowMessageHook
    Private _cSourceName As String = C_SourceName
    Private _iPageCount As Integer
#End Region

#Region "Event"
    ''' <summary>
    ''' Raised once per transferred image, on the window's thread.
    ''' </summary>
    Public Event TransferImage As EventHandler(Of TransferImageEventArgs)
    ''' <summary>
    ''' Raised after the last image of a scan, on the window's thread.
    ''' </summary>
    Public Event ScanningComplete As EventHandler(Of ScanningCompleteEventArgs)
#End Region

    Public Sub New(poMessageHook As WinFroms.WinFormsWindowMessageHook)
        _oMessageHook = poMessageHook
    End Sub

#Region "Method"
    ''' <summary>
    ''' Shows the source selection dialog; OK selects the (only) source, Cancel keeps the current one.
    ''' </summary>
    Public Sub SelectSource()
        If MessageBox.Show(_oMessageHook.Form, "Sources:" & vbCrLf & C_SourceName, "Select Source", MessageBoxButtons.OKCancel) = DialogResult.OK Then
            _cSourceName = C_SourceName
        End If
    End Sub

    ''' <summary>
    ''' Scans one sheet (both sides with UseDuplex). With ShowTwainUI the scanner's dialog is shown first, and
    ''' cancelling it throws a TwainException with ReturnCode Cancel. The images follow through the message loop.
    ''' </summary>
    Public Sub StartScanning(poSettings As ScanSettings)
        If poSettings.ShowTwainUI AndAlso MessageBox.Show(_oMessageHook.Form, "Place the page on the glass and press OK to scan.",
                                                          _cSourceName, MessageBoxButtons.OKCancel) <> DialogResult.OK Then
            Throw New TwainException("The scan was cancelled at the scanner.", TwainNative.TwainResult.Cancel)
        End If
        Dim loPages As New List(Of Bitmap)
        For liSide As Integer = 1 To If(poSettings.UseDuplex, 2, 1)
            loPages.Add(_ScanPage(poSettings))
        Next
        _oMessageHook.Form.BeginInvoke(New MethodInvoker(
            Sub()
                For Each loPage As Bitmap In loPages
                    RaiseEvent TransferImage(Me, New TransferImageEventArgs(loPage))
                Next
                RaiseEvent ScanningComplete(Me, New ScanningCompleteEventArgs)
            End Sub))
    End Sub

    ''' <summary>
    ''' Draws the page the scanner sees: the scan area (A4 without one) at the settings' resolution.
    ''' </summary>
    Private Function _ScanPage(poSettings As ScanSettings) As Bitmap
        Dim loResolution As ResolutionSettings = If(poSettings.Resolution, ResolutionSettings.ColourPhotocopier)
        Dim lnWidth As Single = 8.27F, lnHeight As Single = 11.69F
        If poSettings.Area IsNot Nothing Then
            lnWidth = poSettings.Area.Right - poSettings.Area.Left
            lnHeight = poSettings.Area.Bottom - poSettings.Area.Top
        End If
        _iPageCount += 1
        Dim loPage As New Bitmap(CInt(lnWidth * loResolution.Dpi), CInt(lnHeight * loResolution.Dpi), Imaging.PixelFormat.Format24bppRgb)
        loPage.SetResolution(loResolution.Dpi, loResolution.Dpi)
        Using loGraphics As Graphics = Graphics.FromImage(loPage), loFont As New Font(FontFamily.GenericSansSerif, 16)
            loGraphics.Clear(Color.White)
            loGraphics.FillRectangle(If(loResolution.ColourSetting = ColourSetting.Colour, Brushes.SteelBlue, Brushes.Gray), 0, 0, loPage.Width, loPage.Height \ 12)
            loGraphics.DrawString(_cSourceName & vbCrLf & "Page " & _iPageCount & ", " & Now.ToString("yyyy-MM-dd HH:mm:ss") & vbCrLf &
                                  loResolution.Dpi & " dpi", loFont, Brushes.Black, loPage.Width \ 12, loPage.Height \ 8)
            For liLine As Integer = 4 To 11
                loGraphics.DrawLine(Pens.DarkGray, loPage.Width \ 12, loPage.Height * liLine \ 12, loPage.Width * 11 \ 12, loPage.Height * liLine \ 12)
            Next
        End Using
        Return loPage
    End Function
#End Region

End Class

#Region "Settings"
Public Class ScanSettings
    Public Property UseDocumentFeeder As Boolean
    Public Property ShowTwainUI As Boolean
    Public Property ShowProgressIndicatorUI As Boolean
    Public Property UseDuplex As Boolean
    Public Property ShouldTransferAllPages As Boolean = True
    Public Property Resolution As ResolutionSettings
    ''' <summary>
    ''' Nothing scans the whole glass (A4).
    ''' </summary>
    Public Property Area As AreaSettings
    Public Property Rotation As RotationSettings
End Class

Public Enum ColourSetting
    BlackAndWhite
    GreyScale
    Colour
End Enum

Public Class ResolutionSettings
    Public Property Dpi As Integer
    Public Property ColourSetting As ColourSetting
    Public Shared ReadOnly Property ColourPhotocopier As New ResolutionSettings With {.Dpi = 300, .ColourSetting = ColourSetting.Colour}
End Class

''' <summary>
''' The scan area in inches.
''' </summary>
Public Class AreaSettings
    Public Property Top As Single
    Public Property Left As Single
    Public Property Bottom As Single
    Public Property Right As Single
End Class

Public Class RotationSettings
    Public Property AutomaticRotate As Boolean
    Public Property AutomaticBorderDetection As Boolean
End Class
#End Region

#Region "Event args and exception"
Public Class TransferImageEventArgs
    Inherits EventArgs
    Public Sub New(poImage As Bitmap)
        Image = poImage
    End Sub
    Public ReadOnly Property Image As Bitmap
End Class

Public Class ScanningCompleteEventArgs
    Inherits EventArgs
End Class

Public Class TwainException
    Inherits Exception
    Public Sub New(pcMessage As String, peReturnCode As TwainNative.TwainResult)
        MyBase.New(pcMessage)
        ReturnCode = peReturnCode
    End Sub
    Public ReadOnly Property ReturnCode As TwainNative.TwainResult
End Class
#End Region

Namespace TwainNative
    ''' <summary>
    ''' TWAIN return codes.
    ''' </summary>
    Public Enum TwainResult
        Success = 0
        Failure = 1
        Cancel = 3
    End Enum
End Namespace

Namespace WinFroms
    ''' <summary>
    ''' Ties the scanner session to a form: its messages (here: the transferred images) arrive on that form's thread.
    ''' </summary>
    Public Class WinFormsWindowMessageHook
        Public Sub New(poForm As Form)
            Form = poForm
        End Sub
        Public ReadOnly Property Form As Form
    End Class
End Namespace
