Imports GSM00500Back
Imports GSM00500Common
Imports R_Common
Imports R_BackEnd
Imports Xunit

''' <summary>
''' Departments through GSM00500Cls as the application server calls it (R_GetRecord, R_Save,
''' R_Delete and the public methods), then the rules behind its PS* refusals.
''' </summary>
Public Class GSM00500ClsTests

    ''' <summary>
    ''' xUnit creates a new instance of the test class for each test, so each test gets a fresh
    ''' GSM00500Cls.
    ''' </summary>
    Private ReadOnly _oCls As New GSM00500Cls

    ''' <summary>
    ''' Runs before every test, but the database is built and seeded only on the first call of the
    ''' run.
    ''' </summary>
    Public Sub New()
        EnsureReady()
    End Sub

    ''' <summary>
    ''' Builds a record that carries only the key, the property and the department code, for calls
    ''' that identify one department.
    ''' </summary>
    Private Shared Function Dept(ByVal pcPropertyId As String, ByVal pcDeptCode As String) As GSM00500DTO
        Return New GSM00500DTO With {.CPROPERTY_ID = pcPropertyId, .cDeptCode = pcDeptCode}
    End Function

#Region "Jobs"
    <Fact>
    Public Sub List_ActiveOnlyOrAll()
        ' lActiveFlag False asks for active departments only, and True asks for all of them. P01
        ' holds R01, FIN, ACC and the inactive HR, so HR appears only in the second list. Both
        ' lists come back in code order.
        Dim loActive = _oCls.getListOfDepartments(New GSM00500DTO With {.CPROPERTY_ID = "P01", .lActiveFlag = False})
        Dim loAll = _oCls.getListOfDepartments(New GSM00500DTO With {.CPROPERTY_ID = "P01", .lActiveFlag = True})

        Assert.Equal({"ACC", "FIN", "R01"}, loActive.Select(Function(x) x.cDeptCode).ToArray())
        Assert.Equal({"ACC", "FIN", "HR", "R01"}, loAll.Select(Function(x) x.cDeptCode).ToArray())
        ' List node names take the form "[level] code - name". loAll(1) is FIN because ACC sorts
        ' first, and FIN is seeded at level 1.
        Assert.Equal("[1] FIN - Finance", loAll(1).cNodeName)
    End Sub

    <Fact>
    Public Sub Display_GivesParentName()
        ' ACC's stored parent is FIN, so the parent name comes from the FIN row. The display node
        ' name has no dash, unlike the list node names.
        Dim loDept = _oCls.R_GetRecord(Dept("P01", "ACC"))

        Assert.Equal("Finance", loDept.cParentDeptName)
        Assert.Equal(2, loDept.iDeptLevel)
        Assert.Equal("[2] ACC Accounting", loDept.cNodeName)
    End Sub

    <Fact>
    Public Sub Add_StoresDepartmentWithoutCenter()
        ' Adds D8 at level 2 under D1 (level 1, named One) in P02. The center code sent is
        ' expected back empty, while the active flag and the creating user come back as sent.
        Dim loSaved = _oCls.R_Save(New GSM00500DTO With {.CPROPERTY_ID = "P02", .cDeptCode = "D8", .cDeptName = "Eight",
                                   .cParentDept = "D1", .iDeptLevel = 2, .cCenterCode = "CT1", .lActiveFlag = True,
                                   .cNonActiveDate = "", .cCreateBy = "U01"}, eCRUDMode.AddMode)

        Assert.Equal("Eight", loSaved.cDeptName)
        Assert.Equal("One", loSaved.cParentDeptName)
        Assert.Equal("", loSaved.cCenterCode)
        Assert.True(loSaved.lActiveFlag)
        Assert.Equal("U01", loSaved.cCreateBy)
    End Sub

    <Fact>
    Public Sub Edit_StoresChanges()
        ' Reads the stored DE row first, so every field not changed here goes back unchanged in
        ' the edit.
        Dim loDept = _oCls.R_GetRecord(Dept("P02", "DE"))
        loDept.cDeptName = "Edited"
        loDept.cCenterCode = "CT1"
        loDept.lEveryoneFlag = True
        loDept.cUpdateBy = "U02"

        Dim loSaved = _oCls.R_Save(loDept, eCRUDMode.EditMode)

        Assert.Equal("Edited", loSaved.cDeptName)
        Assert.Equal("CT1", loSaved.cCenterCode)
        Assert.True(loSaved.lEveryoneFlag)
        Assert.Equal("U02", loSaved.cUpdateBy)
    End Sub

    <Fact>
    Public Sub Delete_RemovesUnusedDepartment()
        ' DD has no child departments and no transaction rows, so the delete is allowed and a
        ' later read returns Nothing.
        _oCls.R_Delete(Dept("P02", "DD"))

        Assert.Null(_oCls.R_GetRecord(Dept("P02", "DD")))
    End Sub

    <Fact>
    Public Sub Activate_ClearsNonActiveDate()
        ' DA is seeded inactive under the active root R02. Activating it sets the flag, clears the
        ' non-active date to an empty string and records the updating user.
        Dim loDept = _oCls.ActivateProcess(New GSM00500DTO With {.CPROPERTY_ID = "P02", .cDeptCode = "DA", .cParentDept = "R02", .cUpdateBy = "U03"})

        Assert.True(loDept.lActiveFlag)
        Assert.Equal("", loDept.cNonActiveDate)
        Assert.Equal("U03", loDept.cUpdateBy)
    End Sub

    <Fact>
    Public Sub Move_PutsDepartmentUnderNewParent()
        ' M2C starts at level 2 under M2. After the move its parent is M1, and the parent name is
        ' read from M1's row.
        Dim loDept = _oCls.RSP_GSM_DEPARTMENT_MOVE_DEPARTMENT(New GSM00500DTO With {.CPROPERTY_ID = "P02", .cDeptCode = "M2C", .cParentDept = "M1", .cUpdateBy = "U01"})

        Assert.Equal("M1", loDept.cParentDept)
        Assert.Equal("Move Target", loDept.cParentDeptName)
    End Sub

    <Fact>
    Public Sub Initialize_CreatesRootOnce()
        ' Called twice for the empty property P09. Single() fails unless the second call left just
        ' the one root, shown as "[0] ROOT - All Departments".
        _oCls.InitializeDepartment("P09", "U01")
        _oCls.InitializeDepartment("P09", "U01")

        Dim loList = _oCls.getListOfDepartments(New GSM00500DTO With {.CPROPERTY_ID = "P09", .lActiveFlag = True})
        Assert.Equal("[0] ROOT - All Departments", loList.Single().cNodeName)
    End Sub

    <Fact>
    Public Sub CheckLoad_OnlyWithoutTransactions()
        ' P01 has no rows in the transaction tables, while P02 has three (for departments UN, UA
        ' and UT). Only P01 may therefore be loaded.
        Assert.True(_oCls.CheckLoad("P01"))
        Assert.False(_oCls.CheckLoad("P02"))
    End Sub

    <Fact>
    Public Sub CenterCombo_ActiveCentersOnly()
        ' P01 has CT1 active and CT2 inactive, and Single() requires that only CT1 is offered.
        Dim loCenter = _oCls.getCmbCenterCode(Dept("P01", "")).Single()

        Assert.Equal("CT1", loCenter.cCode)
        Assert.Equal("Main Center", loCenter.cDesc)
    End Sub

    <Fact>
    Public Sub PropertyCombo_PropertiesOfTheUser()
        ' U01 is linked only to P01 through the property-user table, so one property comes back,
        ' with its name as the description.
        Dim loProperty = _oCls.getComboPropertyList(New GSM00500DTO With {.cCompanyId = "C01", .cUserId = "U01"}).Single()

        Assert.Equal("P01", loProperty.CCODE)
        Assert.Equal("Tower One", loProperty.CDESC)
    End Sub

    <Fact>
    Public Sub DeptDB_MarksStoredAndNewRows()
        ' Each row is checked against the stored departments. FIN exists in P01 and its parent R01
        ' is found, while neither NEW nor its parent NONE is stored.
        Dim loRows = _oCls.getDeptDB(New List(Of GSM00500ExcelDTO) From {
            New GSM00500ExcelDTO With {.CPROPERTY_ID = "P01", .cDeptCode = "FIN", .cParentDeptCode = "R01"},
            New GSM00500ExcelDTO With {.CPROPERTY_ID = "P01", .cDeptCode = "NEW", .cParentDeptCode = "NONE"}})

        ' A stored code is marked existing and left unselected, and a new code is marked not
        ' existing and selected. A parent that is not stored gets the name "*** Not Found ***".
        Assert.True(loRows(0).lExist)
        Assert.False(loRows(0).lSelected)
        Assert.Equal("All Departments", loRows(0).cParentDeptName)
        Assert.False(loRows(1).lExist)
        Assert.True(loRows(1).lSelected)
        Assert.Equal("*** Not Found ***", loRows(1).cParentDeptName)
    End Sub

    ''' <summary>
    ''' The department upload bulk-loads through a SqlConnection; on the stand-in's connection that
    ''' cast fails, so the upload is refused and nothing is stored.
    ''' </summary>
    <Fact>
    Public Sub BatchUpload_NeedsSqlServerConnection()
        ' The upload rows travel serialized in BigObject. The company, user and key guid go in
        ' Key, and the property and overwrite switch go in as named user parameters.
        Dim loPar As New R_BatchProcessPar With {.BigObject = R_Utility.Serialize(New List(Of ExcelDTO) From {
            New ExcelDTO With {.SequenceNo = 1, .ParentDepartment = "R07", .DepartmentLevel = 1, .DepartmentCode = "UP1", .DepartmentName = "Uploaded", .IsActive = True}})}
        loPar.Key.COMPANY_ID = "C01"
        loPar.Key.USER_ID = "U01"
        loPar.Key.KEY_GUID = "K500"
        loPar.UserParameters.Add(New KeyValuePair(Of String, Object)("cPropertyId", "P07"))
        loPar.UserParameters.Add(New KeyValuePair(Of String, Object)("lOverwrite", "0"))

        Assert.Throws(Of R_Exception)(Sub() _oCls.R_BatchProcess(loPar))
        ' Nothing reaches GSM_DEPARTMENT after the refusal: no UP1 row exists in P07.
        Assert.Empty(Query(Of String)("SELECT CDEPT_CODE FROM GSM_DEPARTMENT WHERE CPROPERTY_ID = 'P07' AND CDEPT_CODE = 'UP1'"))
    End Sub

    ''' <summary>
    ''' RSP_UPLOAD_DEPARTMENT, run as the upload runs it on SQL Server, with #RAW_DATA filled by
    ''' INSERT instead of the bulk copy: new codes are added, stored ones kept without overwrite.
    ''' </summary>
    <Fact>
    Public Sub UploadProcedure_AddsNewCodesOnly()
        Dim loDb As New R_Db
        ' #RAW_DATA is a session temporary table, so creating it, filling it and running the
        ' procedure must all happen on this one connection.
        Using loConn = loDb.GetConnection()
            loDb.SqlExecNonQuery("CREATE TABLE #RAW_DATA (SequenceNo INT, ParentDepartment VARCHAR(8), DepartmentLevel INT, DepartmentCode VARCHAR(8), DepartmentName NVARCHAR(50), IsAvailableForEveryone BIT, IsActive BIT, InactiveDate VARCHAR(8))", loConn, False)
            loDb.SqlExecNonQuery("INSERT INTO #RAW_DATA VALUES (1, 'R07', 1, 'EX1', 'Renamed', 0, 1, '')", loConn, False)
            loDb.SqlExecNonQuery("INSERT INTO #RAW_DATA VALUES (2, 'R07', 1, 'NW1', 'New One', 1, 1, '')", loConn, False)
            ' The last argument '0' turns overwrite off. EX1, stored in P07 as "Existing", must
            ' therefore keep its name even though the raw data renames it.
            loDb.SqlExecNonQuery("EXEC RSP_UPLOAD_DEPARTMENT 'P07','U01','K501','','0'", loConn, False)
        End Using

        ' Filtering on level 1 leaves out the root R07. In code order, EX1 keeps "Existing" and
        ' NW1 is added as "New One".
        Assert.Equal({"Existing", "New One"}, Query(Of String)("SELECT CDEPT_NAME FROM GSM_DEPARTMENT WHERE CPROPERTY_ID = 'P07' AND IDEPT_LEVEL = 1 ORDER BY CDEPT_CODE").ToArray())
    End Sub
#End Region

#Region "Rules"
    <Fact>
    Public Sub Add_ExistingCode_PSEXIST()
        ' D1 is already stored in P02.
        AssertRefused("PSEXIST", Sub() _oCls.R_Save(New GSM00500DTO With {.CPROPERTY_ID = "P02", .cDeptCode = "D1", .cParentDept = "R02", .iDeptLevel = 1}, eCRUDMode.AddMode))
    End Sub

    <Fact>
    Public Sub Add_LevelNotBelowParent_PSCOMPARE()
        ' D9 is given level 1 under D1, which is itself at level 1, and the level must be deeper
        ' than the parent's.
        AssertRefused("PSCOMPARE", Sub() _oCls.R_Save(New GSM00500DTO With {.CPROPERTY_ID = "P02", .cDeptCode = "D9", .cDeptName = "Nine", .cParentDept = "D1", .iDeptLevel = 1}, eCRUDMode.AddMode))
    End Sub

    <Fact>
    Public Sub Edit_UnknownCode_PSNOTFOUND()
        ' ZZ is not stored in P02, so there is nothing to edit.
        AssertRefused("PSNOTFOUND", Sub() _oCls.R_Save(Dept("P02", "ZZ"), eCRUDMode.EditMode))
    End Sub

    <Fact>
    Public Sub Edit_DeactivateWithActiveChild_PSCHECKCHILD()
        ' DP still has the active child DPC, so switching DP off by an edit is refused.
        Dim loDept = _oCls.R_GetRecord(Dept("P02", "DP"))
        loDept.lActiveFlag = False

        AssertRefused("PSCHECKCHILD", Sub() _oCls.R_Save(loDept, eCRUDMode.EditMode))
    End Sub

    <Fact>
    Public Sub Edit_ActivateUnderInactiveParent_PSCHECKACTIVE()
        ' DIC's parent DI is inactive, so an edit cannot make DIC active.
        Dim loDept = _oCls.R_GetRecord(Dept("P02", "DIC"))
        loDept.lActiveFlag = True

        AssertRefused("PSCHECKACTIVE", Sub() _oCls.R_Save(loDept, eCRUDMode.EditMode))
    End Sub

    ''' <summary>
    ''' The stored parent decides, even when the caller does not send cParentDept.
    ''' </summary>
    <Fact>
    Public Sub Activate_UnderInactiveParent_PSCHECKACTIVATE()
        ' Dept sends no parent, yet the refusal still comes from the inactive DI, and the stored
        ' DIC stays inactive.
        AssertRefused("PSCHECKACTIVATE", Sub() _oCls.ActivateProcess(Dept("P02", "DIC")))
        Assert.False(_oCls.R_GetRecord(Dept("P02", "DIC")).lActiveFlag)
    End Sub

    <Theory>
    <InlineData("UN")>
    <InlineData("UA")>
    <InlineData("UT")>
    Public Sub Delete_UsedByTransactions_PSUSED(ByVal pcDeptCode As String)
        ' Each code is used by exactly one transaction table: UN in GSM_TRANSACTION_NUMBER, UA in
        ' GSM_TRANSACTION_APPROVAL and UT in GSM_TRANSACTION_DEPARTMENT.
        AssertRefused("PSUSED", Sub() _oCls.R_Delete(Dept("P02", pcDeptCode)))
    End Sub

    <Fact>
    Public Sub Delete_ActiveParent_PSPARENT()
        ' DP has the active child DPC, so deleting DP is refused.
        AssertRefused("PSPARENT", Sub() _oCls.R_Delete(Dept("P02", "DP")))
    End Sub

    <Fact>
    Public Sub Move_UnderDeeperDepartment_IsNotDone()
        ' Moving M1 under M2C is skipped without an error, whether or not the other move test has
        ' already put M2C under M1. The returned record still names R02 as the parent.
        Dim loDept = _oCls.RSP_GSM_DEPARTMENT_MOVE_DEPARTMENT(New GSM00500DTO With {.CPROPERTY_ID = "P02", .cDeptCode = "M1", .cParentDept = "M2C", .cUpdateBy = "U01"})

        Assert.Equal("R02", loDept.cParentDept)
    End Sub
#End Region

End Class
