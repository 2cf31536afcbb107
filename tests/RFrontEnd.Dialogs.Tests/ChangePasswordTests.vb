Imports System.Configuration
Imports System.IO
Imports System.ServiceModel
Imports AppServerHost
Imports R_Common
Imports R_FrontEnd
Imports Telerik.WinControls.UI
Imports Xunit

''' <summary>
''' The application-server stand-in in this process on a new database: company C01's password policy with every
''' rule on (8 characters, 2 days' age, 3 passwords of history, complexity), a user whose password was never
''' changed and one who changed it today, that password being in his history. The session is tester's at C01.
''' </summary>
Public Class PolicyHost
    Implements IDisposable

    ''' <summary>
    ''' Filled by R_StartServices in New; Dispose closes each host.
    ''' </summary>
    Private ReadOnly _oHosts As List(Of ServiceHost)

    Public Sub New()
        ' The output folder becomes the working folder, so the relative database name below refers
        ' to the file beside the tests.
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        ' Deleting the file gives each fixture a new, empty database.
        File.Delete("RFrontEnd.Dialogs.Tests.db")
        ' The services are started at the configured URL before any row is inserted.
        _oHosts = Program.R_StartServices(ConfigurationManager.AppSettings("R_DefaultServiceUrl"))
        ' Policy is set per company, so the C01 row below is the one that applies.
        R_Execute("INSERT INTO R_SECURITY_POLICY_PARAMETER (CSECURITY_AND_ACCOUNT_POLICY) VALUES ('company')")
        ' Flag/value pairs: length 8, age 2 days, history 3, then complexity with letter, upper
        ' case, lower case, number, special character and no user id, all on.
        R_Execute("INSERT INTO R_SECURITY_POLICY (CCOMPANY_ID, LMINIMUM_PASSWORD_LENGTH, IMINIMUM_PASSWORD_LENGTH, LMINIMUM_PASSWORD_AGE," &
                  " IMINIMUM_PASSWORD_AGE, LENFORCE_PASSWORD_HISTORY, IENFORCE_PASSWORD_HISTORY, LCOMPLEXITY, LINCLUDE_LETTER, LINCLUDE_UPPERCASE," &
                  " LINCLUDE_LOWERCASE, LINCLUDE_NUMBER, LINCLUDE_SPECIAL_CHARACTER, LCANNOT_CONTAIN_USER_ID) VALUES ('C01', 1, 8, 1, 2, 1, 3, 1, 1, 1, 1, 1, 1, 1)")
        ' newbie has no CLAST_UPDATE_PASSWORD, so his password counts as due and signing in opens
        ' the change-password form.
        R_Execute("INSERT INTO R_USER_LOGIN (CCOMPANY_ID, CUSER_ID, CPASSWORD) VALUES ('C01', 'newbie', @p0)", R_Utility.HashPassword("Start#123", "newbie"))
        ' tester last changed his password today, so under the 2-day minimum age every change he
        ' tries is refused for age.
        R_Execute("INSERT INTO R_USER_LOGIN (CCOMPANY_ID, CUSER_ID, CPASSWORD, CLAST_UPDATE_PASSWORD) VALUES ('C01', 'tester', @p0, @p1)",
                  R_Utility.HashPassword("Old#Pass1", "tester"), Today.ToString("yyyyMMdd"))
        ' tester's current password is also in his history, so reusing it trips the history rule.
        R_Execute("INSERT INTO R_PASSWORD_HISTORY (CCOMPANY_ID, CUSER_ID, CPASSWORD, DCREATE_DATE) VALUES ('C01', 'tester', @p0, GETDATE())",
                  R_Utility.HashPassword("Old#Pass1", "tester"))
        ' The session is C01/tester, which is the user the form works on when opened from a menu.
        Dim loSession As R_IGlobalVarInitiator = New R_GlobalVar
        loSession.Set_CompId("C01")
        loSession.Set_UserId("tester")
        ' The host answers its first request slowly under Mono (some 17 s); it is made here, off the UI thread.
        R_SecurityPolicyClient.R_GetSecurityPolicyParameter()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _oHosts.ForEach(Sub(x) x.Close())
    End Sub
End Class

