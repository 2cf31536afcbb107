' Stand-in for the popup windows of the third-party WinForms UI library that R_FrontEnd is built on
' (namespace Telerik.WinControls.UI): a borderless WinForms Form shown under the element that opens it.
Namespace Telerik.WinControls.UI

    ''' <summary>
    ''' A popup: a borderless Form owned by the top-level form of the control that opens it. It closes on
    ''' ClosePopup, on Escape, on a mouse press in a window of the application that is neither the popup nor a form
    ''' it owns (a popup opened from this one, e.g. a list inside a menu), and when another form is activated
    ''' (the owning popups then close as well).
    ''' </summary>
    Public Class RadPopupControlBase
        Inherits Form
        Implements IPopupControl, IMessageFilter

        Private _ClosedByPressAt As Date

        Public Sub New()
            FormBorderStyle = FormBorderStyle.None
            ShowInTaskbar = False
            StartPosition = FormStartPosition.Manual
            KeyPreview = True
        End Sub

        ''' <summary>Shows the popup at a screen point, moved inside the screen's working area.</summary>
        Public Sub ShowPopup(poOpener As Control, poScreenLocation As Point)
            Dim loTop As Form = If(poOpener Is Nothing, Nothing, TryCast(poOpener.TopLevelControl, Form))
            If loTop IsNot Nothing AndAlso loTop IsNot Me AndAlso Owner IsNot loTop Then Owner = loTop
            Dim loArea As Rectangle = Screen.FromPoint(poScreenLocation).WorkingArea
            Location = New Point(Math.Max(loArea.Left, Math.Min(poScreenLocation.X, loArea.Right - Width)),
                                 Math.Max(loArea.Top, Math.Min(poScreenLocation.Y, loArea.Bottom - Height)))
            Show()
            Activate()
            Application.RemoveMessageFilter(Me)
            Application.AddMessageFilter(Me)
        End Sub

        Public Overridable Sub ClosePopup(peReason As RadPopupCloseReason) Implements IPopupControl.ClosePopup
            Application.RemoveMessageFilter(Me)
            If Visible Then Hide()
        End Sub

        Protected Overrides Sub OnDeactivate(e As EventArgs)
            MyBase.OnDeactivate(e)
            If IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf CloseIfFocusLeft))
        End Sub

        Private Sub CloseIfFocusLeft()
            Dim loPopup As RadPopupControlBase = Me
            Do While loPopup IsNot Nothing AndAlso loPopup.Visible AndAlso Not loPopup.HoldsForm(Form.ActiveForm)
                loPopup.ClosePopup(RadPopupCloseReason.AppFocusChange)
                loPopup = TryCast(loPopup.Owner, RadPopupControlBase)
            Loop
        End Sub

        ''' <summary>Watches the application's mouse presses (left, right, middle; client and frame).</summary>
        Private Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
            Select Case m.Msg
                Case &H201, &H204, &H207, &HA1, &HA4, &HA7
                    Dim loTarget As Control = Control.FromChildHandle(m.HWnd)
                    Dim loForm As Form = If(loTarget Is Nothing, Nothing, TryCast(loTarget.TopLevelControl, Form))
                    If Visible AndAlso Not HoldsForm(loForm) Then
                        _ClosedByPressAt = Date.Now
                        ClosePopup(RadPopupCloseReason.Mouse)
                    End If
            End Select
            Return False
        End Function

        ''' <summary>
        ''' True right after a press outside closed the popup, so the opener's own click on that press (its arrow) does
        ''' not open it again.
        ''' </summary>
        Friend ReadOnly Property ClosedByPressJustNow As Boolean
            Get
                Return (Date.Now - _ClosedByPressAt).TotalMilliseconds < 500
            End Get
        End Property

        ''' <summary>True for this popup and the forms it owns, directly or through other forms.</summary>
        Private Function HoldsForm(poForm As Form) As Boolean
            Do While poForm IsNot Nothing
                If poForm Is Me Then Return True
                poForm = poForm.Owner
            Loop
            Return False
        End Function

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode = Keys.Escape AndAlso Not e.Handled Then
                ClosePopup(RadPopupCloseReason.Keyboard)
                e.Handled = True
            End If
        End Sub

        ''' <summary>Closing the window only hides it, so the popup can open again.</summary>
        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            MyBase.OnFormClosing(e)
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                ClosePopup(RadPopupCloseReason.CloseCalled)
            End If
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            ControlPaint.DrawBorder(e.Graphics, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid)
        End Sub
    End Class

End Namespace
