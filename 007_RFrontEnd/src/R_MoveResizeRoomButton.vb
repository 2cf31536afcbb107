' Lays out room buttons on a container so the user can drag and resize them with the mouse, and
' saves or restores their geometry as lists of room properties. R_InitRoomsState and
' R_LoadRoomsState clear the container, build one R_RoomButton per entry and pass each to
' R_BindingControl. R_BindingControl hooks the mouse handlers and registers the button in a
' dictionary keyed by the normalized room number. The mouse-down, mouse-move and mouse-up handlers
' share one set of drag flags, edge flags and a start point, so each instance runs one drag at a
' time. R_EditType gates every editing path, and a right-click in edit mode opens a lazily built
' menu that can change a button's status direction and room number.
Imports Telerik.WinControls
Imports Telerik.WinControls.UI

Public Class R_MoveResizeRoomButton
    Implements IDisposable

#Region "Declarations"

#Region "Public Declarataion"
    ''' <summary>
    ''' None turns mouse editing off and allows hover tooltips. Move allows only dragging, and
    ''' Resize allows only edge resizing. MoveAndResize resizes when the press lands on an edge and
    ''' moves the button otherwise.
    ''' </summary>
    Public Enum MoveOrResize
        None = 0
        Move = 1
        Resize = 2
        MoveAndResize = 3
    End Enum

    ''' <summary>
    ''' Raised from a right mouse click. Before raising it, the code sets R_ShowingCustomMenu, which
    ''' keeps hover tooltips from appearing until the mouse leaves a button.
    ''' </summary>
    Public Event R_CustomMenu(poRoomObject As R_RoomButton)
    Public Event R_RoomButtonMouseClick(poRoomObject As R_RoomButton)
    Public Property R_ShowingCustomMenu As Boolean
    ''' <summary>
    ''' Read by every mouse handler. When it is None, only clicks and tooltips stay active.
    ''' </summary>
    Public Property R_EditType As MoveOrResize

    ''' <summary>
    ''' The setter updates the menu's room-number text box only if the menu already exists.
    ''' InstantiateContextMenu assigns the property again after it builds the menu, so a value set
    ''' earlier still takes effect.
    ''' </summary>
    Public Property R_CanChangeRoomNumber As Boolean
        Get
            Return _CanChangeRoomNumber
        End Get
        Set(value As Boolean)
            _CanChangeRoomNumber = value
            If _MnuTxtRoomNo IsNot Nothing Then
                _MnuTxtRoomNo.Enabled = _CanChangeRoomNumber
            End If
        End Set
    End Property

#End Region

#Region "Private Declaration"

    ''' <summary>
    ''' _IsMoving and _IsResizing are set on mouse down and cleared on mouse up, and they block a
    ''' second drag from starting. _IsMoveIsInternal flips on every mouse move during a drag, so
    ''' only every second event moves the button.
    ''' </summary>
    Private _IsMoving, _IsMoveIsInternal, _IsResizing As Boolean
    ''' <summary>
    ''' The pointer position in the button's own coordinates at mouse down. Every move and resize
    ''' delta is measured from this point.
    ''' </summary>
    Private _oCursorStartPoint As Point
    ''' <summary>
    ''' The button size at the start of a resize. Right and bottom edges compute their new size as
    ''' this size plus the pointer delta.
    ''' </summary>
    Private _oCurrentControlStartSize As Size
    ''' <summary>
    ''' The four edge flags are recomputed only while no drag is running. The edge hit at mouse down
    ''' therefore decides the whole resize.
    ''' </summary>
    Private _IsMouseIsInLeftEdge As Boolean
    Private _IsMouseIsInRightEdge As Boolean
    Private _IsMouseIsInTopEdge As Boolean
    Private _IsMouseIsInBottomEdge As Boolean
    ''' <summary>
    ''' Maps normalized room numbers to buttons. Dictionary.Add throws ArgumentException on a
    ''' duplicate key, so two rooms whose numbers normalize to the same key cannot both be bound.
    ''' </summary>
    Private _oRoomButtonsCollection As Dictionary(Of String, R_RoomButton)
    Private _CanChangeRoomNumber As Boolean
    Private _ToolTip As New RadToolTip
    ''' <summary>
    ''' The button whose tooltip is showing. A repeated hover on the same room number does not show
    ''' the tooltip again.
    ''' </summary>
    Private _CurrentButton As R_RoomButton

#End Region