Public Class ChangePasswordTests
    Implements IClassFixture(Of PolicyHost)

    ''' <summary>
    ''' Fills the form's three boxes, found by control name, then clicks OK.
    ''' </summary>
    Private Shared Sub _Type(poForm As R_ChangePasswordForm, pcOld As String, pcNew As String, pcRepeat As String)
        Ui.Find(Of Control)(poForm, "txtOld").Text = pcOld
        Ui.Find(Of Control)(poForm, "txtNew").Text = pcNew
        Ui.Find(Of Control)(poForm, "txtRepeat").Text = pcRepeat
        Ui.Find(Of RadButton)(poForm, "btnOK").PerformClick()
    End Sub

    Private Shared Function _SignIn(pcPassword As String) As Boolean
        ' Fetches the policy parameters anew and signs in newbie at C01; the result says whether
        ' sign-in succeeded.
        Return R_SecurityPolicyClient.R_SecurityPolicyLogin(R_SecurityPolicyClient.R_GetSecurityPolicyParameter(), "C01", "newbie", pcPassword)
    End Function

    <Fact>
    Public Sub SignInWithDuePassword_ChangesItThroughTheForm()
        Dim llSignedIn As Boolean
        Dim lcMessage As String = Nothing

        ' Answers are taken in order. The change-password form opened by the due password gets a
        ' new password typed twice and an empty old one; then the message box's text is kept and
        ' OK is clicked.
        Ui.Run(Sub() llSignedIn = _SignIn("Start#123"),
               Ui.Answer(Of R_ChangePasswordForm)(Sub(x) _Type(x, "", "Fresh#Pass9", "Fresh#Pass9")),
               Ui.Answer(Of RadForm)(Sub(x)
                                         lcMessage = Ui.TextOf(x)
                                         Ui.Click(x, DialogResult.OK)
                                     End Sub))

        Assert.True(llSignedIn)
        ' The expected text is the ChangePassSuccess resource message.
        Assert.Equal(R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), "ChangePassSuccess", Nothing, "R_FrontEnd_msgrsc"), lcMessage)
        Dim loUser As DataRow = R_Query("SELECT CPASSWORD, CLAST_UPDATE_PASSWORD FROM R_USER_LOGIN WHERE CUSER_ID = 'newbie'").Rows(0)
        ' The stored hash must be the new password's, salted with the user id as the seed was.
        Assert.Equal(R_Utility.HashPassword("Fresh#Pass9", "newbie"), loUser(0))
        ' The update date is today's, so newbie's password is no longer due.
        Assert.Equal(Today.ToString("yyyyMMdd"), loUser(1))
        ' No answer is given here, so the sign-in must go through without any form.
        Ui.Run(Sub() llSignedIn = _SignIn("Fresh#Pass9"))
        Assert.True(llSignedIn)
    End Sub

    ''' <summary>
    ''' Opened from a program's menu for the session's user (old password asked). Field errors come first; the
    ''' policy is checked once they are gone, and tester's change of today breaks the minimum age each time.
    ''' </summary>
    <Fact>
    Public Sub EachBrokenRule_IsRefusedWithItsError()
        ' Each item is old, new, repeat and the expected error numbers in grid order, in lower
        ' case. efc029 appears in every row past the field checks because tester changed his
        ' password today. The last two rows differ only in the case of the user id and give the
        ' same errors.
        Dim laAttempts = {("", "", "", "efc024 efc025 efc026"),
                          ("Old#Pass1", "Abcdef#1", "Abcdef#2", "efc027"),
                          ("Old#Pass1", "ab1", "ab1", "efc028 efc029 efc032 efc035"),
                          ("Old#Pass1", "12345678", "12345678", "efc029 efc031 efc032 efc033 efc035"),
                          ("Old#Pass1", "Abcdefg#", "Abcdefg#", "efc029 efc034"),
                          ("Old#Pass1", "Old#Pass1", "Old#Pass1", "efc029 efc030"),
                          ("Old#Pass1", "tester#A1", "tester#A1", "efc029 efc036"),
                          ("Old#Pass1", "TESTER#a1", "TESTER#a1", "efc029 efc036")}
        Dim loShown As New List(Of String)
        ' Answers come in pairs: fill the form, then read and close the error form. A refused form
        ' stays open for the next pair.
        Dim loAnswers As New List(Of Tuple(Of Type, Action(Of Form)))

        For Each loAttempt In laAttempts
            loAnswers.Add(Ui.Answer(Of R_ChangePasswordForm)(Sub(x) _Type(x, loAttempt.Item1, loAttempt.Item2, loAttempt.Item3)))
            loAnswers.Add(Ui.Answer(Of R_ErrorForm)(Sub(x)
                                                        ' The numbers of all rows, lower-cased and joined by
                                                        ' spaces, e.g. "efc024 efc025 efc026".
                                                        loShown.Add(String.Join(" ", Ui.Find(Of RadGridView)(x, "rgvError").Rows.Select(Function(r) CStr(r.Cells("ErrNo").Value).ToLower())))
                                                        x.Close()
                                                    End Sub))
        Next
        ' After the last attempt, Cancel closes the form so ShowDialog returns.
        loAnswers.Add(Ui.Answer(Of R_ChangePasswordForm)(Sub(x) Ui.Find(Of RadButton)(x, "btnCancel").PerformClick()))

        Ui.Run(Sub()
                   Dim loForm As New R_ChangePasswordForm
                   CType(loForm, R_IFormBase)._InitFromMaster(New R_GlobalVar, R_eFormModel.Detail, Nothing)
                   loForm.ShowDialog()
               End Sub, loAnswers.ToArray())

        ' There is one error string per attempt, in the same order.
        Assert.Equal(laAttempts.Select(Function(x) x.Item4), loShown)
        ' After every refusal, tester's stored password is still the old one.
        Assert.Equal(R_Utility.HashPassword("Old#Pass1", "tester"), R_Query("SELECT CPASSWORD FROM R_USER_LOGIN WHERE CUSER_ID = 'tester'").Rows(0)(0))
    End Sub

    ''' <summary>A wrong password on an account whose password is due signs nobody in and opens no change-password form.</summary>
    <Fact>
    Public Sub WrongPasswordOnDuePassword_OpensNoChangeForm()
        ' Starts True so the assert proves the sign-in returned False.
        Dim llSignedIn As Boolean = True
        ' due2, like newbie, has no update date, so his password is due.
        R_Execute("INSERT INTO R_USER_LOGIN (CCOMPANY_ID, CUSER_ID, CPASSWORD) VALUES ('C01', 'due2', @p0)", R_Utility.HashPassword("Start#123", "due2"))

        ' No answers are queued, so no dialog is expected to open.
        Ui.Run(Sub() llSignedIn = R_SecurityPolicyClient.R_SecurityPolicyLogin(R_SecurityPolicyClient.R_GetSecurityPolicyParameter(), "C01", "due2", "Wrong#123"))

        Assert.False(llSignedIn)
    End Sub

End Class
