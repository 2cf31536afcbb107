Imports System.ComponentModel
Imports R_FrontEnd
Imports Telerik.WinControls.UI
Imports Xunit

''' <summary>Moving customers between two lists (R_Mover, R_MoverUpDown) and reordering an unbound grid.</summary>
Public Class MoverTests

    ''' <summary>A screen with a source and a target grid of customers joined by a mover, set up as the designer does.</summary>
    Private Shared Function _Screen(poMover As Control, poSource As R_RadGridViewDragDrop, poTarget As R_RadGridViewDragDrop, ParamArray paNames As String()) As R_FormBase
        ' The screen is placed at the top-left corner of the display, and the caller disposes of
        ' it through Using.
        Dim loScreen As New R_FormBase With {.StartPosition = FormStartPosition.Manual, .Location = Point.Empty}
        For Each loGrid As R_RadGridViewDragDrop In {poSource, poTarget}
            ' Each grid gets its CNAME column and is added to the screen between BeginInit and
            ' EndInit, in the order the designer writes them.
            CType(loGrid, ISupportInitialize).BeginInit()
            loGrid.Columns.Add(New R_GridViewTextBoxColumn With {.Name = "CNAME", .FieldName = "CNAME", .HeaderText = "Name"})
            loScreen.Controls.Add(loGrid)
            CType(loGrid, ISupportInitialize).EndInit()
        Next
        ' Both grids start at the same default location, so the target is moved right to keep the
        ' two apart.
        poTarget.Left = 400
        CType(poMover, ISupportInitialize).BeginInit()
        ' The mover arrives typed as Control, so both R_Mover and R_MoverUpDown can be passed in;
        ' a late-bound set works on either one as long as it has R_SourceGrid and R_TargetGrid.
        CallByName(poMover, "R_SourceGrid", CallType.Set, poSource)
        CallByName(poMover, "R_TargetGrid", CallType.Set, poTarget)
        loScreen.Controls.Add(poMover)
        CType(poMover, ISupportInitialize).EndInit()
        ' The data is bound only after the mover's EndInit. The source gets one Customer per name,
        ' in the order given, and the target gets an empty list.
        poSource.DataSource = New BindingList(Of Customer)(paNames.Select(Function(x) New Customer With {.CNAME = x}).ToList())
        poTarget.DataSource = New BindingList(Of Customer)
        loScreen.Show()
        Return loScreen
    End Function

    ''' <summary>
    ''' Reads the bound list rather than the grid rows, so the result follows list order. Ann and
    ''' Cid give "Ann,Cid", and an empty list gives "".
    ''' </summary>
    Private Shared Function _Names(poGrid As RadGridView) As String
        Return String.Join(",", DirectCast(poGrid.DataSource, IEnumerable(Of Customer)).Select(Function(x) x.CNAME))
    End Function

    ''' <summary>
    ''' Ui.Find searches the whole control tree under the mover and needs exactly one control with
    ''' that name.
    ''' </summary>
    Private Shared Sub _Click(poMover As Control, pcButton As String)
        Ui.Find(Of RadButton)(poMover, pcButton).PerformClick()
    End Sub

    <Fact>
    Public Sub Mover_MovesTheChosenAndAllCustomers()
        Ui.Run(Sub()
                   Dim loSource As New R_RadGridViewDragDrop, loTarget As New R_RadGridViewDragDrop, loMover As New R_Mover
                   Using loScreen As R_FormBase = _Screen(loMover, loSource, loTarget, "Ann", "Bob", "Cid")
                       ' Rows(1) is Bob, so Add moves only Bob and leaves Ann and Cid in the
                       ' source.
                       loSource.CurrentRow = loSource.Rows(1)
                       _Click(loMover, "rrbAdd")
                       Assert.Equal("Ann,Cid|Bob", _Names(loSource) & "|" & _Names(loTarget))
                       _Click(loMover, "rrbAddAll")
                       ' After AddAll the source is empty, and Cid and Ann follow Bob in the
                       ' target, in that order.
                       Assert.Equal("|Bob,Cid,Ann", _Names(loSource) & "|" & _Names(loTarget))
                       Assert.False(Ui.Find(Of RadButton)(loMover, "rrbAdd").Enabled)
                       ' Rows(0) of the target is Bob. Removing him returns him to the source,
                       ' which turns the Add button back on.
                       loTarget.CurrentRow = loTarget.Rows(0)
                       _Click(loMover, "rrbRemove")
                       Assert.Equal("Bob|Cid,Ann", _Names(loSource) & "|" & _Names(loTarget))
                       Assert.True(Ui.Find(Of RadButton)(loMover, "rrbAdd").Enabled)
                   End Using
               End Sub)
    End Sub

    ''' <summary>A grid that refuses to give up its rows keeps them.</summary>
    <Fact>
    Public Sub Mover_RefusedMove_LeavesBothLists()
        Ui.Run(Sub()
                   Dim loSource As New R_RadGridViewDragDrop, loTarget As New R_RadGridViewDragDrop, loMover As New R_Mover
                   Using loScreen As R_FormBase = _Screen(loMover, loSource, loTarget, "Ann", "Bob")
                       ' Only the Remove action is cancelled, and only on the source grid. The
                       ' assertion expects AddAll to be refused on that alone, leaving both lists
                       ' as they were.
                       AddHandler loSource.R_MoveValidation, Sub(peAction, poRows, ByRef plCancel) plCancel = (peAction = R_eMoverStatus.Remove)
                       _Click(loMover, "rrbAddAll")
                       Assert.Equal("Ann,Bob|", _Names(loSource) & "|" & _Names(loTarget))
                   End Using
               End Sub)
    End Sub

    ''' <summary>R_MoverUpDown keeps the net change of the target: a customer moved down and back up is in neither list.</summary>
    <Fact>
    Public Sub MoverUpDown_KeepsTheNetChange()
        Ui.Run(Sub()
                   Dim loSource As New R_RadGridViewDragDrop, loTarget As New R_RadGridViewDragDrop, loMover As New R_MoverUpDown
                   Using loScreen As R_FormBase = _Screen(loMover, loSource, loTarget, "Ann", "Bob")
                       _Click(loMover, "rrbAddAll")
                       ' Ann is looked up by her bound item, so the test does not depend on the
                       ' target's row order. DataBoundItem.CNAME is resolved late-bound.
                       loTarget.CurrentRow = loTarget.Rows.Single(Function(x) x.DataBoundItem.CNAME = "Ann")
                       _Click(loMover, "rrbRemove")
                       Assert.Equal("Ann|Bob", _Names(loSource) & "|" & _Names(loTarget))
                       ' Ann was added and then removed, so the two moves cancel out and only Bob
                       ' counts as added. Nothing was in the target at the start, so nothing
                       ' counts as removed.
                       Assert.Equal({"Bob"}, loMover._oCollectionAdd.Select(Function(x) x.CNAME))
                       Assert.Empty(loMover._oCollectionRemove)
                   End Using
               End Sub)
    End Sub

    ''' <summary>An unbound grid of Ann, Bob and Cid filled from the program's list, with R_MoverUnbound's buttons.</summary>
    Private Shared Function _Unbound(poScreen As R_FormBase, poMoves As List(Of String)) As R_RadGridUnbound
        ' The grid is 400 wide and the mover sits at 420, so the two do not overlap.
        Dim loGrid As New R_RadGridUnbound With {.Size = New Size(400, 300)}, loMover As New R_MoverUnbound With {.Left = 420}
        CType(loGrid, ISupportInitialize).BeginInit()
        poScreen.Controls.Add(loGrid)
        CType(loGrid, ISupportInitialize).EndInit()
        loMover.BeginInit()
        loMover.R_GridUnbound = loGrid
        poScreen.Controls.Add(loMover)
        loMover.EndInit()
        ' The list service returns Ann, Bob and Cid, each with the first letter of the name as its
        ' ID (A, B and C).
        AddHandler loGrid.R_ServiceGetListRecord, Sub(poEntity As Object, ByRef poResult As Object) poResult = {"Ann", "Bob", "Cid"}.Select(Function(x) New Customer With {.CCUSTOMER_ID = x.Substring(0, 1), .CNAME = x}).ToList()
        ' Every handler appends to poMoves, so a test can check which events fired and in what
        ' order. A drag preview records the dragged row and the row above the drop.
        AddHandler loMover.R_PreviewMover, Sub(ByRef plCancel As Boolean, e As R_PreviewMoverEventArgs) poMoves.Add("preview")
        AddHandler loGrid.R_PreviewDragDrop, Sub(ByRef plCancel As Boolean, poRow As GridViewDataRowInfo, poAbove As GridViewDataRowInfo, poBelow As GridViewDataRowInfo) poMoves.Add("preview " & poRow.Cells("CNAME").Value & " after " & poAbove.Cells("CNAME").Value)
        AddHandler loGrid.R_RowsCollectionChanged, Sub(sender, peAction) poMoves.Add(peAction.ToString())
        poScreen.Show()
        ' The rows are loaded through R_ServiceGetListRecord only after the screen is shown.
        loGrid.R_RefreshGrid("all")
        Return loGrid
    End Function

    ''' <summary>
    ''' Reads the cells of the grid rows, so the result is the order on screen. An unbound grid has
    ''' no list to read, unlike _Names.
    ''' </summary>
    Private Shared Function _Order(poGrid As R_RadGridUnbound) As String
        Return String.Join(",", poGrid.Rows.Select(Function(x) x.Cells("CNAME").Value))
    End Function

    <Fact>
    Public Sub MoverUnbound_ReordersTheGridRows()
        Ui.Run(Sub()
                   Dim loMoves As New List(Of String)
                   Using loScreen As New R_FormBase
                       Dim loGrid As R_RadGridUnbound = _Unbound(loScreen, loMoves)
                       Dim loMover As R_MoverUnbound = loScreen.Controls.OfType(Of R_MoverUnbound)().Single()
                       ' Ann's row is made both selected and current before a button is clicked.
                       loGrid.Rows(0).IsSelected = True
                       loGrid.CurrentRow = loGrid.Rows(0)
                       ' Down swaps Ann with Bob, and Bottom then moves Ann to the end. Each click
                       ' logs "preview" followed by "ByMover".
                       loMover.R_DownButton.PerformClick()
                       Assert.Equal("Bob,Ann,Cid", _Order(loGrid))
                       loMover.R_BottomButton.PerformClick()
                       Assert.Equal("Bob,Cid,Ann", _Order(loGrid))
                       Assert.Equal({"preview", "ByMover", "preview", "ByMover"}, loMoves)
                   End Using
               End Sub)
    End Sub

    ''' <summary>A row dragged with the mouse below the last one moves there, reported as a drag.</summary>
    <Fact>
    Public Sub GridUnbound_DraggedRowMovesDown()
        Ui.Run(Sub()
                   Dim loMoves As New List(Of String)
                   Using loScreen As New R_FormBase With {.StartPosition = FormStartPosition.Manual, .Location = Point.Empty}
                       Dim loGrid As R_RadGridUnbound = _Unbound(loScreen, loMoves)
                       ' The message loop runs first so that the row elements have their bounds
                       ' before they are measured.
                       Ui.Pump()
                       ' The bounds are in grid coordinates and are turned into screen points with
                       ' PointToScreen.
                       Dim loFrom As Rectangle = loGrid.TableElement.GetRowElement(loGrid.Rows(0)).ControlBoundingRectangle
                       Dim loTo As Rectangle = loGrid.TableElement.GetRowElement(loGrid.Rows(2)).ControlBoundingRectangle

                       ' The press lands 40 pixels in and mid-height on Ann's row. The release is
                       ' 3 pixels above the bottom of Cid's row, so Ann is dropped below Cid and
                       ' the preview names Cid as the row above.
                       Ui.Drag(loGrid.PointToScreen(New Point(loFrom.Left + 40, loFrom.Top + loFrom.Height \ 2)), loGrid.PointToScreen(New Point(loTo.Left + 40, loTo.Bottom - 3)))

                       Assert.Equal("Bob,Cid,Ann", _Order(loGrid))
                       Assert.Equal({"preview Ann after Cid", "ByDragDrop"}, loMoves)
                   End Using
               End Sub)
    End Sub

End Class