#Region "ContextMenuDeclaration"
    ''' <summary>
    ''' The two entries of the status-style combo, added in InstantiateContextMenu.
    ''' </summary>
    Private _MnuDescriptionTextListDataItem As New DescriptionTextListDataItem
    Private _MnuListDataItem As New RadListDataItem

    Private _MnuCtxMenuRoom As RadContextMenu
    Private _MnuLblHeaderRoom As RadMenuHeaderItem
    Private _MnuSpt1 As RadMenuSeparatorItem
    Private _MnuCboStatusStyle As RadMenuComboItem
    Private _MnuSpt2 As RadMenuSeparatorItem
    Private _MnuLblStatusStyle As RadMenuItem
    Private _MnuLblRoomNo As RadMenuItem
    Private _MnuHostRoomNo As RadMenuHostItem
    Private _MnuFlwPnlRoomNo As FlowLayoutPanel
    Private _MnuTxtRoomNo As RadTextBox
    Private _MnuBtnOk As RadButton
    Private _MnuBtnCancel As RadButton
    ''' <summary>
    ''' The button that was right-clicked to open the menu. The OK handler applies its changes to
    ''' this button.
    ''' </summary>
    Private _oActiveRoomButton As R_RoomButton
    ''' <summary>
    ''' Set by the combo's SelectedIndexChanged handler. The OK handler changes the status direction
    ''' only when this flag is True.
    ''' </summary>
    Private _MnuIsChangePosition As Boolean
#End Region

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Ignores any saved geometry and cascades the buttons diagonally 5 px apart. The first button
    ''' goes to (5,5), the second to (10,10), and so on. Room numbers are trimmed here, and the
    ''' dictionary key is normalized separately.
    ''' </summary>
    Public Sub R_InitRoomsState(poContainer As Control,
                                poRoomProperties As List(Of R_RoomButton.R_RoomProperties))

        Dim lnCurRoomNo As Int32 = 1
        Dim loRoomButton As R_RoomButton
        SetToolTipBehavior()
        R_ClearAll(poContainer)


        For Each loParam In poRoomProperties
            loRoomButton = New R_RoomButton()
            With loRoomButton
                .R_RoomNumber = loParam.RoomNumber.Trim()
                .Left = lnCurRoomNo * 5
                .Top = lnCurRoomNo * 5
            End With
            ' A room number that normalizes to an existing key throws here, after the button has
            ' already been added to the container.
            R_BindingControl(poContainer, loRoomButton)
            loRoomButton.BringToFront()
            lnCurRoomNo += 1
        Next

    End Sub

    ''' <summary>
    ''' Restores saved geometry with Int32.Parse, so a non-numeric RoomDirection, Left, Top, Width
    ''' or Height throws FormatException. Entries with an empty Left are cascaded instead, and only
    ''' those advance the counter. For example, with entries saved, empty, empty, the second goes to
    ''' (5,5) and the third to (10,10).
    ''' </summary>
    Public Sub R_LoadRoomsState(poContainer As Control,
                                poRoomProperties As List(Of R_RoomButton.R_RoomProperties))

        Dim lnCurRoomNo As Int32 = 1
        Dim loRoomButton As R_RoomButton

        SetToolTipBehavior()
        R_ClearAll(poContainer)

        For Each loParam In poRoomProperties
            loRoomButton = New R_RoomButton()

            With loRoomButton
                .R_RoomNumber = loParam.RoomNumber.ToUpper()

                If String.IsNullOrEmpty(loParam.Left) Then
                    .BringToFront()
                    .Left = lnCurRoomNo * 5
                    .Top = lnCurRoomNo * 5
                    lnCurRoomNo += 1
                Else
                    ' The parsed integer is assigned straight to the button's status-direction
                    ' property.
                    .R_RoomStatusDirection = Int32.Parse(loParam.RoomDirection)
                    .Left = Int32.Parse(loParam.Left)
                    .Top = Int32.Parse(loParam.Top)
                    .Width = Int32.Parse(loParam.Width)
                    .Height = Int32.Parse(loParam.Height)
                End If

            End With

            R_BindingControl(poContainer, loRoomButton)
            loRoomButton.BringToFront()
        Next

    End Sub

    ''' <summary>
    ''' Returns one entry per registered button, taken from GetSizeAndLocation. The order follows
    ''' dictionary enumeration, not the z-order in the container.
    ''' </summary>
    Public Function R_SaveRoomState() As List(Of R_RoomButton.R_RoomProperties)
        Dim loResult As List(Of R_RoomButton.R_RoomProperties)

        loResult = New List(Of R_RoomButton.R_RoomProperties)

        For Each loButton In _oRoomButtonsCollection.Values
            loResult.Add(loButton.GetSizeAndLocation())
        Next

        Return loResult
    End Function

    ''' <summary>
    ''' The container must not be Nothing, because CleanContainer reads its Controls collection.
    ''' Buttons are removed from the container first, then their handlers are unhooked and the
    ''' dictionary is emptied.
    ''' </summary>
    Public Sub R_ClearAll(poContainer As Object)
        CleanContainer(poContainer)
        CleanControlCollection()
    End Sub

    ''' <summary>
    ''' Resets the shared drag state, so binding a button in the middle of a drag cancels that drag.
    ''' The container is optional: with Nothing, the button is only hooked and registered.
    ''' </summary>
    Public Sub R_BindingControl(poContainer As Control, poControl As R_RoomButton)
        _IsMoving = False
        _IsResizing = False
        _IsMoveIsInternal = False
        _oCursorStartPoint = Point.Empty
        _IsMouseIsInLeftEdge = False
        _IsMouseIsInLeftEdge = False
        _IsMouseIsInRightEdge = False
        _IsMouseIsInTopEdge = False
        _IsMouseIsInBottomEdge = False

        ' These six handlers are removed again in CleanControlCollection, and any new handler must
        ' be added there too.
        AddHandler poControl.MouseClick, AddressOf RoomButtonMouseClick
        AddHandler poControl.MouseDown, AddressOf StartMovingOrResizing
        AddHandler poControl.MouseUp, AddressOf StopDragOrResizing
        AddHandler poControl.MouseMove, AddressOf MoveControl

        'SHOW TOOLTIP
        AddHandler poControl.MouseHover, AddressOf RoomButtonMouseHover
        AddHandler poControl.MouseLeave, AddressOf RoomButtonMouseLeave

        If poContainer IsNot Nothing Then
            poContainer.Controls.Add(poControl)
        End If
        ' Registration happens after the button joins the container, so a duplicate key leaves the
        ' button on screen but unregistered.
        _oRoomButtonsCollection.Add(_StringToKey(poControl.R_RoomNumber), poControl)

    End Sub

    ''' <summary>
    ''' Normalizes the lookup the same way as registration, so "101 a" finds a button stored as "101
    ''' A". It returns Nothing when no button matches.
    ''' </summary>
    Public Function R_GetRoomControl(pcRoomNo As String) As R_RoomButton
        Dim loResult As R_RoomButton = Nothing

        If _oRoomButtonsCollection.ContainsKey(_StringToKey(pcRoomNo)) = True Then
            loResult = _oRoomButtonsCollection(_StringToKey(pcRoomNo))
        End If

        Return loResult
    End Function

    Public Function R_GetRoomControls() As List(Of R_RoomButton)
        ' Returns a new list, so changing it does not change the registered set.
        Return _oRoomButtonsCollection.Values.ToList()
    End Function

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' The left button raises R_RoomButtonMouseClick. The right button marks the custom menu as
    ''' showing and hides the tooltip both before and after the R_CustomMenu handlers run. Other
    ''' buttons do nothing.
    ''' </summary>
    Private Sub RoomButtonMouseClick(loControl As Control, e As System.Windows.Forms.MouseEventArgs)
        Select Case e.Button
            Case System.Windows.Forms.MouseButtons.Left
                RaiseEvent R_RoomButtonMouseClick(loControl)
            Case System.Windows.Forms.MouseButtons.Right
                R_ShowingCustomMenu = True
                _ToolTip.Hide()
                RaiseEvent R_CustomMenu(loControl)
                _ToolTip.Hide()
        End Select
    End Sub

    ''' <summary>
    ''' Shows a tooltip only outside edit mode, only while no custom menu is showing, and only for a
    ''' room number different from the current one, compared without case.
    ''' </summary>
    Private Sub RoomButtonMouseHover(loControl As Control, e As EventArgs)
        If R_EditType <> MoveOrResize.None OrElse R_ShowingCustomMenu Then
            Return
        End If

        If Not _CurrentButton Is Nothing Then
            If (_CurrentButton.R_RoomNumber.Equals(DirectCast(loControl, R_RoomButton).R_RoomNumber, StringComparison.InvariantCultureIgnoreCase)) Then
                Return
            End If
        End If

        If R_ShowingCustomMenu Then
            Return
        End If

        ' Remembering the button here stops further hover events on it from showing the tooltip
        ' again until MouseLeave clears it.
        _CurrentButton = loControl
        _ToolTip.Show(_CurrentButton.R_ToolTip)
    End Sub

    ''' <summary>
    ''' In edit mode the tooltip state is kept. Otherwise it clears the current button, hides the
    ''' tooltip and ends the custom-menu state, so hovering works again.
    ''' </summary>
    Private Sub RoomButtonMouseLeave(loControl As Control, e As EventArgs)

        If R_EditType <> MoveOrResize.None Then
            Return
        End If

        _CurrentButton = Nothing
        _ToolTip.Hide()
        R_ShowingCustomMenu = False

    End Sub

    ''' <summary>
    ''' Runs only in edit mode. A right press opens the room-settings menu and never starts a drag.
    ''' Any other press starts a resize if the last mouse move flagged an edge and the mode allows
    ''' resizing. If not, it starts a move when the mode allows moving.
    ''' </summary>
    Private Sub StartMovingOrResizing(loControl As Control, e As System.Windows.Forms.MouseEventArgs)
        If R_EditType = MoveOrResize.None Then
            Return
        Else
            If e.Button = System.Windows.Forms.MouseButtons.Right Then
                If R_EditType = MoveOrResize.None Then
                    Return
                End If

                ' The menu is built once, on the first right press in edit mode.
                If _MnuCtxMenuRoom Is Nothing Then
                    InstantiateContextMenu()
                End If

                ' The menu is shown in screen coordinates, so the press point is converted from
                ' button coordinates.
                Dim ScreenPoint As Point = loControl.PointToScreen(e.Location)
                _MnuIsChangePosition = False
                _MnuCtxMenuRoom.Show(ScreenPoint.X, ScreenPoint.Y)
                _oActiveRoomButton = DirectCast(loControl, R_RoomButton)
                ' Syncs the combo to the button: LeftToRight selects index 0 and TopToDown selects
                ' index 1. Any other value leaves the previous selection.
                Select Case _oActiveRoomButton.R_RoomStatusDirection
                    Case R_RoomButton.eRoomStatusDirection.LeftToRight
                        _MnuCboStatusStyle.ComboBoxElement.SelectedIndex = 0
                    Case R_RoomButton.eRoomStatusDirection.TopToDown
                        _MnuCboStatusStyle.ComboBoxElement.SelectedIndex = 1
                End Select
                _MnuTxtRoomNo.Text = _oActiveRoomButton.R_RoomNumber
                Return
            End If
            ' Ignores a second press while a drag is already running.
            If _IsMoving OrElse _IsResizing Then
                Return
            End If
            If Not (R_EditType = MoveOrResize.Move) AndAlso (_IsMouseIsInRightEdge OrElse _IsMouseIsInLeftEdge OrElse _IsMouseIsInTopEdge OrElse _IsMouseIsInBottomEdge) Then
                _IsResizing = True
                _oCurrentControlStartSize = loControl.Size
            ElseIf Not R_EditType = MoveOrResize.Resize Then
                _IsMoving = True
                'MOVING CURSOR
                loControl.Cursor = Cursors.Hand
            End If
            ' Capturing the mouse keeps MouseMove and MouseUp arriving at this button when a fast
            ' drag takes the pointer outside it.
            _oCursorStartPoint = New System.Drawing.Point(e.X, e.Y)
            loControl.Capture = True
        End If

    End Sub

    ''' <summary>
    ''' While idle, each move refreshes the edge flags and the cursor. During a drag the flags stay
    ''' frozen and the pointer delta is applied to the button.
    ''' </summary>
    Private Sub MoveControl(loControl As Control, e As System.Windows.Forms.MouseEventArgs)
        If R_EditType = MoveOrResize.None Then
            Return
        End If

        If Not _IsResizing AndAlso Not _IsMoving Then
            UpdateMouseEdgeProperties(loControl, New Point(e.X, e.Y))
            UpdateMouseCursor(loControl)
        End If

        If _IsResizing Then
            ' Left and top edges move the button's origin along with the pointer, so the delta
            ' from the press point is an increment applied to the current size. For example,
            ' pressed at x=1, a pointer at x=-3 gives delta -4: width grows by 4 and Left drops by
            ' 4, which puts the pointer back at x=1.
            If _IsMouseIsInLeftEdge Then
                If _IsMouseIsInTopEdge Then
                    loControl.Width -= (e.X - _oCursorStartPoint.X)
                    loControl.Left += (e.X - _oCursorStartPoint.X)
                    loControl.Height -= (e.Y - _oCursorStartPoint.Y)
                    loControl.Top += (e.Y - _oCursorStartPoint.Y)
                ElseIf _IsMouseIsInBottomEdge Then
                    loControl.Width -= (e.X - _oCursorStartPoint.X)
                    loControl.Left += (e.X - _oCursorStartPoint.X)
                    loControl.Height = (e.Y - _oCursorStartPoint.Y) + _oCurrentControlStartSize.Height
                Else
                    loControl.Width -= (e.X - _oCursorStartPoint.X)
                    loControl.Left += (e.X - _oCursorStartPoint.X)
                End If
            ElseIf _IsMouseIsInRightEdge Then
                If _IsMouseIsInTopEdge Then
                    loControl.Width = (e.X - _oCursorStartPoint.X) + _oCurrentControlStartSize.Width
                    loControl.Height -= (e.Y - _oCursorStartPoint.Y)
                    loControl.Top += (e.Y - _oCursorStartPoint.Y)
                ElseIf _IsMouseIsInBottomEdge Then
                    loControl.Width = (e.X - _oCursorStartPoint.X) + _oCurrentControlStartSize.Width
                    loControl.Height = (e.Y - _oCursorStartPoint.Y) + _oCurrentControlStartSize.Height
                Else
                    loControl.Width = (e.X - _oCursorStartPoint.X) + _oCurrentControlStartSize.Width
                End If
            Else
                If _IsMouseIsInTopEdge Then
                    loControl.Height -= (e.Y - _oCursorStartPoint.Y)
                    loControl.Top += (e.Y - _oCursorStartPoint.Y)
                ElseIf _IsMouseIsInBottomEdge Then
                    loControl.Height = (e.Y - _oCursorStartPoint.Y) + _oCurrentControlStartSize.Height
                Else
                    ' If no edge flag is set, the resize ends at once.
                    StopDragOrResizing(loControl, EventArgs.Empty)
                End If
            End If
        ElseIf _IsMoving Then
            ' The button moves by the pointer's offset from the press point. For example, pressed
            ' at (10,10) with the pointer now at (15,12), it shifts by (5,2), which puts the
            ' pointer back at the press point. Only alternate events apply the shift.
            _IsMoveIsInternal = Not _IsMoveIsInternal
            If Not _IsMoveIsInternal Then
                'Move CONTROL
                loControl.Location = New System.Drawing.Point(e.X - _oCursorStartPoint.X + loControl.Left, e.Y - _oCursorStartPoint.Y + loControl.Top)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ends both drag kinds and releases capture. In Move mode UpdateMouseCursor returns early, so
    ''' the hand cursor set at drag start stays.
    ''' </summary>
    Private Sub StopDragOrResizing(poControl As Control, e As System.Windows.Forms.MouseEventArgs)
        If R_EditType = MoveOrResize.None Then
            Return
        End If
        _IsResizing = False
        _IsMoving = False
        poControl.Capture = False
        UpdateMouseCursor(poControl)
    End Sub

    ''' <summary>
    ''' Only records that the selection changed. Nothing is applied until OK.
    ''' </summary>
    Private Sub MnuCboStatusStyle_SelectedIndexChanged(sender As Object, e As EventArgs)

        _MnuIsChangePosition = True

    End Sub

    ''' <summary>
    ''' Applies the combo choice when the selection changed: index 0 sets LeftToRight and 1 sets
    ''' TopToDown. A rename happens only when allowed and the new key is free or already belongs to
    ''' this button; otherwise it is silently skipped.
    ''' </summary>
    Private Sub MnuBtnOk_Click(sender As Object, e As EventArgs)

        If _MnuIsChangePosition Then
            Select Case _MnuCboStatusStyle.ComboBoxElement.SelectedIndex
                Case 0
                    _oActiveRoomButton.R_RoomStatusDirection = R_RoomButton.eRoomStatusDirection.LeftToRight
                Case 1
                    _oActiveRoomButton.R_RoomStatusDirection = R_RoomButton.eRoomStatusDirection.TopToDown
            End Select

        End If

        If _CanChangeRoomNumber Then
            Dim lcNewKey As String = _StringToKey(_MnuTxtRoomNo.Text)
            If Not _oRoomButtonsCollection.ContainsKey(lcNewKey) OrElse _oRoomButtonsCollection(lcNewKey) Is _oActiveRoomButton Then
                ' The old key is removed before renaming, because the key is derived from the
                ' current room number.
                _oRoomButtonsCollection.Remove(_StringToKey(_oActiveRoomButton.R_RoomNumber))
                _oActiveRoomButton.R_RoomNumber = _MnuTxtRoomNo.Text
                _oRoomButtonsCollection.Add(_StringToKey(_oActiveRoomButton.R_RoomNumber), _oActiveRoomButton)
            End If
        End If

        ' Closes the menu through the Cancel handler.
        _MnuBtnCancel.PerformClick()

    End Sub

    Private Sub MnuBtnCancel_Click(sender As Object, e As EventArgs)

        ' Closes the menu's drop-down without applying anything.
        _MnuCtxMenuRoom.DropDown.ClosePopup(New PopupCloseInfo(RadPopupCloseReason.Mouse, Nothing))

    End Sub

    ''' <summary>
    ''' Called on every init and load. AutoPopDelay of 1000 ms hides the tooltip after one second.
    ''' </summary>
    Private Sub SetToolTipBehavior()
        'SET TOOLTIP BEHAVIOR
        _ToolTip.ToolTipIcon = ToolTipIcon.Info
        _ToolTip.AutoPopDelay = 1000
        _ToolTip.UseFading = True
        _ToolTip.IsBalloon = True
    End Sub

    ''' <summary>
    ''' Walks backwards so RemoveAt does not shift the indexes not yet visited. With three children
    ''' it checks 2, then 1, then 0. Only R_RoomButton children are removed and disposed; other
    ''' controls stay.
    ''' </summary>
    Private Sub CleanContainer(poContainer As Control)
        Dim lnMaxCount As Int32
        Dim lnStartCount As Int32

        lnMaxCount = poContainer.Controls.Count

        lnStartCount = lnMaxCount - 1

        For lnloop As Int32 = lnStartCount To 0 Step -1
            If TypeOf (poContainer.Controls(lnloop)) Is R_RoomButton Then
                Dim loRemoved As Control = poContainer.Controls(lnloop)
                poContainer.Controls.RemoveAt(lnloop)
                loRemoved.Dispose()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Resets the drag state, unhooks every registered button and empties the dictionary. After
    ''' R_ClearAll the buttons are already disposed, but they are still unhooked here.
    ''' </summary>
    Private Sub CleanControlCollection()
        _IsMoving = False
        _IsResizing = False
        _IsMoveIsInternal = False
        _oCursorStartPoint = Point.Empty
        _IsMouseIsInLeftEdge = False
        _IsMouseIsInLeftEdge = False
        _IsMouseIsInRightEdge = False
        _IsMouseIsInTopEdge = False
        _IsMouseIsInBottomEdge = False

        For Each loButton As R_RoomButton In _oRoomButtonsCollection.Values
            RemoveHandler loButton.MouseClick, AddressOf RoomButtonMouseClick
            RemoveHandler loButton.MouseDown, AddressOf StartMovingOrResizing
            RemoveHandler loButton.MouseUp, AddressOf StopDragOrResizing
            RemoveHandler loButton.MouseMove, AddressOf MoveControl
            RemoveHandler loButton.MouseHover, AddressOf RoomButtonMouseHover
            RemoveHandler loButton.MouseLeave, AddressOf RoomButtonMouseLeave
        Next

        _oRoomButtonsCollection.Clear()
    End Sub

    ''' <summary>
    ''' Spaces become underscores before trimming, so edge spaces are kept as underscores. For
    ''' example, " 12 b" becomes "_12_B", a different key from "12 B".
    ''' </summary>
    Private Function _StringToKey(pcRoomNo As String) As String
        Return pcRoomNo.Replace(" ", "_").Trim().ToUpper()
    End Function

    ''' <summary>
    ''' Uses a 2-pixel tolerance on each side. For width 80, x from -2 to 2 marks the left edge and
    ''' 78 to 82 the right. On buttons 4 px wide or less, left and right can both be set, and the
    ''' left edge then wins. In Move mode the flags are left unchanged.
    ''' </summary>
    Private Sub UpdateMouseEdgeProperties(poControl As Control, poMouseLocationInControl As Point)
        If R_EditType = MoveOrResize.Move Then
            Return
        End If
        _IsMouseIsInLeftEdge = Math.Abs(poMouseLocationInControl.X) <= 2
        _IsMouseIsInRightEdge = Math.Abs(poMouseLocationInControl.X - poControl.Width) <= 2

        _IsMouseIsInTopEdge = Math.Abs(poMouseLocationInControl.Y) <= 2
        _IsMouseIsInBottomEdge = Math.Abs(poMouseLocationInControl.Y - poControl.Height) <= 2
    End Sub

    ''' <summary>
    ''' Top-left and bottom-right corners get the NWSE cursor, the other two corners NESW, side
    ''' edges WE, top and bottom NS, and anywhere else Default.
    ''' </summary>
    Private Sub UpdateMouseCursor(poControl As Control)
        If R_EditType = MoveOrResize.Move Then
            Return
        End If
        If _IsMouseIsInLeftEdge Then
            If _IsMouseIsInTopEdge Then
                poControl.Cursor = Cursors.SizeNWSE
            ElseIf _IsMouseIsInBottomEdge Then
                poControl.Cursor = Cursors.SizeNESW
            Else
                poControl.Cursor = Cursors.SizeWE
            End If
        ElseIf _IsMouseIsInRightEdge Then
            If _IsMouseIsInTopEdge Then
                poControl.Cursor = Cursors.SizeNESW
            ElseIf _IsMouseIsInBottomEdge Then
                poControl.Cursor = Cursors.SizeNWSE
            Else
                poControl.Cursor = Cursors.SizeWE
            End If
        Else
            If _IsMouseIsInTopEdge OrElse _IsMouseIsInBottomEdge Then
                poControl.Cursor = Cursors.SizeNS
            Else
                poControl.Cursor = Cursors.Default
            End If
        End If
    End Sub

    Public Sub New()
        ' The dictionary exists from construction, so R_BindingControl can be called before any
        ' load. R_EditType starts as None.
        _oRoomButtonsCollection = New Dictionary(Of String, R_RoomButton)
    End Sub

