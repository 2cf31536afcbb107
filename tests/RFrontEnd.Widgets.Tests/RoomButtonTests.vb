Imports R_FrontEnd
Imports Telerik.WinControls.UI
Imports Xunit

''' <summary>
''' The room-status map of a front-office screen: rooms 101 and 102 placed on a panel, arranged with the mouse
''' in edit mode, the layout saved and loaded again into a new map.
''' </summary>
Public Class RoomButtonTests

    ''' <summary>
    ''' The map under test, shared by the helpers and both tests; each test calls _Place first,
    ''' which replaces it with a fresh map.
    ''' </summary>
    Private _oRooms As R_MoveResizeRoomButton

    Private Function _Place() As Panel
        Dim loMap As New Panel()
        Ui.Host(loMap, 600, 400)
        ' MoveAndResize lets one drag either move a room or resize it, depending on where the drag
        ' starts.
        _oRooms = New R_MoveResizeRoomButton() With {.R_EditType = R_MoveResizeRoomButton.MoveOrResize.MoveAndResize}
        ' Host shows the panel before the rooms are placed, so the tiles are laid out on a visible
        ' form.
        _oRooms.R_InitRoomsState(loMap, {"101", "102"}.Select(Function(c) New R_RoomButton.R_RoomProperties With {.RoomNumber = c}).ToList())
        Return loMap
    End Function

    ''' <summary>The tile's transparent cover, which takes the mouse over the whole room.</summary>
    Private Function _Cover(pcRoom As String) As Control
        ' The cover is found by name inside the room's own control, so mouse input goes where a
        ' user's pointer would land.
        Return Ui.Find(Of Control)(_oRooms.R_GetRoomControl(pcRoom), "R_TransparentPanel1")
    End Function

    ''' <summary>Points at poFrom, presses the left button, drags to poTo and releases (room coordinates).</summary>
    Private Sub _Drag(pcRoom As String, poFrom As Point, poTo As Point)
        Dim loCover = _Cover(pcRoom)
        ' The pointer rests on the start point before the press, as a real mouse would.
        Ui.Mouse(loCover, "MouseMove", MouseButtons.None, poFrom.X, poFrom.Y)
        Ui.Mouse(loCover, "MouseDown", MouseButtons.Left, poFrom.X, poFrom.Y)
        Ui.Mouse(loCover, "MouseMove", MouseButtons.Left, poTo.X, poTo.Y)
        Ui.Mouse(loCover, "MouseMove", MouseButtons.Left, poTo.X, poTo.Y)
        Ui.Mouse(loCover, "MouseUp", MouseButtons.Left, poTo.X, poTo.Y)
    End Sub

    <Fact>
    Public Sub Rooms_PlacedMovedResized_SavedLayoutLoadsTheSameMap()
        Ui.Run(Sub()
                   Dim loMap = _Place()
                   Dim loSize = _oRooms.R_GetRoomControl("101").Size
                   Assert.Equal({New Point(5, 5), New Point(10, 10)}, {"101", "102"}.Select(Function(c) _oRooms.R_GetRoomControl(c).Location))

                   ' The drag starts inside the tile and ends 200 right and 100 down, so room 101
                   ' moves from (5,5) to (205,105).
                   _Drag("101", New Point(50, 30), New Point(250, 130))
                   ' The drag grabs one pixel inside the right edge and ends 40 pixels further
                   ' right, so the width grows by 40 and the location stays put.
                   _Drag("101", New Point(loSize.Width - 1, 30), New Point(loSize.Width + 39, 30))

                   Dim loLoaded As New R_MoveResizeRoomButton()
                   ' The fresh panel is never shown, so the checked bounds can only come from the
                   ' saved state.
                   loLoaded.R_LoadRoomsState(New Panel(), _oRooms.R_SaveRoomState())
                   Assert.Equal({New Rectangle(205, 105, loSize.Width + 40, loSize.Height), New Rectangle(New Point(10, 10), loSize)}, {"101", "102"}.Select(Function(c) loLoaded.R_GetRoomControl(c).Bounds))
                   ' The form is reached through the panel because _Place does not return the form
                   ' that Host creates.
                   loMap.FindForm().Dispose()
               End Sub)
    End Sub

    <Fact>
    Public Sub SettingsMenu_TurnsStatusStyleAndRenumbersRoom_SavedWithTheLayout()
        Ui.Run(Sub()
                   Dim loMap = _Place()
                   ' Renumbering must be enabled for the menu's new number to take effect.
                   _oRooms.R_CanChangeRoomNumber = True
                   Ui.Mouse(_Cover("102"), "MouseDown", MouseButtons.Right, 20, 20)
                   ' The right press must leave exactly one visible drop-down menu open, or Single
                   ' fails.
                   Dim loMenu = Application.OpenForms.OfType(Of RadDropDownMenu)().Single(Function(f) f.Visible)
                   loMenu.Items.OfType(Of RadMenuComboItem)().Single().ComboBoxElement.SelectedIndex = 1
                   Ui.Find(Of RadTextBox)(loMenu, "RadTextBox1").Text = "102A"
                   Ui.Find(Of RadButton)(loMenu, "MnuBtnOk").PerformClick()

                   ' Looking the room up as 102A shows that the new number was saved; the saved
                   ' fields are compared as strings.
                   Dim loSaved = _oRooms.R_SaveRoomState().Single(Function(r) r.RoomNumber = "102A")
                   Assert.Equal({"1", "10", "110"}, {loSaved.RoomDirection, loSaved.Left, loSaved.Height})
                   ' Pressing OK must also close the menu.
                   Assert.False(loMenu.Visible)
                   loMap.FindForm().Dispose()
               End Sub)
    End Sub
End Class
