' Stand-in for the calendar, date and time pickers and colour box of the third-party WinForms UI library that
' R_FrontEnd is built on (namespace Telerik.WinControls.UI): masked text box elements for typing, a WinForms
' MonthCalendar in a popup for picking a date, and a palette form for picking a colour.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Reflection
Imports Telerik.WinControls.Layouts

Namespace Telerik.WinControls.UI

    Public Enum HeaderNavigationMode
        None
        Zoom
        FastNavigationMenu
    End Enum

#Region "Calendar"
    ''' <summary>A calendar: a WinForms MonthCalendar; picking a date sets FocusedDate and raises SelectionChanged.</summary>
    Public Class RadCalendar
        Inherits RadControl

        ''' <summary>
        ''' The calendar selects one day at a time here, and FocusedDate below both reads and sets
        ''' that selection; Telerik's RadCalendar keeps the focused date apart from SelectedDate and
        ''' SelectedDates and can allow more than one selected date.
        ''' </summary>
        Private ReadOnly _MonthCalendar As New MonthCalendar() With {.MaxSelectionCount = 1}
        Private ReadOnly _MonthSize As Size

        Public Event SelectionChanged As EventHandler

        Public Sub New()
            _MonthSize = _MonthCalendar.Size
            _MonthCalendar.Dock = DockStyle.Fill
            Controls.Add(_MonthCalendar)
            AddHandler _MonthCalendar.DateSelected, Sub(s, e) RaiseEvent SelectionChanged(Me, EventArgs.Empty)
        End Sub

        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(230, 170)
            End Get
        End Property

        ''' <summary>The size that shows one month.</summary>
        Friend ReadOnly Property MonthSize As Size
            Get
                Return _MonthSize
            End Get
        End Property

        ''' <summary>The picked date; the month shown is the one of FocusedDate.</summary>
        Public Property FocusedDate As Date
            Get
                Return _MonthCalendar.SelectionStart
            End Get
            Set(value As Date)
                _MonthCalendar.SetDate(value)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The calendar behaviour of a date picker: the popup with its Calendar, and the commit of the typed text
    ''' (MaskBox_LostFocus, attached to the text box's LostFocus).
    ''' </summary>
    Public Class RadDateTimePickerCalendar

        Private ReadOnly _Owner As RadDateTimePickerElement
        Private ReadOnly _Calendar As New RadCalendar()
        Private ReadOnly _Popup As New RadPopupControlBase()

        Public Sub New(poOwner As RadDateTimePickerElement)
            _Owner = poOwner
            _Popup.ClientSize = _Calendar.MonthSize + New Size(2, 2)
            _Calendar.Dock = DockStyle.Fill
            _Popup.Controls.Add(_Calendar)
            AddHandler _Calendar.SelectionChanged, AddressOf Calendar_SelectionChanged
            AddHandler TextBoxElement.TextBoxItem.LostFocus, AddressOf MaskBox_LostFocus
        End Sub

        Public ReadOnly Property DateTimePickerElement As RadDateTimePickerElement
            Get
                Return _Owner
            End Get
        End Property

        Public ReadOnly Property TextBoxElement As RadMaskedEditBoxElement
            Get
                Return _Owner.TextBoxElement
            End Get
        End Property

        Public ReadOnly Property Calendar As RadCalendar
            Get
                Return _Calendar
            End Get
        End Property

        ' Kept as set (the WinForms calendar follows the system culture and has no header menus).
        Public Property HeaderNavigationMode As HeaderNavigationMode
        Public Property Culture As CultureInfo = CultureInfo.CurrentCulture

        ''' <summary>Opens the calendar under the picker on its value (today when it has none).</summary>
        Public Sub ShowDropDown()
            If _Owner.ElementTree Is Nothing OrElse _Popup.Visible OrElse _Popup.ClosedByPressJustNow Then Return
            _Calendar.FocusedDate = If(_Owner.Value, Date.Today)
            Dim loControl As Control = _Owner.ElementTree.Control
            _Popup.ShowPopup(loControl, loControl.PointToScreen(New Point(_Owner.Bounds.Left, _Owner.Bounds.Bottom)))
        End Sub

        Public Sub HideDropDown()
            _Popup.ClosePopup(RadPopupCloseReason.CloseCalled)
        End Sub

        Private Sub Calendar_SelectionChanged(sender As Object, e As EventArgs)
            If Not _Popup.Visible Then Return
            Dim ldOld As Date? = _Owner.Value
            _Owner.Value = _Calendar.FocusedDate.Date + If(ldOld.HasValue, ldOld.Value.TimeOfDay, TimeSpan.Zero)
            HideDropDown()
        End Sub

        ''' <summary>Takes the typed text as the value: a date becomes Value, empty text no value; other text is replaced by the value.</summary>
        Private Sub MaskBox_LostFocus(sender As Object, e As EventArgs)
            _Owner.CommitText()
        End Sub

        Friend Sub Dispose()
            _Popup.Dispose()
        End Sub
    End Class
