Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program's UI thread for the tests: one STA thread (culture en-US) with its own message loop. Run executes
''' test code on it; Input delivers mouse and drag input the way the windowing system does (through the control's
''' protected On* method); WhenReady answers a modal window or menu from a timer while it is open.
''' </summary>
Friend Module Ui
    Private ReadOnly _oInvoker As Control = _StartThread()

    Private Function _StartThread() As Control
        Dim loReady As New ManualResetEvent(False)
        Dim loInvoker As Control = Nothing
        Dim loThread As New Thread(Sub()
                                       Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
                                       Thread.CurrentThread.CurrentUICulture = Thread.CurrentThread.CurrentCulture
                                       loInvoker = New Control()
                                       Dim lnHandle = loInvoker.Handle
                                       loReady.Set()
                                       Application.Run()
                                   End Sub) With {.IsBackground = True}
        loThread.SetApartmentState(ApartmentState.STA)
        loThread.Start()
        loReady.WaitOne()
        Return loInvoker
    End Function

    ''' <summary>Runs poAction on the UI thread and rethrows what it threw.</summary>
    Public Sub Run(poAction As Action)
        Dim loError As ExceptionDispatchInfo = Nothing
        _oInvoker.Invoke(New MethodInvoker(Sub()
                                               Try
                                                   poAction()
                                               Catch ex As Exception
                                                   loError = ExceptionDispatchInfo.Capture(ex)
                                               End Try
                                           End Sub))
        If loError IsNot Nothing Then loError.Throw()
    End Sub

    ''' <summary>Shows a form of the given client size holding poControl (docked to fill) and lets it paint.</summary>
    Public Function Host(poControl As Control, pnWidth As Integer, pnHeight As Integer) As Form
        Dim loForm As New Form() With {.ClientSize = New Size(pnWidth, pnHeight), .StartPosition = FormStartPosition.Manual}
        poControl.Dock = DockStyle.Fill
        loForm.Controls.Add(poControl)
        loForm.Show()
        Pump()
        Return loForm
    End Function

    ''' <summary>Lets the message loop run for a moment (painting, layout, timers).</summary>
    Public Sub Pump(Optional pnMilliseconds As Integer = 200)
        Dim loUntil = Date.Now.AddMilliseconds(pnMilliseconds)
        Do
            Application.DoEvents()
            Thread.Sleep(10)
        Loop While Date.Now < loUntil
    End Sub

    ''' <summary>Raises a control's event through its protected On&lt;pcEvent&gt; method, as the windowing system does.</summary>
    Public Sub Input(poControl As Control, pcEvent As String, poArgs As EventArgs)
        GetType(Control).GetMethod("On" & pcEvent, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(poControl, {poArgs})
    End Sub

    Public Sub Mouse(poControl As Control, pcEvent As String, peButton As MouseButtons, pnX As Integer, pnY As Integer, Optional pnClicks As Integer = 1)
        Input(poControl, pcEvent, New MouseEventArgs(peButton, pnClicks, pnX, pnY, 0))
    End Sub

    ''' <summary>Runs poAction from a UI timer once pfReady returns True (e.g. a modal dialog has opened).</summary>
    Public Sub WhenReady(pfReady As Func(Of Boolean), poAction As Action)
        Dim loTimer As New Windows.Forms.Timer() With {.Interval = 50}
        AddHandler loTimer.Tick, Sub()
                                     If Not pfReady() Then Return
                                     loTimer.Dispose()
                                     poAction()
                                 End Sub
        loTimer.Start()
    End Sub

    ''' <summary>
    ''' Closes an open ContextMenu as a click beside it does. Under Mono the menu runs its own loop until its popup
    ''' window hides, and that window is reached only through the menu's Hide.
    ''' </summary>
    Public Sub CloseMenu(poMenu As ContextMenu)
        GetType(ContextMenu).GetMethod("Hide", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(poMenu, Nothing)
    End Sub

    ''' <summary>Answers the first visible window of type T that opens.</summary>
    Public Sub WhenOpen(Of T As Form)(poAnswer As Action(Of T))
        WhenReady(Function() Application.OpenForms.OfType(Of T)().Any(Function(f) f.Visible),
                  Sub() poAnswer(Application.OpenForms.OfType(Of T)().First(Function(f) f.Visible)))
    End Sub

    ''' <summary>The first control of type T named pcName under poRoot (any depth).</summary>
    Public Function Find(Of T As Control)(poRoot As Control, pcName As String) As T
        Return poRoot.Controls.Find(pcName, True).OfType(Of T)().First()
    End Function

    ''' <summary>Every control of type T under poRoot, in control order.</summary>
    Public Function All(Of T As Control)(poRoot As Control) As List(Of T)
        Dim loResult As New List(Of T)
        For Each loChild As Control In poRoot.Controls
            If TypeOf loChild Is T Then loResult.Add(DirectCast(loChild, T))
            loResult.AddRange(All(Of T)(loChild))
        Next
        Return loResult
    End Function
End Module
