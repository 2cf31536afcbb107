Imports R_Common
Imports R_FrontEnd
Imports R_FrontEndExample
Imports Telerik.WinControls.UI
Imports Xunit

''' <summary>
''' The members screen of the example: opened from a department as a detail (R_Detail) or view (R_View) tab, its
''' inline grid on an R_ConductorGrid, and the batch upload of members through R_ProcessAndUploadClient.
''' </summary>
<Collection("Example")>
Public Class MembersTests

    ''' <summary>Opens the departments program on pcDept and its members with the button poButton gives.</summary>
    Private Shared Function OpenMembers(ByVal pcDept As String, ByVal poButton As Func(Of GSM00500Form, RadButton)) As GSM00510Form
        ' Selects the row whose cDeptCode is pcDept before the click, so the button acts on that
        ' department; Rows.First throws if no row has that code.
        Dim loDept As GSM00500Form = OpenDepartments()
        Return Ui(Function()
                      loDept.gridDept.CurrentRow = loDept.gridDept.Rows.First(Function(x) CStr(x.Cells("cDeptCode").Value) = pcDept)
                      poButton(loDept).PerformClick()
                      ' The members form is searched from the department form's fourth ancestor,
                      ' the same control the Detail test casts to RadDock.
                      Return Find(Of GSM00510Form)(loDept.Parent.Parent.Parent.Parent)
                  End Function)
    End Function

    ''' <summary>
    ''' Returns the stored members of pcDept under property C01, ordered and comma-joined: U01 and
    ''' U03 give "U01,U03", and no rows give an empty string.
    ''' </summary>
    Private Shared Function Members(ByVal pcDept As String) As String
        Return String.Join(",", Query(Of String)("SELECT CUSER_ID FROM GSM_DEPT_USER WHERE CPROPERTY_ID = 'C01' AND CDEPT_CODE = '" & pcDept & "' ORDER BY CUSER_ID"))
    End Function

    ''' <summary>
    ''' COUNT(*) returns one row, so Single gives the number of locks whose key equals pcKey, such
    ''' as "C01|FIN|".
    ''' </summary>
    Private Shared Function Locks(ByVal pcKey As String) As Integer
        Return Query(Of Integer)("SELECT COUNT(*) FROM R_RECORD_LOCK WHERE CKEY_VALUE = '" & pcKey & "'").Single()
    End Function

    ''' <summary>Types pcUserId into the new row and presses Enter, as a user adds a member.</summary>
    Private Shared Sub AddRow(ByVal poGrid As R_RadGridView, ByVal pcUserId As String)
        ' BeginEdit opens the editor on the current cell, so the new row and the cUserId column
        ' are made current first.
        poGrid.CurrentRow = poGrid.MasterView.TableAddNewRow
        poGrid.CurrentColumn = poGrid.Columns("cUserId")
        poGrid.BeginEdit()
        poGrid.ActiveEditor.Value = pcUserId
        ' Enter commits the row through the grid's own key handling, the same path a user's add
        ' takes.
        poGrid.GridBehavior.ProcessKey(New KeyEventArgs(Keys.Enter))
    End Sub

    <Fact>
    Public Sub Detail_OpensTheMembersTabAndReturnsToTheDepartment()
        ' As a detail, the tab becomes the dock's active window with full access, the department
        ' form is disabled and one lock is held; closing the tab undoes the last two.
        Dim loMembers As GSM00510Form = OpenMembers("FIN", Function(x) x.btnMembers)

        Ui(Sub()
               Dim loDept As GSM00500Form = loMembers.Owner
               Assert.Same(loMembers.Parent, DirectCast(loDept.Parent.Parent.Parent.Parent, Telerik.WinControls.UI.Docking.RadDock).ActiveWindow)
               Assert.Equal(Members("FIN"), String.Join(",", loMembers.gridMembers.Rows.Select(Function(x) x.Cells("cUserId").Value)))
               Assert.Equal("A,U,D,P,V", loMembers.R_Access)
               Assert.False(loDept.Enabled)
               Assert.Equal(1, Locks("C01|FIN|"))

               loMembers.R_CloseDock()
               Assert.True(loDept.Enabled)
               Assert.Equal(0, Locks("C01|FIN|"))
           End Sub)
    End Sub

    <Fact>
    Public Sub View_OpensTheMembersReadOnly()
        ' The view button gives access "V" only, so the grid has no new row and the upload button
        ' is disabled.
        Dim loMembers As GSM00510Form = OpenMembers("FIN", Function(x) x.btnView)

        Ui(Sub()
               Assert.Equal("V", loMembers.R_Access)
               Assert.False(loMembers.gridMembers.AllowAddNewRow)
               Assert.False(loMembers.btnUpload.Enabled)
           End Sub)
    End Sub

    <Fact>
    Public Sub ConductorGrid_AddsAndDeletesAMemberInline()
        ' ROOT starts without members, so one add leaves exactly U02 in both the database and the
        ' grid.
        Dim loMembers As GSM00510Form = OpenMembers("ROOT", Function(x) x.btnMembers)

        Ui(Sub() AddRow(loMembers.gridMembers, "U02"))
        Assert.Empty(Shown)
        Assert.Equal("U02", Members("ROOT"))
        Assert.Equal("Bob", Ui(Function() loMembers.gridMembers.Rows.Single().Cells("cUserName").Value))

        Ui(Sub()
               loMembers.gridMembers.CurrentRow = loMembers.gridMembers.Rows.Single()
               loMembers.gridMembers.GridBehavior.ProcessKey(New KeyEventArgs(Keys.Delete))
           End Sub)
        Assert.Equal("", Members("ROOT"))
        Assert.Empty(Ui(Function() loMembers.gridMembers.Rows))
    End Sub

    <Fact>
    Public Sub ConductorGrid_RefusesANewRowWithoutUser()
        Dim loMembers As GSM00510Form = OpenMembers("ROOT", Function(x) x.btnMembers)

        Ui(Sub()
               ' Two spaces count as blank, so the new row gets an error; CancelEdit then discards
               ' the refused row, so nothing is saved.
               AddRow(loMembers.gridMembers, "  ")
               Assert.Equal("User id is required.", loMembers.gridMembers.MasterView.TableAddNewRow.ErrorText)
               loMembers.gridMembers.CancelEdit()
           End Sub)
        Assert.Equal("", Members("ROOT"))
    End Sub

    <Fact>
    Public Sub ConductorGrid_RefusedDeleteShowsThePSMessageAndKeepsTheRow()
        Dim loMembers As GSM00510Form = OpenMembers("FIN", Function(x) x.btnMembers)
        ' U01 of FIN is deleted through the back-end class, outside the open grid that still shows
        ' it; the grid's own delete of that row is then expected to be refused, and the row stays.
        Call New GSM00500Back.GSM00510Cls().R_Delete(New GSM00500Common.GSM00510DTO With {.CPROPERTY_ID = "C01", .cDeptCode = "FIN", .cUserId = "U01"})

        Ui(Sub()
               loMembers.gridMembers.CurrentRow = loMembers.gridMembers.Rows.First(Function(x) CStr(x.Cells("cUserId").Value) = "U01")
               loMembers.gridMembers.GridBehavior.ProcessKey(New KeyEventArgs(Keys.Delete))
               Assert.Contains("U01", loMembers.gridMembers.Rows.Select(Function(x) CStr(x.Cells("cUserId").Value)))
           End Sub)
        ' The expected text is the error code, a space, then that code's description from
        ' GSM00500BackResources.
        Assert.Equal("PSCANNOTDELETE " & R_Utility.R_GetError(GetType(GSM00500BackResources.Resources_Dummy_Class), "PSCANNOTDELETE").ErrDescp, Shown.Last())
    End Sub

    <Fact>
    Public Sub Upload_ReplacesTheMembersWithProgressToCompleted()
        ' The upload replaces ACC's members, so afterwards the database holds exactly U01 and U03.
        Dim loMembers As GSM00510Form = OpenMembers("ACC", Function(x) x.btnMembers)

        Ui(Sub()
               loMembers.txtUpload.Text = "U01,U03"
               loMembers.btnUpload.PerformClick()
           End Sub)
        ' The upload completes asynchronously, so the test waits for the grid's row count before
        ' it checks the database and the progress bar.
        WaitFor(Function() loMembers.gridMembers.Rows.Count = 2)
        Assert.Equal("U01,U03", Members("ACC"))
        Ui(Sub()
               Assert.Equal(100, loMembers.barUpload.Value1)
               Assert.Equal("Process Complete", loMembers.lblUpload.Text)
           End Sub)
    End Sub

End Class
