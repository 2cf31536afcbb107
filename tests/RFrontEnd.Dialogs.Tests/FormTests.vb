Imports R_Common
Imports R_FrontEnd
Imports Telerik.WinControls.UI
Imports Xunit

''' <summary>R_FormBase's error display, popups with a result, print and inquiry tabs.</summary>
Public Class FormTests

    <Fact>
    Public Sub DisplayException_ListsTheErrorsWithTheirDetails()
        ' One R_Error with two details, plus a plain exception with a long message, all in one
        ' R_Exception.
        Dim loEx As New R_Exception
        Dim loError As New R_Error("SAVE01", "The customer was not saved.")
        loError.ErrorDetails.Add(New R_ErrorDetail("D01", "The name is empty."))
        loError.ErrorDetails.Add(New R_ErrorDetail("D02", "The code is too long."))
        loEx.Add(loError)
        Dim lcLong As String = "The connection was lost while the customer was being saved. Check the network and the address of the " &
                               "application server in the configuration, then open the customer again and save it once more."
        loEx.Add(New InvalidOperationException(lcLong))
        Dim loShown As New List(Of String)
        Dim loHeights As New List(Of Integer)

        Ui.Run(Sub()
                   Using loScreen As New R_FormBase
                       ' R_DisplayException opens the R_ErrorForm answered below.
                       loScreen.R_DisplayException(loEx)
                   End Using
               End Sub,
               Ui.Answer(Of R_ErrorForm)(
                   Sub(x)
                       Dim loGrid As RadGridView = Ui.Find(Of RadGridView)(x, "rgvError")
                       ' The grid's single relation names, as its first parent column, the
                       ' property of each bound row that holds the details. CallByName reads it by
                       ' that name.
                       Dim lcDetails As String = loGrid.Relations.Single().ParentColumnNames(0)
                       loShown.Add(String.Join(" | ", loGrid.Columns.Select(Function(c) c.HeaderText)))
                       For Each loRow As GridViewRowInfo In loGrid.Rows
                           loShown.Add(loRow.Cells("ErrNo").Value & ": " & loRow.Cells("ErrDescp").Value)
                           ' Each row's displayed height is kept to compare the short and long
                           ' messages.
                           loHeights.Add(loGrid.TableElement.GetRowElement(loRow).Bounds.Height)
                           For Each loDetail As R_ErrorDetail In CallByName(loRow.DataBoundItem, lcDetails, CallType.Get)
                               loShown.Add("  " & loDetail.ErrNo & ": " & loDetail.ErrDescp)
                           Next
                       Next
                       Ui.Find(Of RadButton)(x, "btnClose").PerformClick()
                   End Sub))

        ' The plain exception's row has an empty number, hence ": " before its text.
        Assert.Equal({"Error No. | Error Description", "SAVE01: The customer was not saved.", "  D01: The name is empty.", "  D02: The code is too long.", ": " & lcLong}, loShown)
        ' The long message wraps within the description column and its row grows to show it whole.
        Assert.True(loHeights(1) > loHeights(0), String.Join(",", loHeights))
    End Sub

    ''' <summary>A header R_ConductorGrid without a grid finds its form through a button it enables, and registers there.</summary>
    <Fact>
    Public Sub ConductorGridWithoutGrid_RegistersOnTheFormOfItsButtons()
        Ui.Run(Sub()
                   ' Each enable property is checked on its own new form.
                   For Each lcEnable As String In {"R_EnableADD", "R_EnableOTHER"}
                       Using loScreen As New R_FormBase
                           Dim loConductor As New R_ConductorGrid With {.R_IsHeader = True}
                           Dim loButton As New R_RadButton
                           ' The conductor is in initialization while the button is added and
                           ' wired. The assert after EndInit shows the registration is done by
                           ' then.
                           CType(loConductor, ComponentModel.ISupportInitialize).BeginInit()
                           loScreen.Controls.Add(loButton)
                           loButton.R_ConductorGridSource = loConductor
                           CallByName(loButton, lcEnable, CallType.Let, True)
                           CType(loConductor, ComponentModel.ISupportInitialize).EndInit()
                           Assert.Same(loConductor, loScreen.R_ConductorHeader)
                       End Using
                   Next
               End Sub)
    End Sub

    ''' <summary>
    ''' Builds a screen with one R_PopUp. Before_Open hands it the given pick form; After_Open
    ''' records the result and the entity's name, or "-" when none. The screen is shown, the button
    ''' clicked and the screen closed, then returned so its result can be read.
    ''' </summary>
    Private Shared Function _PopUpScreen(poResults As List(Of String), poPick As PickCustomerForm) As R_FormBase
        Dim loScreen As New R_FormBase With {.Name = "OrderScreen"}
        Dim loButton As New R_PopUp With {.Name = "btnPick"}
        loScreen.Controls.Add(loButton)
        AddHandler loButton.R_Before_Open_Form, Sub(ByRef poForm As R_FormBase, ByRef poParameter As Object) poForm = poPick
        AddHandler loButton.R_After_Open_Form, Sub(peResult, poEntity) poResults.Add(peResult.ToString() & " " & If(poEntity Is Nothing, "-", poEntity.CNAME))
        loScreen.Show()
        loButton.PerformClick()
        loScreen.Close()
        Return loScreen
    End Function

    <Fact>
    Public Sub PopUp_HandsBackTheChosenRecord()
        Dim loResults As New List(Of String)
        Dim loScreen As R_FormBase = Nothing

        ' OK is clicked on the pick form's return buttons.
        Ui.Run(Sub() loScreen = _PopUpScreen(loResults, New PickCustomerForm),
               Ui.Answer(Of PickCustomerForm)(Sub(x) x.R_Return.R_OKButton.PerformClick()))

        Assert.Equal({"OK Beta"}, loResults)
        ' The entity handed back is also kept on the screen as R_PopUpEntityResult.
        Assert.Equal("C2", loScreen.R_PopUpEntityResult.CCUSTOMER_ID)
    End Sub

    ''' <summary>A refused OK keeps the popup open; Cancel hands back no record.</summary>
    <Fact>
    Public Sub PopUp_RefusedThenCancelled_HandsBackNothing()
        Dim loResults As New List(Of String)

        ' With R_Refuse set, the first OK must not close the form.
        Ui.Run(Sub() _PopUpScreen(loResults, New PickCustomerForm With {.R_Refuse = True}),
               Ui.Answer(Of PickCustomerForm)(
                   Sub(x)
                       x.R_Return.R_OKButton.PerformClick()
                       Assert.True(x.Visible)
                       x.R_Return.R_CancelButton.PerformClick()
                   End Sub))

        ' Cancel gives a result with no entity.
        Assert.Equal({"Cancel -"}, loResults)
    End Sub

    ''' <summary>A locking popup whose program supplies no form opens nothing and releases the lock it took.</summary>
    <Fact>
    Public Sub PopUp_WithLockButNoForm_ReleasesTheLock()
        Dim loCalls As New List(Of String)

        Ui.Run(Sub()
                   Dim loScreen As New CustomerScreen
                   Dim loButton As New R_PopUp With {.Name = "btnPick", .R_WithLock = True}
                   loScreen.Controls.Add(loButton)
                   ' Records each lock call and reports it as successful.
                   AddHandler loScreen.R_LockUnlock, Sub(peLock As R_eLockUnlock, poEntity As Object, ByRef plSuccess As Boolean)
                                                         loCalls.Add(peLock.ToString())
                                                         plSuccess = True
                                                     End Sub
                   Using loHost As New HostForm(loScreen)
                       loHost.Show()
                       ' Loads customer C1 so the conductor has a record to lock.
                       loScreen.R_Conductor1.R_GetEntity(New Customer With {.CCUSTOMER_ID = "C1"})
                       ' Drops anything recorded while loading, so only the button's calls count.
                       loCalls.Clear()
                       loButton.PerformClick()
                   End Using
               End Sub)

        ' No Before_Open handler supplies a form, yet the lock taken is released.
        Assert.Equal({"Lock", "Unlock"}, loCalls)
    End Sub

    <Fact>
    Public Sub Print_OpensItsTab_AndReturnsToTheScreen()
        Ui.Run(Sub()
                   Dim loScreen As New CustomerScreen
                   Dim loPrint As New R_FormBase With {.Name = "CustomerPrint", .Text = "Print customers"}
                   Using loHost As New HostForm(loScreen)
                       loHost.Show()
                       loScreen.R_Conductor1.R_GetEntity(New Customer With {.CCUSTOMER_ID = "C1"})
                       ' Supplies the print form and passes "C1" as its parameter.
                       AddHandler loScreen.btnPrint.R_Before_Open_Form, Sub(ByRef poForm As R_FormBase, ByRef poParameter As Object)
                                                                             poForm = loPrint
                                                                             poParameter = "C1"
                                                                         End Sub
                       loScreen.btnPrint.PerformClick()

                       ' The print form is the only control in the dock's active window.
                       Assert.Same(loPrint, loHost.R_Dock.ActiveWindow.Controls.Cast(Of Control)().Single())
                       Assert.Equal("C1", loPrint.R_FormParameter)
                       ' The screen is disabled while its print tab is open.
                       Assert.False(loScreen.Enabled)
                       ' Closing the tab returns "Detail btnPrint" to the screen and enables it
                       ' again.
                       loPrint.R_CloseDock()
                       Assert.Equal({"Detail btnPrint"}, loScreen.R_Returns)
                       Assert.True(loScreen.Enabled)
                       ' The host's parent is the screen's dock window again.
                       Assert.Equal("DockWindowCustomerScreen", loHost.R_FormParent)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub Inquiry_OpensTheNamedProgram_AndReturnsToTheScreen()
        Ui.Run(Sub()
                   Dim loScreen As New CustomerScreen
                   Using loHost As New HostForm(loScreen)
                       loHost.Show()
                       ' The inquiry is named by its full type name and not given as a form
                       ' object.
                       AddHandler loScreen.btnInquiry.R_Before_Open_Form, Sub(ByRef pcForm As String, ByRef poParameter As Object)
                                                                               pcForm = "InquiryProgram.InquiryForm"
                                                                               poParameter = "C1"
                                                                           End Sub
                       loScreen.btnInquiry.PerformClick()

                       ' The active window is an R_DocumentWindow holding the inquiry form.
                       Dim loInquiry As R_FormBase = DirectCast(loHost.R_Dock.ActiveWindow, R_DocumentWindow).R_Form
                       Assert.Equal("InquiryProgram.InquiryForm", loInquiry.GetType().FullName)
                       ' R_Received is read late-bound, since the form's type is only known by
                       ' name.
                       Assert.Equal("C1", CallByName(loInquiry, "R_Received", CallType.Get))
                       Assert.True(loInquiry.R_IsInquiryForm AndAlso loScreen.R_HasOwnedForm AndAlso Not loScreen.Enabled)
                       ' Closing returns "Inquiry btnInquiry" and frees the screen from the form
                       ' it owned.
                       loInquiry.R_CloseDock()
                       Assert.Equal({"Inquiry btnInquiry"}, loScreen.R_Returns)
                       Assert.True(loScreen.Enabled AndAlso Not loScreen.R_HasOwnedForm)
                   End Using
               End Sub)
    End Sub

End Class
