Imports System.ComponentModel
Imports AppServerHost
Imports GSM00500Common
Imports R_Common
Imports R_FrontEnd
Imports Telerik.WinControls.UI
Imports Xunit

''' <summary>
''' 007's service clients against the application server stand-in, on the branches the other
''' test projects leave (lockout, licence, locks, a refused template save, an upload that ends with errors).
''' </summary>
Public Class ServiceClientTests
    Implements IClassFixture(Of HostFixture)

    ''' <summary>
    ''' Failed sign-ins lock the account at the policy's threshold; the last one goes through login validation,
    ''' whose fault arrives as R_ServiceExceptions.
    ''' </summary>
    <Fact>
    Public Sub Login_LocksAccountAtThreshold()
        Dim loParam As R_SecurityPolicyParameterDTO = R_SecurityPolicyClient.R_GetSecurityPolicyParameter()

        Assert.True(R_SecurityPolicyClient.R_SecurityPolicyLogin(loParam, "C01", "LCK1", "right1"))
        Assert.False(R_SecurityPolicyClient.R_SecurityPolicyLogin(loParam, "C01", "LCK1", "wrong1"))
        Assert.False(R_SecurityPolicyClient.R_SecurityPolicyLogin(loParam, "C01", "LCK1", "wrong2"))
        Dim loLogin = Assert.Throws(Of R_Exception)(Sub() R_SecurityPolicyClient.R_LoginValidation("C01", "LCK1", "wrong3"))
        Dim loLocked = Assert.Throws(Of R_Exception)(Sub() R_SecurityPolicyClient.R_SecurityPolicyLogin(loParam, "C01", "LCK1", "right1"))

        Assert.Equal("LOGIN", loLogin.ErrorList.Single().ErrNo)
        Assert.Equal("EFC038", loLocked.ErrorList.Single().ErrNo)
    End Sub

    <Fact>
    Public Sub License_Refused()
        For Each loCheck As Action In {Sub() R_LicenseActivationClient.R_CheckActivation("RFRONT", "C01"), Sub() R_LicenseActivationClient.R_CheckLicense("RFRONT", "C01")}
            Assert.Equal("LICENSE", Assert.Throws(Of R_Exception)(loCheck).ErrorList.Single().ErrNo)
        Next
    End Sub

    ''' <summary>A record locked by U01 is refused to U02, who cannot unlock it either, until U01 unlocks it.</summary>
    <Fact>
    Public Sub Lock_RefusedForSecondUser()
        Dim loLock As New R_LockPar With {.CTABLE_NAME = "GSM_DEPARTMENT", .CKEY_VALUE = "P01|D1"}
        Dim loUnlock As New R_UnlockPar With {.CTABLE_NAME = "GSM_DEPARTMENT", .CKEY_VALUE = "P01|D1"}

        HostFixture.SetUser("U01")
        Assert.True(R_LockingClient.R_Lock(loLock).IsSuccess)
        HostFixture.SetUser("U02")
        Dim loRefused As R_LockingResult = R_LockingClient.R_Lock(loLock)
        Dim loNotUnlocked As R_LockingResult = R_LockingClient.R_Unlock(loUnlock)
        HostFixture.SetUser("U01")
        Dim llUnlocked As Boolean = R_LockingClient.R_Unlock(loUnlock).IsSuccess

        Assert.False(loRefused.IsSuccess)
        Assert.Equal("Locking by U01", loRefused.Exception.ErrorList.Single().ErrDescp)
        Assert.False(loNotUnlocked.IsSuccess)
        Assert.Equal("Locked by U01", loNotUnlocked.Exception.ErrorList.Single().ErrDescp)
        Assert.True(llUnlocked)
    End Sub

    ''' <summary>
    ''' The save-as dialog, opened by a popup button as the pivot form opens it, is refused a name the user has
    ''' already: the fault is shown, the dialog stays open and is cancelled, and the stored template stays.
    ''' </summary>
    <Fact>
    Public Sub PivotTemplate_ExistingNameRefusedInSaveDialog()
        Dim loShown As New List(Of String)
        Dim leResult As DialogResult = DialogResult.None
        R_Execute("INSERT INTO R_PIVOT_TEMPLATE (CCOMPANY_ID, CUSER_ID, CPROGRAM_ID, CTEMPLATE_ID, OTEMPLATE_DATA) VALUES (@p0, @p1, @p2, @p3, @p4)",
                  "C01", "U01", "GSM00500", "By department", New Byte() {1})

        Ui.Run(Sub()
                   Using loOwner As New R_FormBase, loSave As New R_PopUp
                       loOwner.Controls.Add(loSave)
                       AddHandler loSave.R_Before_Open_Form,
                           Sub(ByRef poTargetForm As R_FormBase, ByRef poParameter As Object)
                               poTargetForm = New R_PivotFormSave
                               poParameter = New R_PivotFormPar With {.CCOMPANY_ID = "C01", .CCURRENT_USER = "U01", .CPROGRAM_ID = "GSM00500",
                                   .OPIVOT_PAR = New R_PivotPar With {.CCOMPANY_ID = "C01", .CUSER_ID = "U01", .CPROGRAM_ID = "GSM00500", .OTEMPLATE_DATA = {2}}}
                           End Sub
                       AddHandler loSave.R_After_Open_Form, Sub(peResult As DialogResult, poEntity As Object) leResult = peResult
                       loOwner.Show()
                       loSave.PerformClick()
                   End Using
               End Sub,
               Sub(loForm)
                   loShown.Add(Says(loForm))
                   If TypeOf loForm Is R_PivotFormSave Then
                       Find(loForm, "rrtbSaveAs").Text = "By department"
                       CType(Find(loForm, "rrbSaveAs"), IButtonControl).PerformClick()
                       CType(Find(loForm, "btnCancel"), IButtonControl).PerformClick()
                   Else
                       loForm.Close()
                   End If
               End Sub)

        Assert.StartsWith("PivotExists ", loShown(1))
        Assert.Equal(DialogResult.Cancel, leResult)
        Assert.Equal(New Byte() {1}, R_Query("SELECT OTEMPLATE_DATA FROM R_PIVOT_TEMPLATE WHERE CTEMPLATE_ID = @p0", "By department").Rows(0)(0))
    End Sub

    ''' <summary>
    ''' A batch upload of department members (GSM00510Cls on the server) with an unknown user ends with errors:
    ''' ProcessComplete reports it as Asynchronous, the error rows name the fault and the members stay.
    ''' </summary>
    <Fact>
    Public Sub BatchProcess_UnknownUserCompletedWithErrorRows()
        Dim lcKey As String = Nothing
        Dim leMode As eProcessResultMode? = Nothing
        Dim loErrors As List(Of R_ErrorStatusReturn) = Nothing
        HostFixture.SetUser("U01")

        Ui.Run(Sub()
                   Dim loClient As New R_ProcessAndUploadClient(New BackgroundWorker, New RadProgressBar, New RadLabel)
                   Dim loPar As New R_BatchParameter With {.ClassName = "GSM00500Back.GSM00510Cls", .COMPANY_ID = "C01", .USER_ID = "U01",
                       .BigObject = {"U02", "NOBODY"}.Select(Function(x) New GSM00500CommonDTO With {.cUserId = x}).ToList()}
                   loPar.UserParameters.Add(New KeyValuePair(Of String, Object)("cUserId", "U01"))
                   loPar.UserParameters.Add(New KeyValuePair(Of String, Object)("CPROPERTY_ID", "P01"))
                   loPar.UserParameters.Add(New KeyValuePair(Of String, Object)("cDeptCode", "D2"))
                   AddHandler loClient.ProcessComplete, Sub(pcKey, peMode) leMode = peMode
                   AddHandler loClient.ProcessError, Sub(pcKey, ex) Throw ex

                   lcKey = loClient.R_BatchProcess(loPar, 1)
                   Dim loClock As Stopwatch = Stopwatch.StartNew()
                   While leMode Is Nothing AndAlso loClock.Elapsed.TotalSeconds < 60
                       Application.DoEvents()
                       Threading.Thread.Sleep(10)
                   End While
                   loErrors = loClient.R_GetErrorProcess(New R_UploadAndProcessKey With {.COMPANY_ID = "C01", .USER_ID = "U01", .KEY_GUID = lcKey})
               End Sub)

        Assert.Equal(eProcessResultMode.Asynchronous, leMode)
        Assert.Equal("The user was not found.", loErrors.Single().ErrDescp)
        Assert.Equal("U01", R_Query("SELECT CUSER_ID FROM GSM_DEPT_USER WHERE CDEPT_CODE = @p0", "D2").Rows.Cast(Of DataRow)().Single()(0))
    End Sub

End Class
