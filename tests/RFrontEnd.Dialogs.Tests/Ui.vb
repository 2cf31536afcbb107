Imports System.Runtime.ExceptionServices
Imports System.Threading
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The tests' WinForms thread: one STA thread with its own message loop for the whole assembly. Run executes a
''' test's body there and answers, in order, the forms the body shows (a timer on that thread finds each one
''' among the open forms). The mouse is moved and pressed through the X server's test extension, as a user would.
''' </summary>
Public NotInheritable Class Ui

    Private Shared ReadOnly _oMarshal As Control = _StartThread()
    Private Shared ReadOnly _oAnswers As New Queue(Of Tuple(Of Type, Action(Of Form)))
    Private Shared ReadOnly _oBusy As New HashSet(Of Form)
    Private Shared _oError As ExceptionDispatchInfo
    Private Shared _dProgress As Date

    Private Shared Function _StartThread() As Control
        Dim loMarshal As Control = Nothing
        Dim loReady As New ManualResetEventSlim()
        Dim loThread As New Thread(Sub()
                                       ' Mono's web client awaits on the calling thread's context; with the WinForms one, a
                                       ' service call made on this thread could wait for itself until its timeout.
                                       WindowsFormsSynchronizationContext.AutoInstall = False
                                       loMarshal = New Control()
                                       loMarshal.CreateControl()
                                       loReady.Set()
                                       Application.Run()
                                   End Sub) With {.IsBackground = True}
        loThread.SetApartmentState(ApartmentState.STA)
        loThread.Start()
        loReady.Wait()
        Return loMarshal
    End Function

#Region "Run and answer"
    ''' <summary>An answer to the next shown form of type T (its exact type).</summary>
    Public Shared Function Answer(Of T As Form)(poAction As Action(Of T)) As Tuple(Of Type, Action(Of Form))
        Return Tuple.Create(Of Type, Action(Of Form))(GetType(T), Sub(x) poAction(DirectCast(x, T)))
    End Function

    ''' <summary>
    ''' Runs poBody on the UI thread; every answer must find its form. A form nobody answers within 20 seconds is
    ''' closed and fails the test.
    ''' </summary>
    Public Shared Sub Run(poBody As Action, ParamArray paAnswers As Tuple(Of Type, Action(Of Form))())
        Dim loError As ExceptionDispatchInfo = Nothing
        _oMarshal.Invoke(New MethodInvoker(
            Sub()
                Dim loBefore As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form)())
                _oAnswers.Clear()
                Array.ForEach(paAnswers, Sub(x) _oAnswers.Enqueue(x))
                _oError = Nothing
                _dProgress = Now
                Using loTimer As New Windows.Forms.Timer With {.Interval = 50}
                    AddHandler loTimer.Tick, Sub() _Tick(loBefore)
                    loTimer.Start()
                    Try
                        poBody()
                    Catch ex As Exception
                        _Fail(ex)
                    End Try
                    loTimer.Stop()
                End Using
                If _oAnswers.Count > 0 Then _Fail(New Exception("No " & _oAnswers.Peek().Item1.Name & " was shown."))
                loError = _oError
            End Sub))
        If loError IsNot Nothing Then loError.Throw()
    End Sub

    Private Shared Sub _Fail(poException As Exception)
        If _oError Is Nothing Then _oError = ExceptionDispatchInfo.Capture(poException)
    End Sub

    Private Shared Sub _Tick(poBefore As HashSet(Of Form))
        If _oAnswers.Count > 0 Then
            Dim loNext As Tuple(Of Type, Action(Of Form)) = _oAnswers.Peek()
            Dim loForm As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(
                Function(x) x.GetType() Is loNext.Item1 AndAlso x.Visible AndAlso Not _oBusy.Contains(x))
            If loForm IsNot Nothing Then
                ' Posted, so that the timer (which does not tick again while it is in a tick) answers the dialogs this
                ' answer opens.
                _oAnswers.Dequeue()
                _oBusy.Add(loForm)
                _oMarshal.BeginInvoke(New MethodInvoker(
                    Sub()
                        Try
                            loNext.Item2.Invoke(loForm)
                        Catch ex As Exception
                            _Fail(ex)
                            _CloseNewForms(poBefore)
                        Finally
                            _oBusy.Remove(loForm)
                            _dProgress = Now
                        End Try
                    End Sub))
                Return
            End If
        End If
        If (Now - _dProgress).TotalSeconds > 20 Then
            Dim loShown As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) Not poBefore.Contains(x))
            _Fail(New TimeoutException(If(_oAnswers.Count > 0, "Waited for " & _oAnswers.Peek().Item1.Name, "Nobody answered") &
                                       If(loShown Is Nothing, "", "; shown: " & loShown.GetType().Name & " " & TextOf(loShown))))
            _oAnswers.Clear()
            _CloseNewForms(poBefore)
            _dProgress = Now
        End If
    End Sub

    Private Shared Sub _CloseNewForms(poBefore As HashSet(Of Form))
        For Each loForm As Form In Application.OpenForms.Cast(Of Form)().Reverse().Where(Function(x) Not poBefore.Contains(x)).ToList()
            If loForm.Modal Then loForm.DialogResult = DialogResult.Cancel Else loForm.Close()
        Next
    End Sub