#End Region

#Region "Date picker"
    ''' <summary>
    ''' A date editor: a masked text box (TextBoxElement, in the date format) and an arrow that opens the calendar.
    ''' Value is Nothing while there is no date.
    ''' </summary>
    Public Class RadDateTimePickerElement
        Inherits LightVisualElement

        Private _TextBoxElement As RadMaskedEditBoxElement
        Private _Behavior As RadDateTimePickerCalendar
        Private _Value As Date?
        Private _Format As DateTimePickerFormat
        Private _CustomFormat As String

        Public Event ValueChanged As EventHandler
        Public Event Opening As CancelEventHandler

        Protected Overrides Sub CreateChildElements()
            _Format = DateTimePickerFormat.Long
            _TextBoxElement = New RadMaskedEditBoxElement()
            Dim loArrow As New RadButtonElement() With {.Text = "▼", .MinSize = New Size(17, 0)}
            loArrow.Font = New Font(SystemFonts.DefaultFont.FontFamily, 6)
            Dim loPanel As New DockLayoutPanel()
            DockLayoutPanel.SetDock(loArrow, Layouts.Dock.Right)
            loPanel.Children.Add(loArrow)
            loPanel.Children.Add(_TextBoxElement)
            Children.Add(loPanel)
            _TextBoxElement.MaskType = MaskType.DateTime
            _Behavior = New RadDateTimePickerCalendar(Me)
            AddHandler loArrow.Click, Sub(s, e) ShowDropDown()
            AddHandler _TextBoxElement.TextBoxItem.KeyDown, AddressOf TextBox_KeyDown
            ApplyFormat()
        End Sub

        Public ReadOnly Property TextBoxElement As RadMaskedEditBoxElement
            Get
                Return _TextBoxElement
            End Get
        End Property

        Public ReadOnly Property CurrentBehavior As RadDateTimePickerCalendar
            Get
                Return _Behavior
            End Get
        End Property

        Public Function GetCurrentBehavior() As RadDateTimePickerCalendar
            Return _Behavior
        End Function

        Public ReadOnly Property Calendar As RadDateTimePickerCalendar
            Get
                Return _Behavior
            End Get
        End Property

        ''' <summary>
        ''' Only stored: nothing here draws it in the empty text box, whereas Telerik's picker
        ''' displays NullText while it has no value.
        ''' </summary>
        Public Property NullText As String

        Public Property Format As DateTimePickerFormat
            Get
                Return _Format
            End Get
            Set(value As DateTimePickerFormat)
                _Format = value
                ApplyFormat()
            End Set
        End Property

        Public Property CustomFormat As String
            Get
                Return _CustomFormat
            End Get
            Set(value As String)
                _CustomFormat = value
                ApplyFormat()
            End Set
        End Property

        ''' <summary>Shows the value in the .NET date format of Format (CustomFormat for Custom).</summary>
        Private Sub ApplyFormat()
            Dim loFormat As DateTimeFormatInfo = CultureInfo.CurrentCulture.DateTimeFormat
            Select Case _Format
                Case DateTimePickerFormat.Short
                    _TextBoxElement.Mask = loFormat.ShortDatePattern
                Case DateTimePickerFormat.Time
                    _TextBoxElement.Mask = loFormat.LongTimePattern
                Case Else
                    _TextBoxElement.Mask = If(_Format = DateTimePickerFormat.Custom AndAlso Not String.IsNullOrEmpty(_CustomFormat), _CustomFormat, loFormat.LongDatePattern)
            End Select
            _TextBoxElement.Value = _Value
        End Sub

        ''' <summary>The date, Nothing while there is none.</summary>
        Public Property Value As Date?
            Get
                Return _Value
            End Get
            Set(value As Date?)
                Dim llChanged As Boolean = Not Nullable.Equals(value, _Value)
                _Value = value
                _TextBoxElement.Value = value
                If llChanged Then RaiseEvent ValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Sub SetToNullValue()
            Value = Nothing
        End Sub

        ''' <summary>Takes the text box's text as the value (see RadDateTimePickerCalendar).</summary>
        Friend Sub CommitText()
            Dim loDate As Object = _TextBoxElement.Value
            If TypeOf loDate Is Date Then
                Value = CDate(loDate)
            ElseIf String.IsNullOrWhiteSpace(_TextBoxElement.TextBoxItem.Text) Then
                SetToNullValue()
            Else
                _TextBoxElement.Value = _Value
            End If
        End Sub

        ''' <summary>Opens the calendar unless an Opening handler cancels.</summary>
        Public Sub ShowDropDown()
            CommitText()
            Dim loArgs As New CancelEventArgs()
            RaiseEvent Opening(Me, loArgs)
            If Not loArgs.Cancel Then _Behavior.ShowDropDown()
        End Sub

        Private Sub TextBox_KeyDown(sender As Object, e As KeyEventArgs)
            If e.KeyCode = Keys.Enter Then
                CommitText()
            ElseIf (e.KeyCode = Keys.Down AndAlso e.Alt) OrElse e.KeyCode = Keys.F4 Then
                ShowDropDown()
                e.Handled = True
            End If
        End Sub

        ''' <summary>
        ''' Draws nothing, so the element gets no background or border of its own from this stub; in
        ''' Telerik the element is painted according to its theme.
        ''' </summary>
        Protected Overrides Sub PaintElement(g As Graphics)
        End Sub

        Protected Overrides Sub DisposeManagedResources()
            _Behavior.Dispose()
            MyBase.DisposeManagedResources()
        End Sub
    End Class

    ''' <summary>A control that shows a RadDateTimePickerElement.</summary>
    Public Class RadDateTimePicker
        Inherits RadEditorControl

        Private ReadOnly _Element As New RadDateTimePickerElement()

        Public Event Opening As CancelEventHandler

        Public Sub New()
            RootElement.Children.Add(_Element)
            AddHandler _Element.Opening, Sub(s, e) RaiseEvent Opening(Me, e)
            AddHandler _Element.TextBoxElement.TextBoxItem.TextChanged, Sub(s, e) OnTextChanged(e)
        End Sub

        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(164, 20)
            End Get
        End Property

        Public ReadOnly Property DateTimePickerElement As RadDateTimePickerElement
            Get
                Return _Element
            End Get
        End Property

        Public Overrides Property Text As String
            Get
                Return _Element.TextBoxElement.TextBoxItem.Text
            End Get
            Set(value As String)
                _Element.TextBoxElement.TextBoxItem.Text = value
                _Element.CommitText()
            End Set
        End Property

        ''' <summary>The date; Date.MinValue while there is none.</summary>
        Public Property Value As Date
            Get
                Return If(_Element.Value, Date.MinValue)
            End Get
            Set(value As Date)
                _Element.Value = value
            End Set
        End Property

        Public Property NullableValue As Date?
            Get
                Return _Element.Value
            End Get
            Set(value As Date?)
                _Element.Value = value
            End Set
        End Property

        Public Property NullText As String
            Get
                Return _Element.NullText
            End Get
            Set(value As String)
                _Element.NullText = value
            End Set
        End Property

        Public Property Format As DateTimePickerFormat
            Get
                Return _Element.Format
            End Get
            Set(value As DateTimePickerFormat)
                _Element.Format = value
            End Set
        End Property

        Public Property CustomFormat As String
            Get
                Return _Element.CustomFormat
            End Get
            Set(value As String)
                _Element.CustomFormat = value
            End Set
        End Property

        Public Sub SetToNullValue()
            _Element.SetToNullValue()
        End Sub

        ''' <summary>Releases the element and with it the calendar popup.</summary>
        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _Element.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>
    ''' A time editor: a masked text box in the culture's short time format. Value is Nothing while the box is empty;
    ''' typed text is taken on Enter and when the box is left.
    ''' </summary>
    Public Class RadTimePicker
        Inherits RadEditorControl

        Private ReadOnly _TextBoxElement As New RadMaskedEditBoxElement()
        Private _Value As Date?
        Private _Culture As CultureInfo = CultureInfo.CurrentCulture

        ''' <summary>
        ''' No drop-down is built, so a time can only be typed; Telerik's RadTimePicker also opens a
        ''' popup for picking hours and minutes.
        ''' </summary>
        Public Sub New()
            _TextBoxElement.MaskType = MaskType.FreeFormDateTime
            _TextBoxElement.Mask = _Culture.DateTimeFormat.ShortTimePattern
            RootElement.Children.Add(_TextBoxElement)
            AddHandler _TextBoxElement.TextBoxItem.LostFocus, Sub(s, e) CommitText()
            AddHandler _TextBoxElement.TextBoxItem.KeyDown, Sub(s, e) If e.KeyCode = Keys.Enter Then CommitText()
        End Sub

        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(100, 20)
            End Get
        End Property

        ''' <summary>
        ''' Kept as set but never shown in the empty box, unlike Telerik's RadTimePicker, which
        ''' displays NullText while it has no value.
        ''' </summary>
        Public Property NullText As String

        Public Property Culture As CultureInfo
            Get
                Return _Culture
            End Get
            Set(value As CultureInfo)
                _Culture = If(value, CultureInfo.CurrentCulture)
                _TextBoxElement.Culture = _Culture
                _TextBoxElement.Mask = _Culture.DateTimeFormat.ShortTimePattern
                _TextBoxElement.Value = _Value
            End Set
        End Property

        Public Property Value As Date?
            Get
                Return _Value
            End Get
            Set(value As Date?)
                _Value = value
                _TextBoxElement.Value = value
            End Set
        End Property

        Private Sub CommitText()
            Dim loTime As Object = _TextBoxElement.Value
            If TypeOf loTime Is Date Then
                Value = CDate(loTime)
            ElseIf String.IsNullOrWhiteSpace(_TextBoxElement.TextBoxItem.Text) Then
                Value = Nothing
            Else
                _TextBoxElement.Value = _Value
            End If
        End Sub
    End Class
