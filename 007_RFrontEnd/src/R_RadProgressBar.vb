' Progress bar reporting the base RadProgressBar type name as its theme class and ignoring
' assignments, so base themes style it.
Imports Telerik.WinControls

<ToolboxBitmap(GetType(Telerik.WinControls.UI.RadProgressBar))> _
Public Class R_RadProgressBar
    Inherits Telerik.WinControls.UI.RadProgressBar

    Public Overrides Property ThemeClassName As String
        Get
            Return GetType(Telerik.WinControls.UI.RadProgressBar).FullName
        End Get
        Set(value As String)
        End Set
    End Property
    Private Sub R_RadProgressBar_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        ' Turns off the root element's default disabled-state painting.
        Me.RootElement.UseDefaultDisabledPaint = False
    End Sub
End Class
