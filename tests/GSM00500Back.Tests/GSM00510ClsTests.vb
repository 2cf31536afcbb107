Imports GSM00500Back
Imports GSM00500Common
Imports R_Common
Imports Xunit

''' <summary>
''' Department members through GSM00510Cls as the application server calls it, then the
''' rules behind its PS* refusals.
''' </summary>
Public Class GSM00510ClsTests

    ''' <summary>
    ''' xUnit creates a new instance of the test class for each test, so each test gets a fresh
    ''' GSM00510Cls.
    ''' </summary>
    Private ReadOnly _oCls As New GSM00510Cls

    Public Sub New()
        ' The database is built and seeded only on the first call of the run, whichever test class
        ' makes it.
        EnsureReady()
    End Sub

    Private Shared Function Member(ByVal pcPropertyId As String, ByVal pcDeptCode As String, ByVal pcUserId As String) As GSM00510DTO
        ' Sets cCreateBy to U01, which the add test expects to get back.
        Return New GSM00510DTO With {.CPROPERTY_ID = pcPropertyId, .cDeptCode = pcDeptCode, .cUserId = pcUserId, .cCreateBy = "U01"}
    End Function

    ''' <summary>
    ''' A member upload of property P06 as the upload client sends it: the user ids as the
    ''' serialized object, the department and uploading user as parameters.
    ''' </summary>
    Private Shared Function Upload(ByVal pcKeyGuid As String, ByVal pcDeptCode As String, ByVal ParamArray paUserIds As String()) As R_BatchProcessPar
        ' Each user id becomes one serialized record that holds only cUserId. The parameter names
        ' must be sent exactly as written here, including their case.
        Dim loPar As New R_BatchProcessPar With {.BigObject = R_Utility.Serialize(paUserIds.Select(Function(x) New GSM00500CommonDTO With {.cUserId = x}).ToList())}
        loPar.Key.COMPANY_ID = "C01"
        loPar.Key.USER_ID = "U01"
        loPar.Key.KEY_GUID = pcKeyGuid
        loPar.UserParameters.Add(New KeyValuePair(Of String, Object)("cUserId", "U01"))
        loPar.UserParameters.Add(New KeyValuePair(Of String, Object)("CPROPERTY_ID", "P06"))
        loPar.UserParameters.Add(New KeyValuePair(Of String, Object)("cDeptCode", pcDeptCode))
        Return loPar
    End Function

    Private Function MembersOf(ByVal pcDeptCode As String) As String()
        ' Reads the member ids of a P06 department, in the order getListOfUser returns them.
        Return _oCls.getListOfUser(New GSM00510DTO With {.CPROPERTY_ID = "P06", .cDeptCode = pcDeptCode}).Select(Function(x) x.cUserId).ToArray()
    End Function

