Imports Telerik.WinControls
Imports Telerik.WinControls.Localization

''' <summary>
''' The library's message box: a modal RadForm with the text and the buttons asked for, whose captions come from
''' the message-box localization provider (R_RadMessageBoxLocalization, keys "Msg" + OK / Cancel / Yes / No).
''' </summary>
Public Class R_RadMessageBox

    Shared Sub New()
        LocalizationProvider(Of RadMessageLocalizationProvider).CurrentProvider = New R_RadMessageBoxLocalization()
    End Sub

    Public Shared Function Show(ByVal pcText As String, Optional ByVal pcCaption As String = "", Optional ByVal peButtons As MessageBoxButtons = MessageBoxButtons.OK) As DialogResult
        Dim loButtons As DialogResult()
        ' Only the four sets below are recognized. Any other value, such as RetryCancel, falls to
        ' a single OK button.
        Select Case peButtons
            Case MessageBoxButtons.OKCancel
                loButtons = {DialogResult.OK, DialogResult.Cancel}
            Case MessageBoxButtons.YesNo
                loButtons = {DialogResult.Yes, DialogResult.No}
            Case MessageBoxButtons.YesNoCancel
                loButtons = {DialogResult.Yes, DialogResult.No, DialogResult.Cancel}
            Case Else
                loButtons = {DialogResult.OK}
        End Select

        Using loForm As New Telerik.WinControls.UI.RadForm
            Dim loLabel As New Label With {.Text = pcText, .MaximumSize = New Size(400, 0), .Padding = New Padding(12), .Dock = DockStyle.Fill}
            Dim loPanel As New FlowLayoutPanel With {.FlowDirection = FlowDirection.RightToLeft, .Dock = DockStyle.Bottom}
            ' The panel flows right to left, so adding the buttons in reverse shows them in the
            ' listed order from left to right. For YesNoCancel, Cancel is added first and ends up
            ' rightmost.
            For Each leResult In loButtons.Reverse()
                Dim lcText As String = LocalizationProvider(Of RadMessageLocalizationProvider).CurrentProvider.GetLocalizedString(leResult.ToString())
                ' A provider that returns Nothing or an empty string for a key leaves the button
                ' with the enum's own name, such as "Yes".
                loPanel.Controls.Add(New Button With {.Text = If(String.IsNullOrEmpty(lcText), leResult.ToString(), lcText), .DialogResult = leResult})
            Next
            With loForm
                .Text = pcCaption
                .FormBorderStyle = FormBorderStyle.FixedDialog
                .StartPosition = FormStartPosition.CenterParent
                .MinimizeBox = False
                .MaximizeBox = False
                ' Sized from the text and the button row: Mono does not apply AutoSize to a form.
                Dim loText As Size = TextRenderer.MeasureText(pcText, loLabel.Font, New Size(400 - loLabel.Padding.Horizontal, 0), TextFormatFlags.WordBreak) + loLabel.Padding.Size
                Dim loRow As Size = loPanel.GetPreferredSize(Size.Empty)
                loPanel.Height = loRow.Height
                ' The width is whichever is wider, the text or the button row. The height stacks
                ' the two.
                .ClientSize = New Size(Math.Max(loText.Width, loRow.Width), loText.Height + loRow.Height)
                .Controls.Add(loLabel)
                .Controls.Add(loPanel)
                ' The last control added is the first result of the array, OK or Yes, so Enter
                ' chooses it.
                .AcceptButton = CType(loPanel.Controls(loPanel.Controls.Count - 1), Button)
                ' Stays Nothing for OK and YesNo, because neither has a Cancel button.
                .CancelButton = loPanel.Controls.OfType(Of Button)().FirstOrDefault(Function(x) x.DialogResult = DialogResult.Cancel)
            End With
            ' Returns the DialogResult of the clicked button. The Using block then disposes the
            ' form and its controls.
            Return loForm.ShowDialog()
        End Using
    End Function
End Class
