' Builds the footer strip of an R_RadGridView: a refresh button, a fixed-size progress bar and a
' text label laid out in one dock panel. The three elements are exposed read-only so the grid can
' set progress and text and react to the button. The elements exist only after CreateChildElements
' has run, so the properties return Nothing before that. The button's hover colour is handled here
' by two mouse handlers.
Imports Telerik.WinControls
Imports System.Drawing.Size
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.Layouts
Imports R_Common

Friend Class R_FooterGridViewElement
    Inherits Telerik.WinControls.RadElement
    Private _ProgressBarElement As RadProgressBarElement
    Private _LabelElement As RadLabelElement
    Private _ButtonElement As RadButtonElement
    Private _GridViewOwner As R_RadGridView

#Region "PUBLIC PROPERTIES"
    Public ReadOnly Property ProgressBar As RadProgressBarElement
        Get
            Return _ProgressBarElement
        End Get
    End Property
    Public ReadOnly Property Label As RadLabelElement
        Get
            Return _LabelElement
        End Get
    End Property
    Public ReadOnly Property Button As RadButtonElement
        Get
            Return _ButtonElement
        End Get
    End Property
#End Region

#Region "CONSTRUCTOR"
    Public Sub New()

    End Sub
    Public Sub New(ByVal poGridViewOwner As R_RadGridView)
        _GridViewOwner = poGridViewOwner
    End Sub
#End Region

#Region "OVERRIDES AREA"
    Protected Overrides Sub CreateChildElements()

        'Progress Bar
        _ProgressBarElement = New Telerik.WinControls.UI.RadProgressBarElement()
        With _ProgressBarElement
            .Text = ""
            .StretchHorizontally = False
            .StretchVertically = False
            ' Equal minimum and maximum sizes pin the bar at 100 by 20 pixels, whatever space the
            ' footer has.
            .MinSize = New Size(100, 20)
            .MaxSize = New Size(100, 20)
            .Value1 = 0
        End With

        'Label
        _LabelElement = New Telerik.WinControls.UI.RadLabelElement()
        With _LabelElement
            .Text = ""
            .StretchHorizontally = False
            .StretchVertically = False
        End With

        'Button
        _ButtonElement = New Telerik.WinControls.UI.RadButtonElement()
        With _ButtonElement
            .Text = ""
            .StretchHorizontally = False
            .StretchVertically = False
            ' Pinned at 20 by 20 pixels in the same way, enough for the refresh image.
            .MinSize = New Size(20, 20)
            .MaxSize = New Size(20, 20)
            .Image = My.Resources.refresh_grid
            .LayoutPanel.Alignment = ContentAlignment.MiddleCenter
            ' The tooltip text comes from the R_FrontEnd_msgrsc resource under the key _Refresh.
            .ToolTipText = R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), "_Refresh", Nothing, "R_FrontEnd_msgrsc")
            AddHandler .MouseEnter, AddressOf _ButtonElement_MouseEnter
            AddHandler .MouseLeave, AddressOf _ButtonElement_MouseLeave
        End With


        Dim ld1 As New DockLayoutPanel
        ld1.Children.Add(_ButtonElement)
        ld1.Children.Add(_ProgressBarElement)
        ld1.Children.Add(_LabelElement)


        ' Children dock in the order they were added: the button takes the far right edge, the
        ' progress bar sits to its left, and the label takes the left side.
        DockLayoutPanel.SetDock(_ProgressBarElement, Dock.Right)
        DockLayoutPanel.SetDock(_ButtonElement, Dock.Right)
        DockLayoutPanel.SetDock(_LabelElement, Telerik.WinControls.Layouts.Dock.Left)

        Me.Children.Add(ld1)
        Me.Margin = New System.Windows.Forms.Padding(0, 0, 0, 0)
        MyBase.CreateChildElements()

    End Sub
#End Region

#Region "PRIVATE AREA"

    Private Sub _ButtonElement_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        ' sender is typed Object, so this call is late bound and works on any element exposing
        ' ButtonFillElement; the fill turns light blue on hover and back to transparent on leave.
        sender.ButtonFillElement.BackColor = Color.FromArgb(130, 180, 255)
    End Sub
    Private Sub _ButtonElement_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        sender.ButtonFillElement.BackColor = Color.Transparent
    End Sub
#End Region

End Class
