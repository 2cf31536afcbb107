Imports System.Configuration
Imports System.Threading
Imports R_FrontEnd
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the application-server stand-in in this process (in the test assembly's folder, where its database,
''' Outbox and the exports go) and sets the session a company program sets after login.
''' </summary>
Public Class HostFixture
    Implements IDisposable

    Private ReadOnly _oHosts As List(Of ServiceModel.ServiceHost)

    Public Sub New()
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        IO.File.Delete("RFrontEnd.MailPivotDevices.Tests.db")
        _oHosts = AppServerHost.Program.R_StartServices(ConfigurationManager.AppSettings("R_DefaultServiceUrl"))
        Dim loSession As R_IGlobalVarInitiator = New R_GlobalVar
        loSession.Set_CultureUI(R_Common.eCulture.English)
        loSession.Set_CompId("RCD")
        loSession.Set_UserId("ADMIN")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _oHosts.ForEach(Sub(loHost) loHost.Close())
    End Sub
End Class

<CollectionDefinition("UI")>
Public Class UiCollection
    Implements ICollectionFixture(Of HostFixture)
End Class

''' <summary>
''' The tests' one WinForms thread (STA, with its message loop): runs a user's steps there, on a shown
''' R_FormBase host, and answers the modal dialogs they open.
''' </summary>
Public Module Ui
    Private _oLoop As Control

    ''' <summary>
    ''' Shows a host form holding poControl and runs poSteps on the UI thread. Each modal form that opens
    ''' meanwhile gets the next of paAnswers (one without an answer is closed); returns the texts each showed.
    ''' </summary>
    Public Function Run(poControl As Control, poSteps As Action, ParamArray paAnswers As Action(Of Form)()) As List(Of String)
        If _oLoop Is Nothing Then
            Dim loReady As New ManualResetEvent(False)
            Dim loThread As New Thread(Sub()
                                           _oLoop = New Control
                                           _oLoop.CreateControl()
                                           loReady.Set()
                                           Application.Run()
                                       End Sub) With {.IsBackground = True}
            loThread.SetApartmentState(ApartmentState.STA)
            loThread.Start()
            loReady.WaitOne()
        End If
        Dim loShown As New List(Of String)
        Dim loError As Exception = Nothing
        _oLoop.Invoke(Sub()
                          Dim liNext As Integer = 0
                          Dim loSeen As New HashSet(Of Form)
                          Dim loClock As Stopwatch = Stopwatch.StartNew()
                          Using loHost As New R_FormBase, loTimer As New Windows.Forms.Timer With {.Interval = 150}
                              AddHandler loTimer.Tick,
                                  Sub()
                                      For Each loForm As Form In Application.OpenForms.Cast(Of Form).ToList()
                                          If loForm.Modal AndAlso loClock.Elapsed.TotalSeconds > 60 Then
                                              loError = If(loError, New TimeoutException("A dialog stayed open: " & Texts(loForm)))
                                              loForm.Close()
                                          End If
                                          If Not loForm.Modal OrElse Not loForm.Visible OrElse Not loSeen.Add(loForm) Then Continue For
                                          loShown.Add(Texts(loForm))
                                          Dim loAnswer As Action(Of Form) = If(liNext < paAnswers.Length, paAnswers(liNext), Sub(f) f.Close())
                                          liNext += 1
                                          loForm.BeginInvoke(Sub()
                                                                 Try
                                                                     loAnswer(loForm)
                                                                 Catch ex As Exception
                                                                     loError = If(loError, ex)
                                                                     loForm.Close()
                                                                 End Try
                                                             End Sub)
                                      Next
                                  End Sub
                              If poControl IsNot Nothing Then loHost.Controls.Add(poControl)
                              loHost.Show()
                              loTimer.Start()
                              Try
                                  poSteps()
                              Catch ex As Exception
                                  loError = ex
                              End Try
                              loHost.Close()
                          End Using
                      End Sub)
        If loError IsNot Nothing Then Throw New InvalidOperationException("The steps failed: " & loError.Message & vbLf & "Shown: " & String.Join(vbLf, loShown), loError)
        Return loShown
    End Function

    ''' <summary>Pumps the UI thread's messages until the condition holds (at most 20 s).</summary>
    Public Sub WaitFor(poCondition As Func(Of Boolean))
        Dim loClock As Stopwatch = Stopwatch.StartNew()
        While Not poCondition()
            If loClock.Elapsed.TotalSeconds > 20 Then Throw New TimeoutException("The condition did not come true.")
            Application.DoEvents()
            Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>Answers a file dialog: types the file's path as its name and presses Open.</summary>
    Public Function ChooseFile(pcPath As String) As Action(Of Form)
        Return Sub(f)
                   f.Controls.OfType(Of ComboBox).Single(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = pcPath
                   f.Controls.OfType(Of Button).First(Function(c) c.Text = "Open").PerformClick()
               End Sub
    End Function

    ''' <summary>The control named pcName inside poRoot.</summary>
    Public Function Find(Of T As Control)(poRoot As Control, pcName As String) As T
        Return DirectCast(poRoot.Controls.Find(pcName, True).Single(), T)
    End Function

    ''' <summary>The texts a form shows: its caption, its controls' texts and the cells of its grids.</summary>
    Private Function Texts(poControl As Control) As String
        Dim lcText As String = poControl.Text
        Dim loGrid = TryCast(poControl, Telerik.WinControls.UI.RadGridView)
        If loGrid IsNot Nothing Then
            lcText &= String.Concat(loGrid.Rows.SelectMany(Function(r) r.Cells.Cast(Of Object)).Select(Function(c) "|" & CStr(c.Value)))
        End If
        Return lcText & String.Concat(poControl.Controls.Cast(Of Control).Select(Function(c) "|" & Texts(c)))
    End Function
End Module
