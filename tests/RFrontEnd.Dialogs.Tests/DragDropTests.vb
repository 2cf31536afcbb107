Imports System.ComponentModel
Imports R_FrontEnd
Imports Xunit

''' <summary>Dragging with the mouse between and inside R_RadListViews and in an R_RadTreeView.</summary>
Public Class DragDropTests

    ''' <summary>
    ''' Pinned at the screen's top-left corner so the screen points used for dragging are
    ''' predictable.
    ''' </summary>
    Private Shared Function _Screen() As R_FormBase
        Return New R_FormBase With {.StartPosition = FormStartPosition.Manual, .Location = Point.Empty}
    End Function

    ''' <summary>A list of customers on the screen, set up as the designer does.</summary>
    Private Shared Function _List(poScreen As R_FormBase, pcName As String, piLeft As Integer, peMode As R_eListViewDragDropMode, ParamArray paNames As String()) As R_RadListView
        ' A 300 by 300 list at the given left edge, 10 pixels from the top.
        Dim loList As New R_RadListView With {.Name = pcName, .Bounds = New Rectangle(piLeft, 10, 300, 300)}
        ' Setup sits between BeginInit and EndInit, with the list added to the form before
        ' EndInit, as the designer would do it.
        CType(loList, ISupportInitialize).BeginInit()
        loList.AllowDragDrop = True
        loList.R_ListViewDragDropMode = peMode
        poScreen.Controls.Add(loList)
        CType(loList, ISupportInitialize).EndInit()
        ' The data source is a BindingList of customers, which _Names reads back to see where
        ' drops landed.
        loList.DataSource = New BindingList(Of Customer)(paNames.Select(Function(x) New Customer With {.CNAME = x}).ToList())
        Return loList
    End Function

    Private Shared Function _Names(poList As R_RadListView) As String
        ' Names in data-source order, e.g. "Ann,Cid" after Bob was dragged out.
        Return String.Join(",", DirectCast(poList.DataSource, IEnumerable(Of Customer)).Select(Function(x) x.CNAME))
    End Function

    ''' <summary>The middle of a row of the list as the user sees it.</summary>
    Private Shared Function _RowPoint(poList As R_RadListView, piRow As Integer) As Point
        ' The R_RadListView holds one inner ListView; its item bounds give the real row positions.
        Dim loView As ListView = poList.Controls.OfType(Of ListView)().Single()
        Dim loBounds As Rectangle = loView.Items(piRow).Bounds
        ' 20 pixels in and halfway down the row: for bounds top 40 and height 20 the point is y
        ' 50, in ListView coordinates, then turned into screen coordinates.
        Return loView.PointToScreen(New Point(loBounds.Left + 20, loBounds.Top + loBounds.Height \ 2))
    End Function

    <Fact>
    Public Sub ListView_DraggedCustomerMovesToTheOtherList()
        Ui.Run(Sub()
                   Using loScreen As R_FormBase = _Screen()
                       ' The source list sits at left 10 and the empty target list at left 400, so
                       ' they do not overlap.
                       Dim loAvailable As R_RadListView = _List(loScreen, "lvAvailable", 10, R_eListViewDragDropMode.Move, "Ann", "Bob", "Cid")
                       Dim loChosen As R_RadListView = _List(loScreen, "lvChosen", 400, R_eListViewDragDropMode.Move)
                       Dim lnMoved As Integer
                       ' Counts the move events raised on the source list; exactly one is
                       ' expected.
                       AddHandler loAvailable.R_AfterMoveItem, Sub(poTarget, poSource) lnMoved += 1
                       loScreen.Show()
                       ' Lets the shown form handle its pending messages before the mouse is
                       ' driven.
                       Ui.Pump()

                       ' Row 1 (Bob) is dropped on empty space inside the target list.
                       Ui.Drag(_RowPoint(loAvailable, 1), loChosen.PointToScreen(New Point(150, 200)))

                       ' Bob left the source and is the target's only entry.
                       Assert.Equal("Ann,Cid|Bob", _Names(loAvailable) & "|" & _Names(loChosen))
                       Assert.Equal(1, lnMoved)
                   End Using
               End Sub)
    End Sub

    ''' <summary>Two customers dropped onto the last one of the same list land before it, and none is lost.</summary>
    <Fact>
    Public Sub ListView_TwoCustomersMovedDownTheSameList_LandBeforeTheDropRow()
        Ui.Run(Sub()
                   Using loScreen As R_FormBase = _Screen()
                       Dim loList As R_RadListView = _List(loScreen, "lvOrder", 10, R_eListViewDragDropMode.Move, "Ann", "Bob", "Cid", "Dan")
                       ' MultiSelect is needed to drag Ann and Bob together.
                       loList.MultiSelect = True
                       loScreen.Show()
                       Ui.Pump()
                       Dim loView As ListView = loList.Controls.OfType(Of ListView)().Single()

                       ' Mono's list widens the selection while the button is held, so Ann and Bob are chosen just before the drop.
                       Ui.Drag(_RowPoint(loList, 0), _RowPoint(loList, 3), Sub() Array.ForEach({0, 1, 2, 3}, Sub(x) loView.Items(x).Selected = (x < 2)))

                       ' Ann and Bob, dropped on Dan, land between Cid and Dan in their own order.
                       Assert.Equal("Cid,Ann,Bob,Dan", _Names(loList))
                   End Using
               End Sub)
    End Sub

    ''' <summary>In swap mode, a customer dropped on another of the same list changes places with it.</summary>
    <Fact>
    Public Sub ListView_SwapMode_ExchangesTwoCustomers()
        Ui.Run(Sub()
                   Using loScreen As R_FormBase = _Screen()
                       Dim loList As R_RadListView = _List(loScreen, "lvOrder", 10, R_eListViewDragDropMode.Swap, "Ann", "Bob", "Cid")
                       loScreen.Show()
                       Ui.Pump()

                       ' Row 0 (Ann) is dropped on row 2 (Cid).
                       Ui.Drag(_RowPoint(loList, 0), _RowPoint(loList, 2))

                       ' Ann and Cid exchange places; Bob stays in the middle.
                       Assert.Equal("Cid,Bob,Ann", _Names(loList))
                   End Using
               End Sub)
    End Sub

    ''' <summary>The node under the mouse is marked while a node is dragged after it, and unmarked by the drop.</summary>
    <Fact>
    Public Sub TreeView_MarksTheTargetWhileDragging()
        Ui.Run(Sub()
                   Using loScreen As R_FormBase = _Screen()
                       Dim loTree As New R_RadTreeView With {.Bounds = New Rectangle(10, 10, 300, 300)}
                       CType(loTree, ISupportInitialize).BeginInit()
                       loTree.AllowDragDrop = True
                       For Each lcName As String In {"Ann", "Bob", "Cid"}
                           ' Each node's Value equals its text, so R_FindNodeByValue("Cid") finds
                           ' the Cid node.
                           loTree.Nodes.Add(New Telerik.WinControls.UI.RadTreeNode(lcName) With {.Value = lcName})
                       Next
                       loScreen.Controls.Add(loTree)
                       CType(loTree, ISupportInitialize).EndInit()
                       loScreen.Show()
                       Ui.Pump()
                       Dim loView As TreeView = loTree.Controls.OfType(Of TreeView)().Single()
                       ' Bounds of Ann (from) and Cid (to) in the inner TreeView's coordinates.
                       Dim loFrom As Rectangle = loView.Nodes(0).Bounds, loTo As Rectangle = loView.Nodes(2).Bounds
                       Dim loCid As Telerik.WinControls.UI.RadTreeNode = loTree.R_FindNodeByValue("Cid")
                       Dim loMarked As Color

                       ' The drop point is 2 pixels above Cid's bottom edge. The third argument
                       ' runs during the drag, before the drop, and records Cid's colour then.
                       Ui.Drag(loView.PointToScreen(New Point(loFrom.Left + 5, loFrom.Top + loFrom.Height \ 2)),
                               loView.PointToScreen(New Point(loTo.Left + 5, loTo.Bottom - 2)),
                               Sub() loMarked = loCid.BackColor)

                       ' The marking colour seen while Ann hovered over Cid.
                       Assert.Equal(Color.FromArgb(255, 212, 120), loMarked)
                       ' After the drop Cid is unmarked again.
                       Assert.Equal(Color.Transparent, loCid.BackColor)
                       ' Ann now follows Cid.
                       Assert.Equal("Bob,Cid,Ann", String.Join(",", loTree.Nodes.Select(Function(x) x.Text)))
                   End Using
               End Sub)
    End Sub

End Class
