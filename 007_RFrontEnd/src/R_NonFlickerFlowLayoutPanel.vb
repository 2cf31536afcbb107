''' <summary>
''' A FlowLayoutPanel that paints through a double buffer to reduce flicker. It also returns its
''' current display location from ScrollToControl, so focusing a child does not scroll the panel.
''' </summary>
Public Class R_NonFlickerFlowLayOutPanel : Inherits FlowLayoutPanel
    Public Sub New()
        MyBase.New()
        InitializeComponent()

        Me.DoubleBuffered = True
        SetStyle(ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer, True)
        UpdateStyles()
    End Sub

    Protected Overrides Function ScrollToControl(ByVal activeControl As System.Windows.Forms.Control) As System.Drawing.Point
        Return DisplayRectangle.Location
    End Function
End Class
