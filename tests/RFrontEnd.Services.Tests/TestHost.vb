Imports System.Configuration
Imports System.Data.Common
Imports System.IO
Imports System.ServiceModel
Imports System.Threading
Imports AppServerHost
Imports R_Common
Imports R_FrontEnd
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the application server stand-in in this process on a database made anew from db/: company C01's lockout
''' policy (3 failed sign-ins, 30 minutes) with user LCK1 (password "right1", changed today), users U01 and U02,
''' and U01 the one member of department P01 / D2. The session is U01's at C01, as a program sets it.
''' </summary>
Public Class HostFixture
    Implements IDisposable

    Private ReadOnly _oHosts As List(Of ServiceHost)

    Public Sub New()
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        Dim loBuilder As New DbConnectionStringBuilder() With {.ConnectionString = ConfigurationManager.ConnectionStrings("R_DefaultConnectionString").ConnectionString}
        File.Delete(CStr(loBuilder("Data Source")))

        R_Execute("INSERT INTO R_SECURITY_POLICY_PARAMETER (CSECURITY_AND_ACCOUNT_POLICY) VALUES (@p0)", "company")
        R_Execute("INSERT INTO R_SECURITY_POLICY (CCOMPANY_ID, LACCOUNT_LOCKOUT_THRESHOLD, IACCOUNT_LOCKOUT_THRESHOLD, LACCOUNT_LOCKOUT_DURATION," &
                  " IACCOUNT_LOCKOUT_DURATION) VALUES (@p0, 1, 3, 1, 30)", "C01")
        R_Execute("INSERT INTO R_USER_LOGIN (CCOMPANY_ID, CUSER_ID, CPASSWORD, CLAST_UPDATE_PASSWORD) VALUES (@p0, @p1, @p2, @p3)",
                  "C01", "LCK1", R_Utility.HashPassword("right1", "LCK1"), Today.ToString("yyyyMMdd"))
        For Each lcUserId As String In {"U01", "U02"}
            R_Execute("INSERT INTO SAM_USER (CUSER_ID, CUSER_NAME) VALUES (@p0, @p0)", lcUserId)
        Next
        R_Execute("INSERT INTO GSM_DEPT_USER (CPROPERTY_ID, CDEPT_CODE, CUSER_ID) VALUES (@p0, @p1, @p2)", "P01", "D2", "U01")
        _oHosts = Program.R_StartServices(R_GlobalVar.R_GetServiceUrl())
        CType(New R_GlobalVar, R_IGlobalVarInitiator).Set_CompId("C01")
        SetUser("U01")
    End Sub

    ''' <summary>The session's user, as the login sets it.</summary>
    Public Shared Sub SetUser(ByVal pcUserId As String)
        CType(New R_GlobalVar, R_IGlobalVarInitiator).Set_UserId(pcUserId)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _oHosts.ForEach(Sub(loHost) loHost.Close())
    End Sub
End Class

''' <summary>
''' Runs front-end code on one STA thread with a message loop for all tests, as a program's UI thread (WinForms under
''' Mono marshals to the first such thread only), and answers the forms it opens.
''' </summary>
Public Module Ui

    Private ReadOnly _oLoop As Control = _StartLoop()

    Private Function _StartLoop() As Control
        Dim loReady As New ManualResetEventSlim
        Dim loLoop As Control = Nothing
        Dim loThread As New Thread(Sub()
                                       loLoop = New Control()
                                       loLoop.CreateControl()
                                       loReady.Set()
                                       Application.Run()
                                   End Sub) With {.IsBackground = True}
        loThread.SetApartmentState(ApartmentState.STA)
        loThread.Start()
        loReady.Wait()
        Return loLoop
    End Function

    ''' <summary>
    ''' Runs poAction on the UI thread; each modal form that opens meanwhile goes once to poAnswer, posted after the
    ''' timer tick that found it (so a dialog the answer opens is found as well). Rethrows what the action or an
    ''' answer threw; without poAnswer a form that opens is an error.
    ''' </summary>
    Public Sub Run(ByVal poAction As Action, Optional ByVal poAnswer As Action(Of Form) = Nothing)
        Dim loErrors As New List(Of Exception)
        Dim loDone As New ManualResetEventSlim
        poAnswer = If(poAnswer, Sub(loForm) Throw New InvalidOperationException("Unexpected " & loForm.GetType().Name & ": " & Says(loForm)))
        _oLoop.BeginInvoke(
            Sub()
                Dim loSeen As New HashSet(Of Form)
                Using loTimer As New Windows.Forms.Timer With {.Interval = 100}
                    AddHandler loTimer.Tick,
                        Sub()
                            For Each loForm As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible AndAlso x.Modal AndAlso loSeen.Add(x)).ToList()
                                loForm.BeginInvoke(Sub()
                                                       Try
                                                           poAnswer(loForm)
                                                       Catch ex As Exception
                                                           loErrors.Add(ex)
                                                           loForm.Close()
                                                       End Try
                                                   End Sub)
                            Next
                        End Sub
                    loTimer.Start()
                    Try
                        poAction()
                    Catch ex As Exception
                        loErrors.Add(ex)
                    End Try
                End Using
                loDone.Set()
            End Sub)
        Assert.True(loDone.Wait(120000), "The UI thread did not finish.")
        If loErrors.Count > 0 Then
            Throw New AggregateException(loErrors)
        End If
    End Sub

    ''' <summary>The control of the form by its name.</summary>
    Public Function Find(ByVal poForm As Form, ByVal pcName As String) As Control
        Return poForm.Controls.Find(pcName, True).Single()
    End Function

    ''' <summary>What the form says: the errors an error form lists (number and text), else its labels' texts.</summary>
    Public Function Says(ByVal poForm As Form) As String
        If TypeOf poForm Is R_ErrorForm Then
            Return String.Join(" ", CType(CType(poForm, R_ErrorForm).R_FormParameter, List(Of R_Error)).Select(Function(x) x.ErrNo & " " & x.ErrDescp))
        End If
        Return String.Join(" ", _All(poForm).OfType(Of Label)().Select(Function(x) x.Text))
    End Function

    Private Function _All(ByVal poParent As Control) As IEnumerable(Of Control)
        Return poParent.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(_All(x)))
    End Function

End Module