#End Region

#Region "What a user sees and does"
    ''' <summary>The control of that name on the form (designer fields are not visible from here).</summary>
    Public Shared Function Find(Of T As Control)(poParent As Control, pcName As String) As T
        Return DirectCast(poParent.Controls.Find(pcName, True).Single(), T)
    End Function

    ''' <summary>All texts of the labels on a form (a message box's message).</summary>
    Public Shared Function TextOf(poForm As Control) As String
        Return String.Join(" ", poForm.Controls.Cast(Of Control)().SelectMany(Function(x) If(TypeOf x Is Label, {x.Text}, {TextOf(x)})).Where(Function(x) x <> ""))
    End Function

    ''' <summary>Clicks the button of a message box (a form with plain buttons) that gives peResult.</summary>
    Public Shared Sub Click(poForm As Form, peResult As DialogResult)
        _AllControls(poForm).OfType(Of Button)().First(Function(x) x.DialogResult = peResult).PerformClick()
    End Sub

    Private Shared Function _AllControls(poParent As Control) As IEnumerable(Of Control)
        Return poParent.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(_AllControls(x)))
    End Function

    ''' <summary>Lets the message loop run for piMilliseconds.</summary>
    Public Shared Sub Pump(Optional piMilliseconds As Integer = 200)
        Dim loWatch As Stopwatch = Stopwatch.StartNew()
        Do
            Application.DoEvents()
            Thread.Sleep(10)
        Loop While loWatch.ElapsedMilliseconds < piMilliseconds
    End Sub

    Private Declare Function XOpenDisplay Lib "libX11.so.6" (pcName As IntPtr) As IntPtr
    Private Declare Function XFlush Lib "libX11.so.6" (poDisplay As IntPtr) As Integer
    Private Declare Function XTestFakeMotionEvent Lib "libXtst.so.6" (poDisplay As IntPtr, piScreen As Integer, piX As Integer, piY As Integer, pnDelay As ULong) As Integer
    Private Declare Function XTestFakeButtonEvent Lib "libXtst.so.6" (poDisplay As IntPtr, piButton As UInteger, piPress As Integer, pnDelay As ULong) As Integer
    Private Shared ReadOnly _oDisplay As IntPtr = XOpenDisplay(IntPtr.Zero)

    ''' <summary>
    ''' Presses the left button at poFrom and releases it at poTo (screen points), moving in steps; poBeforeDrop runs
    ''' while the button is still down over poTo.
    ''' </summary>
    Public Shared Sub Drag(poFrom As Point, poTo As Point, Optional poBeforeDrop As Action = Nothing)
        XTestFakeMotionEvent(_oDisplay, -1, poFrom.X, poFrom.Y, 0)
        XFlush(_oDisplay)
        Pump(100)
        XTestFakeButtonEvent(_oDisplay, 1, 1, 0)
        XFlush(_oDisplay)
        Pump(100)
        For liStep As Integer = 1 To 10
            XTestFakeMotionEvent(_oDisplay, -1, poFrom.X + (poTo.X - poFrom.X) * liStep \ 10, poFrom.Y + (poTo.Y - poFrom.Y) * liStep \ 10, 0)
            XFlush(_oDisplay)
            Pump(60)
        Next
        If poBeforeDrop IsNot Nothing Then poBeforeDrop()
        XTestFakeButtonEvent(_oDisplay, 1, 0, 0)
        XFlush(_oDisplay)
        Pump(300)
    End Sub
#End Region

End Class
