' Text box that masks input with bullets and shows an eye button at its right edge; pressing the
' mouse on the button reveals the text and releasing masks it again. The constructor removes the
' inner text item from the text box element and re-hosts it with the button in a dock panel. KeyUp
' and TextChanging toggle the eye image so it appears only when text is present, and the image is
' built once and cached.
Imports Telerik.WinControls
Imports Telerik.WinControls.Layouts
Imports Telerik.WinControls.UI

Public Class R_RadPasswordBox
    Inherits R_RadTextBox

    Dim buttonElement As New RadButtonElement
    Dim eyeThumb As Image
    Public Sub New()
        With buttonElement
            .Size = New Size(20, 20)
            .MinSize = New Size(20, 20)

            ' A transparent single-color fill and an unpainted border make the button show only
            ' its image.
            DirectCast(.Children(0), Telerik.WinControls.Primitives.FillPrimitive).BackColor = System.Drawing.Color.Transparent
            DirectCast(.Children(0), Telerik.WinControls.Primitives.FillPrimitive).NumberOfColors = 1
            DirectCast(.Children(2), Telerik.WinControls.Primitives.BorderPrimitive).ShouldPaint = False
            AddHandler .MouseDown, AddressOf ButtonElement_MouseDown
            AddHandler .MouseUp, AddressOf ButtonElement_MouseUp
        End With

        Dim txtBox = Me.TextBoxElement.TextBoxItem
        txtBox.Alignment = System.Drawing.ContentAlignment.MiddleLeft
        Me.TextBoxElement.Children.Remove(txtBox)

        Dim panel As New DockLayoutPanel
        panel.Children.Add(buttonElement)
        panel.Children.Add(txtBox)
        DockLayoutPanel.SetDock(txtBox, Telerik.WinControls.Layouts.Dock.Left)
        DockLayoutPanel.SetDock(buttonElement, Telerik.WinControls.Layouts.Dock.Right)

        Me.TextBoxElement.Children.Add(panel)

        Me.Size = New Size(200, 50)
        Me.Font = New Font("Segoe UI", 9)
        Me.PasswordChar = "•"c

        AddHandler txtBox.KeyUp, AddressOf TextBoxItem_KeyUp

        If Not String.IsNullOrWhiteSpace(txtBox.Text) Then
            buttonElement.Image = EyeImage()
        End If
    End Sub

    Private Sub ButtonElement_MouseDown(sender As Object, e As MouseEventArgs)
        ' Nothing converts to the zero char, which turns masking off while the button is held.
        Me.PasswordChar = Nothing
    End Sub
    Private Sub TextBoxItem_KeyUp(sender As Object, e As KeyEventArgs)
        ' Counts any character, so whitespace-only text shows the eye here, unlike the whitespace
        ' test in TextChanging.
        If DirectCast(sender, RadTextBoxItem).Text.Count > 0 Then
            buttonElement.Image = EyeImage()
        Else
            buttonElement.Image = Nothing
        End If
    End Sub

    Private Sub ButtonElement_MouseUp(sender As Object, e As MouseEventArgs)
        Me.PasswordChar = "•"c
    End Sub

    Private Function EyeImage() As Image
        ' Built once: the resource bitmap is disposed after an 18x18 thumbnail is taken, and the
        ' thumbnail is reused.
        If eyeThumb Is Nothing Then
            Using src = My.Resources.eyeICON
                eyeThumb = src.GetThumbnailImage(18, 18, Nothing, Nothing)
            End Using
        End If
        Return eyeThumb
    End Function

    Private Sub R_RadPasswordBox_TextChanging(sender As Object, e As TextChangingEventArgs) Handles Me.TextChanging
        If Not String.IsNullOrWhiteSpace(e.NewValue) Then
            buttonElement.Image = EyeImage()
        Else
            buttonElement.Image = Nothing
        End If
    End Sub
End Class