#End Region

#Region "Colour"
    ''' <summary>
    ''' A colour picking form: swatches of basic colours and, as switched on, of professional, system and web colours,
    ''' a button for any other colour (WinForms ColorDialog), OK and Cancel.
    ''' </summary>
    Public Class RadColorDialogForm
        Inherits Form

        Private ReadOnly _Swatches As New FlowLayoutPanel() With {.Dock = DockStyle.Fill, .AutoScroll = True}
        Private ReadOnly _Sample As New Panel() With {.Width = 48, .Dock = DockStyle.Left, .BorderStyle = BorderStyle.FixedSingle}
        Private _SelectedColor As Color = Color.Black

        Public Sub New()
            Text = "Colors"
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterParent
            MinimizeBox = False
            MaximizeBox = False
            ShowInTaskbar = False
            ClientSize = New Size(420, 300)
            Dim loBottom As New FlowLayoutPanel() With {.Dock = DockStyle.Bottom, .Height = 32, .FlowDirection = FlowDirection.RightToLeft}
            Dim loCancel As New Button() With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
            Dim loOk As New Button() With {.Text = "OK", .DialogResult = DialogResult.OK}
            Dim loMore As New Button() With {.Text = "More...", .AutoSize = True}
            AddHandler loMore.Click, AddressOf More_Click
            loBottom.Controls.AddRange({loCancel, loOk, loMore, _Sample})
            Controls.Add(_Swatches)
            Controls.Add(loBottom)
            AcceptButton = loOk
            CancelButton = loCancel
        End Sub

        Public Property ShowProfessionalColors As Boolean = True
        Public Property ShowSystemColors As Boolean = True
        Public Property ShowWebColors As Boolean = True

        Public Property SelectedColor As Color
            Get
                Return _SelectedColor
            End Get
            Set(value As Color)
                _SelectedColor = value
                _Sample.BackColor = value
            End Set
        End Property

        ''' <summary>Builds the swatches for the switched-on colour sets.</summary>
        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            _Swatches.Controls.Clear()
            AddSwatches("Basic", {Color.Black, Color.White, Color.Gray, Color.Silver, Color.Maroon, Color.Red, Color.Olive, Color.Yellow,
                                  Color.Green, Color.Lime, Color.Teal, Color.Aqua, Color.Navy, Color.Blue, Color.Purple, Color.Fuchsia})
            If ShowProfessionalColors Then
                AddSwatches("Professional", GetType(ProfessionalColors).GetProperties(BindingFlags.Public Or BindingFlags.Static).
                    Where(Function(p) p.PropertyType Is GetType(Color)).Select(Function(p) CType(p.GetValue(Nothing), Color)))
            End If
            Dim laKnown As Color() = [Enum].GetValues(GetType(KnownColor)).Cast(Of KnownColor)().Select(Function(k) Color.FromKnownColor(k)).ToArray()
            If ShowSystemColors Then AddSwatches("System", laKnown.Where(Function(c) c.IsSystemColor))
            If ShowWebColors Then AddSwatches("Web", laKnown.Where(Function(c) Not c.IsSystemColor AndAlso c.A = 255))
            SelectedColor = _SelectedColor
        End Sub

        Private Sub AddSwatches(pcTitle As String, poColors As IEnumerable(Of Color))
            Dim loTitle As New Label() With {.Text = pcTitle, .AutoSize = True}
            _Swatches.Controls.Add(loTitle)
            _Swatches.SetFlowBreak(loTitle, True)
            Dim loLast As Control = Nothing
            For Each loColor As Color In poColors
                Dim loSwatch As New Panel() With {.Size = New Size(18, 18), .BackColor = loColor, .BorderStyle = BorderStyle.FixedSingle, .Margin = New Padding(1)}
                AddHandler loSwatch.Click, Sub(s, e) SelectedColor = loColor
                AddHandler loSwatch.DoubleClick, Sub(s, e)
                                                     SelectedColor = loColor
                                                     DialogResult = DialogResult.OK
                                                 End Sub
                _Swatches.Controls.Add(loSwatch)
                loLast = loSwatch
            Next
            If loLast IsNot Nothing Then _Swatches.SetFlowBreak(loLast, True)
        End Sub

        Private Sub More_Click(sender As Object, e As EventArgs)
            Using loDialog As New ColorDialog() With {.Color = _SelectedColor, .FullOpen = True}
                If loDialog.ShowDialog(Me) = DialogResult.OK Then SelectedColor = loDialog.Color
            End Using
        End Sub
    End Class

    ''' <summary>Shows its ColorDialogForm as a dialog.</summary>
    Public Class RadColorDialog
        Inherits Component

        Private ReadOnly _ColorDialogForm As New RadColorDialogForm()

        Public ReadOnly Property ColorDialogForm As RadColorDialogForm
            Get
                Return _ColorDialogForm
            End Get
        End Property

        Public Property SelectedColor As Color
            Get
                Return _ColorDialogForm.SelectedColor
            End Get
            Set(value As Color)
                _ColorDialogForm.SelectedColor = value
            End Set
        End Property

        Public Function ShowDialog(Optional poOwner As IWin32Window = Nothing) As DialogResult
            Return _ColorDialogForm.ShowDialog(poOwner)
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _ColorDialogForm.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>
    ''' A colour editor: a swatch, a text box with the colour's name (a typed name or #RRGGBB is taken when the box is
    ''' left) and a button that opens ColorDialog.
    ''' </summary>
    Public Class RadColorBox
        Inherits RadEditorControl

        Private ReadOnly _TextBoxElement As New RadTextBoxElement()
        Private ReadOnly _Swatch As New LightVisualElement() With {.MinSize = New Size(18, 0), .DrawBorder = True}
        Private ReadOnly _ColorDialog As New RadColorDialog()
        Private _Value As Color

        Public Sub New()
            Dim loButton As New RadButtonElement() With {.Text = "...", .MinSize = New Size(20, 0)}
            Dim loPanel As New DockLayoutPanel()
            DockLayoutPanel.SetDock(_Swatch, Layouts.Dock.Left)
            DockLayoutPanel.SetDock(loButton, Layouts.Dock.Right)
            loPanel.Children.Add(_Swatch)
            loPanel.Children.Add(loButton)
            loPanel.Children.Add(_TextBoxElement)
            RootElement.Children.Add(loPanel)
            AddHandler loButton.Click, AddressOf Button_Click
            AddHandler _TextBoxElement.TextBoxItem.LostFocus, Sub(s, e) CommitText()
            Value = Color.Black
        End Sub

        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(150, 20)
            End Get
        End Property

        Public ReadOnly Property ColorDialog As RadColorDialog
            Get
                Return _ColorDialog
            End Get
        End Property

        Public Property Value As Color
            Get
                Return _Value
            End Get
            Set(value As Color)
                _Value = value
                _Swatch.BackColor = value
                _TextBoxElement.TextBoxItem.Text = If(value.IsNamedColor, value.Name, ColorTranslator.ToHtml(value))
            End Set
        End Property

        Private Sub CommitText()
            Try
                Value = ColorTranslator.FromHtml(_TextBoxElement.TextBoxItem.Text.Trim())
            Catch ex As Exception
                Value = _Value
            End Try
        End Sub

        Private Sub Button_Click(sender As Object, e As EventArgs)
            _ColorDialog.SelectedColor = _Value
            If _ColorDialog.ShowDialog(FindForm()) = DialogResult.OK Then Value = _ColorDialog.SelectedColor
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _ColorDialog.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class
#End Region

End Namespace