#Region "ContextMenu"

    ''' <summary>
    ''' Returns without building anything when editing is off. The menu order is header, separator,
    ''' status label, combo, separator, room-number label, then a host item holding a panel with the
    ''' text box, OK and Cancel.
    ''' </summary>
    Private Sub InstantiateContextMenu()
        If R_EditType = MoveOrResize.None Then
            Exit Sub
        End If

        Me._MnuCtxMenuRoom = New Telerik.WinControls.UI.RadContextMenu
        Me._MnuLblHeaderRoom = New Telerik.WinControls.UI.RadMenuHeaderItem
        Me._MnuSpt1 = New Telerik.WinControls.UI.RadMenuSeparatorItem
        Me._MnuLblStatusStyle = New Telerik.WinControls.UI.RadMenuItem
        Me._MnuCboStatusStyle = New Telerik.WinControls.UI.RadMenuComboItem
        Me._MnuSpt2 = New Telerik.WinControls.UI.RadMenuSeparatorItem
        Me._MnuLblRoomNo = New Telerik.WinControls.UI.RadMenuItem
        Me._MnuFlwPnlRoomNo = New FlowLayoutPanel
        Me._MnuHostRoomNo = New Telerik.WinControls.UI.RadMenuHostItem(_MnuFlwPnlRoomNo)
        Me._MnuTxtRoomNo = New Telerik.WinControls.UI.RadTextBox
        Me._MnuBtnOk = New Telerik.WinControls.UI.RadButton
        Me._MnuBtnCancel = New Telerik.WinControls.UI.RadButton
        ' The three menu handlers are attached here once and live as long as the menu.
        AddHandler Me._MnuCboStatusStyle.ComboBoxElement.SelectedIndexChanged, New Telerik.WinControls.UI.Data.PositionChangedEventHandler(AddressOf Me.MnuCboStatusStyle_SelectedIndexChanged)
        AddHandler Me._MnuBtnOk.Click, New System.EventHandler(AddressOf Me.MnuBtnOk_Click)
        AddHandler Me._MnuBtnCancel.Click, New System.EventHandler(AddressOf Me.MnuBtnCancel_Click)
        Me._MnuCtxMenuRoom.Items.AddRange(New Telerik.WinControls.RadItem() {Me._MnuLblHeaderRoom, Me._MnuSpt1, Me._MnuLblStatusStyle, Me._MnuCboStatusStyle, Me._MnuSpt2, Me._MnuLblRoomNo, Me._MnuHostRoomNo})
        Me._MnuLblHeaderRoom.Enabled = False
        Me._MnuLblHeaderRoom.Name = "MnuLblHeaderRoom"
        Me._MnuLblHeaderRoom.Text = "Room Setting"
        Me._MnuSpt1.Name = "mnuSpt1"
        Me._MnuSpt1.Text = "Status Style"
        Me._MnuLblStatusStyle.DisplayStyle = Telerik.WinControls.DisplayStyle.Text
        Me._MnuLblStatusStyle.Enabled = False
        Me._MnuLblStatusStyle.Name = "MnuLblStatusStyle"
        Me._MnuLblStatusStyle.Text = "Status Style"
        Me._MnuCboStatusStyle.ComboBoxElement.AutoCompleteAppend = Nothing
        Me._MnuCboStatusStyle.ComboBoxElement.AutoCompleteDataSource = Nothing
        Me._MnuCboStatusStyle.ComboBoxElement.AutoCompleteSuggest = Nothing
        Me._MnuCboStatusStyle.ComboBoxElement.DataMember = ""
        Me._MnuCboStatusStyle.ComboBoxElement.DataSource = Nothing
        Me._MnuCboStatusStyle.ComboBoxElement.DefaultValue = Nothing
        Me._MnuCboStatusStyle.ComboBoxElement.DisplayMember = ""
        Me._MnuCboStatusStyle.ComboBoxElement.DropDownAnimationEasing = Telerik.WinControls.RadEasingType.InQuad
        Me._MnuCboStatusStyle.ComboBoxElement.DropDownAnimationEnabled = True
        Me._MnuCboStatusStyle.ComboBoxElement.EditableElementText = ""
        Me._MnuCboStatusStyle.ComboBoxElement.EditorElement = Me._MnuCboStatusStyle.ComboBoxElement
        Me._MnuCboStatusStyle.ComboBoxElement.EditorManager = Nothing
        Me._MnuCboStatusStyle.ComboBoxElement.Filter = Nothing
        Me._MnuCboStatusStyle.ComboBoxElement.FilterExpression = ""
        Me._MnuCboStatusStyle.ComboBoxElement.Focusable = True
        Me._MnuCboStatusStyle.ComboBoxElement.FormatString = ""
        Me._MnuCboStatusStyle.ComboBoxElement.FormattingEnabled = True
        Me._MnuCboStatusStyle.ComboBoxElement.ItemHeight = 18
        ' Items.Add order fixes which text sits at each combo index.
        Me._MnuDescriptionTextListDataItem.Text = "Top And Bottom"
        Me._MnuListDataItem.Text = "Left And Right"
        Me._MnuCboStatusStyle.ComboBoxElement.Items.Add(Me._MnuDescriptionTextListDataItem)
        Me._MnuCboStatusStyle.ComboBoxElement.Items.Add(Me._MnuListDataItem)
        Me._MnuCboStatusStyle.ComboBoxElement.MaxDropDownItems = 0
        Me._MnuCboStatusStyle.ComboBoxElement.MaxLength = 32767
        Me._MnuCboStatusStyle.ComboBoxElement.MaxValue = Nothing
        Me._MnuCboStatusStyle.ComboBoxElement.MinValue = Nothing
        Me._MnuCboStatusStyle.ComboBoxElement.NullValue = Nothing
        Me._MnuCboStatusStyle.ComboBoxElement.OwnerOffset = 0
        Me._MnuCboStatusStyle.ComboBoxElement.ShowImageInEditorArea = True
        Me._MnuCboStatusStyle.ComboBoxElement.SortStyle = Telerik.WinControls.Enumerations.SortStyle.Descending
        Me._MnuCboStatusStyle.ComboBoxElement.Value = Nothing
        Me._MnuCboStatusStyle.ComboBoxElement.ValueMember = ""
        Me._MnuCboStatusStyle.Name = "MnuCboStatusStyle"
        Me._MnuCboStatusStyle.Text = "Top and Bottom"
        Me._MnuSpt2.AccessibleDescription = "Room Number"
        Me._MnuSpt2.AccessibleName = "Room Number"
        Me._MnuSpt2.Name = "mnuSpt2"
        Me._MnuSpt2.Text = "Room Number"
        Me._MnuLblRoomNo.AccessibleDescription = "RadMenuItem1"
        Me._MnuLblRoomNo.AccessibleName = "RadMenuItem1"
        Me._MnuLblRoomNo.DisplayStyle = Telerik.WinControls.DisplayStyle.Text
        Me._MnuLblRoomNo.Enabled = False
        Me._MnuLblRoomNo.Name = "MnuLblRoomNo"
        Me._MnuLblRoomNo.Text = "Room Number"
        ' The host item wraps the flow panel that holds the text box, OK and Cancel.
        Me._MnuHostRoomNo.Margin = New System.Windows.Forms.Padding(20, 10, 10, 10)
        Me._MnuHostRoomNo.Name = "MnuHostRoomNo"
        Me._MnuHostRoomNo.MinSize = New System.Drawing.Size(270, 26)
        Me._MnuFlwPnlRoomNo.AutoSize = True
        Me._MnuFlwPnlRoomNo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me._MnuFlwPnlRoomNo.Controls.Add(Me._MnuTxtRoomNo)
        Me._MnuFlwPnlRoomNo.Controls.Add(Me._MnuBtnOk)
        Me._MnuFlwPnlRoomNo.Controls.Add(Me._MnuBtnCancel)
        Me._MnuFlwPnlRoomNo.Location = New System.Drawing.Point(45, 187)
        Me._MnuFlwPnlRoomNo.Name = "MnuFlwPnlRoomNo"
        Me._MnuFlwPnlRoomNo.Size = New System.Drawing.Size(265, 26)
        Me._MnuFlwPnlRoomNo.TabIndex = 15
        Me._MnuTxtRoomNo.Location = New System.Drawing.Point(3, 3)
        Me._MnuTxtRoomNo.Name = "RadTextBox1"
        Me._MnuTxtRoomNo.Size = New System.Drawing.Size(153, 20)
        Me._MnuTxtRoomNo.TabIndex = 0
        Me._MnuBtnOk.Name = "MnuBtnOk"
        Me._MnuBtnOk.Size = New System.Drawing.Size(50, 20)
        Me._MnuBtnOk.TabIndex = 1
        Me._MnuBtnOk.Text = "OK"
        Me._MnuBtnCancel.Name = "MnuBtnCancel"
        Me._MnuBtnCancel.Size = New System.Drawing.Size(50, 20)
        Me._MnuBtnCancel.TabIndex = 1
        Me._MnuBtnCancel.Text = "Cancel"
        ' Passes the stored permission through the setter, so the newly created text box gets the
        ' matching Enabled state.
        R_CanChangeRoomNumber = _CanChangeRoomNumber
    End Sub

#End Region

#End Region

#Region "IDisposable Support"
    ''' <summary>
    ''' Set after the first Dispose call, so later calls do nothing.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ''' <summary>
    ''' The flow panel is disposed explicitly because it is a WinForms control hosted inside the
    ''' menu. The menu field is then cleared, so a repeat call is skipped.
    ''' </summary>
    Private Sub DisposeContextMenu()
        If _MnuCtxMenuRoom IsNot Nothing Then
            _MnuFlwPnlRoomNo.Dispose()
            _MnuCtxMenuRoom.Dispose()
            _MnuCtxMenuRoom = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Unhooks and forgets the buttons but leaves them in their container. With the dictionary set
    ''' to Nothing, the public methods that use it cannot run after disposal.
    ''' </summary>
    Private Sub DisposeRoomControls()
        CleanControlCollection()

        _oRoomButtonsCollection = Nothing
    End Sub

    Private Sub DisposeToolTip()
        _ToolTip.Dispose()
        ' Cleared after disposal, so it must not be shown or hidden afterwards.
        _ToolTip = Nothing
    End Sub

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Releases resources only on the first call and only when disposing is True. Room buttons
        ' are released first, then the menu, then the tooltip.
        If Not Me.disposedValue Then
            If disposing Then
                DisposeRoomControls()
                DisposeContextMenu()
                DisposeToolTip()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        ' Stops the garbage collector from running a finalizer for this object.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
