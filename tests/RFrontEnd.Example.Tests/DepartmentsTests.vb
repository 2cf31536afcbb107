Imports R_Common
Imports R_FrontEnd
Imports R_FrontEndExample
Imports Telerik.WinControls.UI
Imports Xunit

''' <summary>
''' The departments program of the example: opened from the menu (R_RunProg), its navigator grid, R_Conductor with
''' the CRUD buttons, R_LookUp, R_FormBase's close confirmation and errors in R_ErrorForm.
''' </summary>
<Collection("Example")>
Public Class DepartmentsTests

    ''' <summary>
    ''' Codes in grid row order, comma-joined so the result can be compared with DbCodes.
    ''' </summary>
    Private Shared Function Codes(ByVal poGrid As R_RadGridView) As String
        Return String.Join(",", poGrid.Rows.Select(Function(x) CStr(x.Cells("cDeptCode").Value)))
    End Function

    ''' <summary>
    ''' Codes read straight from the database for property C01, sorted, as the grid is expected to
    ''' list them.
    ''' </summary>
    Private Shared Function DbCodes() As String
        Return String.Join(",", Query(Of String)("SELECT CDEPT_CODE FROM GSM_DEPARTMENT WHERE CPROPERTY_ID = 'C01' ORDER BY CDEPT_CODE"))
    End Function

    Private Shared Sub SelectRow(ByVal poGrid As R_RadGridView, ByVal pcCode As String)
        ' First throws when no row has the code; moving CurrentRow is what the tests expect to
        ' refresh the detail fields.
        poGrid.CurrentRow = poGrid.Rows.First(Function(x) CStr(x.Cells("cDeptCode").Value) = pcCode)
    End Sub

    ''' <summary>Runs poStep with the menu's access list holding GSM00500 with pcAccess only (empty when Nothing).</summary>
    Private Shared Sub WithAccess(ByVal pcAccess As String, ByVal poStep As Action)
        ' The swap, the menu click and poStep all run in one UI step, so Shown afterwards holds
        ' only that step's dialogs.
        Ui(Sub()
               ' The current list is kept so Finally restores it even when poStep's assertions
               ' fail, leaving later tests with the original access.
               Dim loList As Object = R_GlobalVar.ProgramAccessDTOList
               Try
                   ' An empty list when pcAccess is Nothing; otherwise one GSM00500 entry carrying
                   ' the given access letters.
                   CType(New R_GlobalVar, R_IGlobalVarInitiator).Set_MenuProgramAccessDTOList(New List(Of R_ProgramAccessDTO)(
                       If(pcAccess Is Nothing, {}, {New R_ProgramAccessDTO With {.CPROGRAM_ID = "GSM00500", .CPROGRAM_NAME = "Departments", .CACCESS_ID = pcAccess}})))
                   ClickMenu()
                   poStep()
               Finally
                   CType(New R_GlobalVar, R_IGlobalVarInitiator).Set_MenuProgramAccessDTOList(loList)
               End Try
           End Sub)
    End Sub

    <Fact>
    Public Sub RunProg_OpensTheProgramAsATabListingTheDatabase()
        Dim loForm As GSM00500Form = OpenDepartments()

        Ui(Sub()
               ' The program's tab is found by its dock window name and must be the active window
               ' after opening.
               Dim loTab As R_DocumentWindow = Main.dockMain.DockWindows("DockWindowParentGSM00500Departments")
               Assert.Same(loTab, Main.dockMain.ActiveWindow)
               Assert.Equal("GSM00500 - Departments", loTab.ToolTipText)
               ' The TemplateProgram hosting the form must sit directly in that tab.
               Assert.Same(loTab, Find(Of TemplateProgram)(loTab).Parent)
               ' The expected access string keeps its leading comma before the letters A,U,D,P,V.
               Assert.Equal(",A,U,D,P,V", loForm.R_Access)
               ' Grid order must equal the SQL ORDER BY, so a different sort fails here.
               Assert.Equal(DbCodes(), Codes(loForm.gridDept))
               ' The current row's code must be mirrored in the detail text box.
               Assert.Equal(loForm.gridDept.CurrentRow.Cells("cDeptCode").Value, loForm.txtCode.Text)
           End Sub)
    End Sub

    <Fact>
    Public Sub RunProg_RefusesAProgramOutsideTheAccessList()
        ' The step does nothing because the refusal surfaces as a dialog during ClickMenu.
        WithAccess(Nothing, Sub()
                            End Sub)
        ' The expected text is loaded from the LanreNix resources under efc052, and Single also
        ' requires that no other dialog appeared.
        Assert.Contains(R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), "efc052", Nothing, "LanreNix"), Shown.Single())
    End Sub

    <Fact>
    Public Sub Navigator_ARowShowsItsRecord()
        Dim loForm As GSM00500Form = OpenDepartments()

        Ui(Sub()
               ' ACC is expected to have FIN as its parent, so the parent's name shows Finance;
               ' ROOT checks a second row.
               SelectRow(loForm.gridDept, "ACC")
               Assert.Equal("Accounting", loForm.txtName.Text)
               Assert.Equal("Finance", loForm.txtParentName.Text)
               SelectRow(loForm.gridDept, "ROOT")
               Assert.Equal("All Departments", loForm.txtName.Text)
           End Sub)
    End Sub

    <Fact>
    Public Sub Conductor_AddsEditsAndDeletesADepartment()
        Dim loForm As GSM00500Form = OpenDepartments()

        Ui(Sub()
               ' Each Ui step clears Shown first, so the Empty check below covers only this add.
               loForm.btnAdd.PerformClick()
               loForm.txtCode.Text = "PUR"
               loForm.txtName.Text = "Purchasing"
               loForm.txtParent.Text = "ROOT"
               loForm.txtLevel.Text = "1"
               loForm.btnSave.PerformClick()
           End Sub)
        Assert.Empty(Shown)
        ' The database row is checked directly, not only the grid.
        Assert.Equal("Purchasing", Query(Of String)("SELECT CDEPT_NAME FROM GSM_DEPARTMENT WHERE CDEPT_CODE = 'PUR'").Single())
        Assert.Contains("PUR", Ui(Function() Codes(loForm.gridDept)))

        Ui(Sub()
               ' Edit acts on the current row, which after the save is expected to be PUR.
               loForm.btnEdit.PerformClick()
               loForm.txtName.Text = "Procurement"
               loForm.btnSave.PerformClick()
           End Sub)
        Assert.Equal("Procurement", Query(Of String)("SELECT CDEPT_NAME FROM GSM_DEPARTMENT WHERE CDEPT_CODE = 'PUR'").Single())
        Assert.Equal("Procurement", Ui(Function() loForm.gridDept.CurrentRow.Cells("cDeptName").Value))

        ' Delete asks for confirmation; OpenDepartments set Agree to True, so the timer clicks Yes
        ' or OK, and that box is the single entry.
        Ui(Sub() loForm.btnDelete.PerformClick())
        Assert.Single(Shown)
        Assert.Empty(Query(Of String)("SELECT CDEPT_NAME FROM GSM_DEPARTMENT WHERE CDEPT_CODE = 'PUR'"))
        Assert.DoesNotContain("PUR", Ui(Function() Codes(loForm.gridDept)))
    End Sub

    <Fact>
    Public Sub Conductor_RefusedDeleteShowsThePSMessageAndKeepsTheRecord()
        Dim loForm As GSM00500Form = OpenDepartments()

        Ui(Sub()
               ' FIN is the parent of ACC, so the back end refuses the delete.
               SelectRow(loForm.gridDept, "FIN")
               loForm.btnDelete.PerformClick()
           End Sub)
        ' The error form's line, "ErrNo ErrDescp", is the last entry; the delete confirmation
        ' comes before it.
        Assert.Equal("PSPARENT " & R_Utility.R_GetError(GetType(GSM00500BackResources.Resources_Dummy_Class), "PSPARENT").ErrDescp, Shown.Last())
        Assert.Single(Query(Of String)("SELECT CDEPT_NAME FROM GSM_DEPARTMENT WHERE CDEPT_CODE = 'FIN'"))
        Ui(Sub()
               Assert.Contains("FIN", Codes(loForm.gridDept))
               Assert.Equal("Finance", loForm.txtName.Text)
           End Sub)
    End Sub

    <Fact>
    Public Sub Conductor_ModesAndValidationKeepAnIncompleteAdd()
        Dim loForm As GSM00500Form = OpenDepartments()

        Ui(Sub()
               loForm.btnAdd.PerformClick()
               Assert.Equal(R_Conductor.e_Mode.AddMode, loForm.conductorDept.R_Mode)
               ' In add mode only Cancel, Save and the code box are enabled, and the grid is
               ' disabled so the user cannot move to another row.
               Assert.Equal({False, False, False, True, True, False, True}, {loForm.btnAdd.Enabled, loForm.btnEdit.Enabled, loForm.btnDelete.Enabled,
                            loForm.btnCancel.Enabled, loForm.btnSave.Enabled, loForm.gridDept.Enabled, loForm.txtCode.Enabled})
               loForm.btnSave.PerformClick()
           End Sub)
        ' Both required-field errors arrive in one error form; the leading space is ErrNo & " " &
        ' ErrDescp with an empty ErrNo.
        Assert.Equal({" Department code is required.", " Department name is required."}, Shown)

        Ui(Sub()
               ' Failed validation keeps add mode; Cancel then returns to normal mode.
               Assert.Equal(R_Conductor.e_Mode.AddMode, loForm.conductorDept.R_Mode)
               loForm.btnCancel.PerformClick()
               Assert.Equal(R_Conductor.e_Mode.NormalMode, loForm.conductorDept.R_Mode)
               Assert.Equal({True, True, False, True, False}, {loForm.btnAdd.Enabled, loForm.btnEdit.Enabled, loForm.btnCancel.Enabled,
                            loForm.gridDept.Enabled, loForm.txtCode.Enabled})
           End Sub)
    End Sub

    <Fact>
    Public Sub Conductor_DeclinedCancelKeepsTheEditAndItsLock()
        Dim loForm As GSM00500Form = OpenDepartments()
        ' Counts the record-lock rows kept for department ACC.
        Dim lcLocks As String = "SELECT COUNT(*) FROM R_RECORD_LOCK WHERE CKEY_VALUE = 'C01|ACC|'"
        Ui(Sub()
               SelectRow(loForm.gridDept, "ACC")
               loForm.btnEdit.PerformClick()
               ' Enabling the confirmation makes Cancel ask, so Agree decides what happens.
               loForm.conductorDept.R_DisableCancelConfirmation = False
           End Sub)

        ' With Agree False the timer presses Escape on a box with a Cancel button, else clicks No,
        ' declining the cancel.
        Agree = False
        Ui(Sub() loForm.btnCancel.PerformClick())
        Assert.Single(Shown)
        ' Declining keeps both the single lock and edit mode.
        Assert.Equal(1, Query(Of Integer)(lcLocks).Single())
        Assert.True(Ui(Function() loForm.R_IsCRUDActive AndAlso loForm.conductorDept.R_Mode = R_Conductor.e_Mode.EditMode))

        Agree = True
        Ui(Sub() loForm.btnCancel.PerformClick())
        ' Agreeing ends the edit and releases the lock, so the count drops to 0.
        Assert.Equal(0, Query(Of Integer)(lcLocks).Single())
    End Sub

    <Fact>
    Public Sub Conductor_AccessLettersDecideTheButtons()
        ' Each call reopens the program from the menu under the given letters: A enables only Add,
        ' while U and D enable Edit and Delete.
        WithAccess("A,V", Sub()
                              Dim loForm As GSM00500Form = Find(Of GSM00500Form)(Main.dockMain)
                              Assert.Equal({True, False, False}, {loForm.btnAdd.Enabled, loForm.btnEdit.Enabled, loForm.btnDelete.Enabled})
                          End Sub)
        WithAccess("U,D", Sub()
                              Dim loForm As GSM00500Form = Find(Of GSM00500Form)(Main.dockMain)
                              Assert.Equal({False, True, True}, {loForm.btnAdd.Enabled, loForm.btnEdit.Enabled, loForm.btnDelete.Enabled})
                          End Sub)
    End Sub

    <Fact>
    Public Sub LookUp_PicksTheParentFromTheLookUpForm()
        Dim loForm As GSM00500Form = OpenDepartments()
        ' The timer hands the next modal form that is neither an error form nor a message box to
        ' OnDialog once; here it double-clicks FIN in the look-up grid.
        OnDialog = Sub(loLookUp) DoubleClickRow(Find(Of R_RadGridView)(loLookUp), "FIN")

        Ui(Sub()
               loForm.btnAdd.PerformClick()
               loForm.btnParent.PerformClick()
               ' The assertions right after the click expect the picked code and its name in the
               ' parent fields.
               Assert.Equal("FIN", loForm.txtParent.Text)
               Assert.Equal("Finance", loForm.txtParentName.Text)
               ' All tests share one running example program, so the unsaved add is cancelled
               ' rather than left open.
               loForm.btnCancel.PerformClick()
           End Sub)
    End Sub

    <Fact>
    Public Sub FormBase_ClosingTheTabWhileEditingAsksFirst()
        Dim loForm As GSM00500Form = OpenDepartments()
        Dim loTab As Telerik.WinControls.UI.Docking.DockWindow = Ui(Function() Main.dockMain.DockWindows("DockWindowParentGSM00500Departments"))
        Dim lcLocks As String = "SELECT COUNT(*) FROM R_RECORD_LOCK WHERE CKEY_VALUE = 'C01|ACC|'"
        Ui(Sub()
               SelectRow(loForm.gridDept, "ACC")
               loForm.btnEdit.PerformClick()
           End Sub)
        ' Editing holds a lock, which closing the tab must release.
        Assert.Equal(1, Query(Of Integer)(lcLocks).Single())

        Agree = False
        ' The right-click is faked through X11 and waits on the UI thread, so CloseByTabMenu is
        ' called from the test thread, not inside Ui.
        CloseByTabMenu(loTab)
        ' Declining keeps the tab open and the form in edit mode.
        Assert.Equal({"Close GSM00500 - Departments? Changes that are not saved will be lost."}, Shown)
        Ui(Sub()
               Assert.Contains(loTab, Main.dockMain.DockWindows)
               Assert.Equal(R_Conductor.e_Mode.EditMode, loForm.conductorDept.R_Mode)
           End Sub)

        Agree = True
        ' Agreeing closes the tab, which also frees the record lock.
        CloseByTabMenu(loTab)
        Assert.Single(Shown)
        Ui(Sub() Assert.DoesNotContain(loTab, Main.dockMain.DockWindows))
        Assert.Equal(0, Query(Of Integer)(lcLocks).Single())

        ' A tab that is not editing closes without asking.
        OpenDepartments()
        ' The earlier dock window was removed, so the new tab is looked up again.
        loTab = Ui(Function() Main.dockMain.DockWindows("DockWindowParentGSM00500Departments"))
        CloseByTabMenu(loTab)
        ' A tab in normal mode closes without any dialog.
        Assert.Empty(Shown)
        Ui(Sub() Assert.DoesNotContain(loTab, Main.dockMain.DockWindows))
    End Sub

End Class