#Region "Jobs"
    <Fact>
    Public Sub Add_ReturnsMemberWithName()
        ' U02 is seeded as Bob, and ADDD holds only U01 before this add.
        Dim loSaved = _oCls.R_Save(Member("P06", "ADDD", "U02"), eCRUDMode.AddMode)

        Assert.Equal("Bob", loSaved.cUserName)
        Assert.Equal("U01", loSaved.cCreateBy)
    End Sub

    <Fact>
    Public Sub Display_GivesUserName()
        Assert.Equal("Alice", _oCls.R_GetRecord(Member("P05", "SAL", "U01")).cUserName)
    End Sub

    <Fact>
    Public Sub Delete_RemovesMember()
        ' DELD holds only U03, so after the delete a read of that member returns Nothing.
        _oCls.R_Delete(Member("P06", "DELD", "U03"))

        Assert.Null(_oCls.R_GetRecord(Member("P06", "DELD", "U03")))
    End Sub

    <Fact>
    Public Sub DepartmentList_NotOpenToEveryone()
        ' In P05, R05 and PUB are open to everyone, so only SAL and MKT remain. After sorting by
        ' code, loList(1) is SAL, a level 1 child of R05 "All Five".
        Dim loList = _oCls.getListOfUserDepartment(New GSM00510DTO With {.CPROPERTY_ID = "P05"}).OrderBy(Function(x) x.cDeptCode).ToList()

        Assert.Equal({"MKT", "SAL"}, loList.Select(Function(x) x.cDeptCode).ToArray())
        Assert.Equal("All Five", loList(1).cParentDeptName)
        Assert.Equal("[1] SAL Sales", loList(1).cNodeName)
    End Sub

    <Fact>
    Public Sub MemberList_InUserIdOrder()
        ' SAL holds U01 Alice and U02 Bob, and the list follows user id order.
        Dim loList = _oCls.getListOfUser(New GSM00510DTO With {.CPROPERTY_ID = "P05", .cDeptCode = "SAL"})

        Assert.Equal({"Alice", "Bob"}, loList.Select(Function(x) x.cUserName).ToArray())
    End Sub

    <Fact>
    Public Sub MemberPickList_MembersSelected()
        ' SAL's members sorted by id are U01 (Manager) and U02 (Clerk). Each is flagged both
        ' selected and existing.
        Dim loList = _oCls.getListOfUserMultiple(New GSM00511DTO With {.CPROPERTY_ID = "P05", .cDeptCode = "SAL"}).OrderBy(Function(x) x.cUserId).ToList()

        Assert.Equal({"Manager", "Clerk"}, loList.Select(Function(x) x.cPosition).ToArray())
        Assert.True(loList.All(Function(x) x.lSelected AndAlso x.lExist))
    End Sub

    <Fact>
    Public Sub CopyFromCombo_OtherDepartmentsNotOpenToEveryone()
        ' The target SAL is left out, as are R05 and PUB because they are open to everyone, which
        ' leaves only MKT.
        Dim loDept = _oCls.getCmbFromDept(New GSM00511DTO With {.CPROPERTY_ID = "P05", .cDeptCode = "SAL"}).Single()

        Assert.Equal("MKT", loDept.cDeptCode)
        Assert.Equal("Marketing", loDept.cDeptName)
    End Sub

    <Fact>
    Public Sub CopyCandidates_MembersThenOthersOfSourceDepartment()
        ' The target SAL has U01 and U02, and the source MKT adds U03. U02 belongs to both but is
        ' listed once. Only the target's own members are marked existing.
        Dim loList = _oCls.getListUserCopyDepartment(New GSM00511DTO With {.CPROPERTY_ID = "P05", .cDeptCode = "SAL", .cFromDeptCode = "MKT"})

        Assert.Equal({"U01", "U02", "U03"}, loList.Select(Function(x) x.cUserId).ToArray())
        Assert.Equal({True, True, False}, loList.Select(Function(x) x.lExist).ToArray())
    End Sub

    <Fact>
    Public Sub UserCombo_AllUsers()
        ' An empty argument returns every seeded user, in id order.
        Assert.Equal({"U01", "U02", "U03"}, _oCls.getCmbUserId("").Select(Function(x) x.cUserId).ToArray())
    End Sub

    <Fact>
    Public Sub BatchUpload_ReplacesMembers()
        ' BAT holds only U01 before the upload. The upload replaces the member list instead of
        ' adding to it, so U01 is gone. The status row under key K510 has LFINISH 1.
        _oCls.R_BatchProcess(Upload("K510", "BAT", "U02", "U03"))

        Assert.Equal({"U02", "U03"}, MembersOf("BAT"))
        Assert.Equal(1, Query(Of Integer)("SELECT LFINISH FROM R_UPLOAD_PROCESS_STATUS WHERE CKEY_GUID = 'K510'").Single())
    End Sub
#End Region

#Region "Rules"
    <Fact>
    Public Sub Add_AlreadyMember_PSUSEREXIST()
        ' U01 is already a member of ADDD.
        AssertRefused("PSUSEREXIST", Sub() _oCls.R_Save(Member("P06", "ADDD", "U01"), eCRUDMode.AddMode))
    End Sub

    <Fact>
    Public Sub Add_UnknownUser_PSUSERNOTFOUND()
        ' NOUSER has no SAM_USER row.
        AssertRefused("PSUSERNOTFOUND", Sub() _oCls.R_Save(Member("P06", "ADDD", "NOUSER"), eCRUDMode.AddMode))
    End Sub

    <Fact>
    Public Sub Delete_NotAMember_PSCANNOTDELETE()
        ' ADDD holds U01, plus U02 once the add test has run, but never U03.
        AssertRefused("PSCANNOTDELETE", Sub() _oCls.R_Delete(Member("P06", "ADDD", "U03")))
    End Sub

    ''' <summary>
    ''' One unknown user stops the upload before the members are replaced; the status row says
    ''' finished with errors (9).
    ''' </summary>
    <Fact>
    Public Sub BatchUpload_UnknownUser_KeepsMembers()
        ' Each upload uses its own key guid, so Single() finds exactly this run's status row. BAT2
        ' keeps its seeded member U01.
        AssertRefused("PSUSERNOTFOUND", Sub() _oCls.R_BatchProcess(Upload("K511", "BAT2", "U02", "NOUSER")))

        Assert.Equal({"U01"}, MembersOf("BAT2"))
        Assert.Equal(9, Query(Of Integer)("SELECT LFINISH FROM R_UPLOAD_PROCESS_STATUS WHERE CKEY_GUID = 'K511'").Single())
    End Sub
#End Region

End Class
