Imports System.IO
Imports System.Threading
Imports R_BackEnd
Imports R_Common
Imports R_FrontEnd
Imports R_FrontEndExample
Imports Telerik.WinControls.UI
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The example program on its own UI thread, started once per run on a new database (Program.R_Start, then the
''' host form). Tests run their steps on that thread (Ui); the modal dialogs a step opens are answered there by a
''' timer, which records what they showed (Shown) and answers message boxes as Agree says: with their Yes or OK
''' button, else with Escape where the box has a Cancel button, else with its No button.
''' </summary>
Public Module ExampleUi

    Private _oMain As MainForm
    Private _oTimer As Windows.Forms.Timer
    ''' <summary>
    ''' What the dialogs of the last step showed: "ErrNo ErrDescp" per error of an R_ErrorForm, a message box's text
    ''' and "Hidden: " and the text of each of its buttons that lies outside the box or over the text.
    ''' </summary>
    Public ReadOnly Shown As New List(Of String)
    ''' <summary>The button a message box gets: Yes or OK, else No or Cancel (set again by OpenDepartments).</summary>
    Public Agree As Boolean = True
    ''' <summary>Run once on the next other modal form (a look-up).</summary>
    Public OnDialog As Action(Of Form)

    Public ReadOnly Property Main As MainForm
        Get
            If _oMain Is Nothing Then
                Dim loReady As New ManualResetEvent(False)
                Dim loThread As New Thread(
                    Sub()
                        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
                        File.Delete("RFrontEnd.Example.Tests.db")
                        Program.R_Start()
                        _oMain = New MainForm
                        _oTimer = New Windows.Forms.Timer With {.Interval = 100, .Enabled = True}
                        AddHandler _oTimer.Tick, AddressOf AnswerDialogs
                        _oMain.Show()
                        loReady.Set()
                        Application.Run()
                    End Sub)
                loThread.SetApartmentState(ApartmentState.STA)
                loThread.IsBackground = True
                loThread.Start()
                loReady.WaitOne()
            End If
            Return _oMain
        End Get
    End Property

    Public Function Ui(Of T)(ByVal poStep As Func(Of T)) As T
        Shown.Clear()
        Dim loResult As IAsyncResult = Main.BeginInvoke(poStep)
        If Not loResult.AsyncWaitHandle.WaitOne(100000) Then
            Throw New TimeoutException("The step did not end.")
        End If
        Return CType(Main.EndInvoke(loResult), T)
    End Function

    Public Sub Ui(ByVal poStep As Action)
        Ui(Function()
               poStep()
               Return True
           End Function)
    End Sub

    ''' <summary>Waits (outside the UI thread) until the condition, checked on the UI thread, holds.</summary>
    Public Sub WaitFor(ByVal poCondition As Func(Of Boolean))
        For liTry As Integer = 1 To 300
            If Ui(poCondition) Then Return
            Thread.Sleep(100)
        Next
        Throw New TimeoutException("The condition was not met.")
    End Sub

    ''' <summary>The first control of type T below poParent (depth first).</summary>
    Public Function Find(Of T As Control)(ByVal poParent As Control) As T
        For Each loChild As Control In poParent.Controls
            Dim loFound As T = If(TypeOf loChild Is T, DirectCast(loChild, T), Find(Of T)(loChild))
            If loFound IsNot Nothing Then Return loFound
        Next
        Return Nothing
    End Function

    ''' <summary>Clicks the menu's Departments button (after the menu's tab, to see it).</summary>
    Public Sub ClickMenu()
        Main.dockMain.ActiveWindow = Main.dockMain.DockWindows("DockWindowMenu")
        Main.frmMenu.btnGSM00500.PerformClick()
    End Sub

    ''' <summary>Opens the departments program from the menu (again).</summary>
    Public Function OpenDepartments() As GSM00500Form
        Agree = True
        Return Ui(Function()
                      ClickMenu()
                      Return Find(Of GSM00500Form)(Main.dockMain)
                  End Function)
    End Function

    ''' <summary>A double-click on the first cell of the row whose pcField is pcValue (its first click selects the row).</summary>
    Public Sub DoubleClickRow(ByVal poGrid As RadGridView, ByVal pcValue As String, Optional ByVal pcField As String = "cDeptCode")
        Dim loRow As GridViewRowInfo = poGrid.Rows.First(Function(x) CStr(x.Cells(pcField).Value) = pcValue)
        poGrid.CurrentRow = loRow
        Dim loCell As GridDataCellElement = poGrid.TableElement.GetRowElement(loRow).Children.OfType(Of GridDataCellElement)().First()
        GetType(Control).GetMethod("OnMouseDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(poGrid, {New MouseEventArgs(MouseButtons.Left, 2, loCell.Bounds.X + 2, loCell.Bounds.Y + 2, 0)})
    End Sub

    ''' <summary>Rows of a fixed query on the example's database.</summary>
    Public Function Query(Of T)(ByVal pcQuery As String) As List(Of T)
        Dim loDb As New R_Db
        Using loConn As Common.DbConnection = loDb.GetConnection()
            Return loDb.SqlExecObjectQuery(Of T)(pcQuery, loConn, False)
        End Using
    End Function

    Private Declare Function XOpenDisplay Lib "libX11.so.6" (pcName As IntPtr) As IntPtr
    Private Declare Function XFlush Lib "libX11.so.6" (poDisplay As IntPtr) As Integer
    Private Declare Function XTestFakeMotionEvent Lib "libXtst.so.6" (poDisplay As IntPtr, piScreen As Integer, piX As Integer, piY As Integer, pnDelay As ULong) As Integer
    Private Declare Function XTestFakeButtonEvent Lib "libXtst.so.6" (poDisplay As IntPtr, piButton As UInteger, piPress As Integer, pnDelay As ULong) As Integer
    Private ReadOnly _oDisplay As IntPtr = XOpenDisplay(IntPtr.Zero)

    ''' <summary>Right-clicks the tab of poWindow with the pointer, as a user does, and chooses Close in the menu it opens.</summary>
    Public Sub CloseByTabMenu(ByVal poWindow As Telerik.WinControls.UI.Docking.DockWindow)
        Dim loTabs As TabControl = Ui(Function() Find(Of TabControl)(poWindow.TabStrip))
        Dim loPoint As Point = Ui(Function()
                                      Dim loTab As Rectangle = loTabs.GetTabRect(loTabs.TabPages.Cast(Of TabPage)().ToList().FindIndex(Function(x) x.Tag Is poWindow))
                                      Return loTabs.PointToScreen(New Point(loTab.X + loTab.Width \ 2, loTab.Y + loTab.Height \ 2))
                                  End Function)
        XTestFakeMotionEvent(_oDisplay, -1, loPoint.X, loPoint.Y, 0)
        XTestFakeButtonEvent(_oDisplay, 3, 1, 0)
        XTestFakeButtonEvent(_oDisplay, 3, 0, 0)
        XFlush(_oDisplay)
        WaitFor(Function() loTabs.ContextMenuStrip.Visible)
        Ui(Sub() loTabs.ContextMenuStrip.Items.Cast(Of ToolStripItem)().Single(Function(x) x.Text = "Close").PerformClick())
    End Sub

    Private Sub AnswerDialogs(sender As Object, e As EventArgs)
        For Each loForm As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
            If TypeOf loForm Is R_ErrorForm Then
                Shown.AddRange(CType(DirectCast(loForm, R_FormBase).R_FormParameter, List(Of R_Error)).Select(Function(x) x.ErrNo & " " & x.ErrDescp))
                loForm.Close()
            ElseIf loForm.Controls.OfType(Of Label)().Any() Then
                Dim loText As Label = loForm.Controls.OfType(Of Label)().First()
                Dim loButtons As List(Of Button) = Find(Of FlowLayoutPanel)(loForm).Controls.OfType(Of Button)().ToList()
                Shown.Add(loText.Text)
                For Each loButton As Button In loButtons
                    Dim loBounds As Rectangle = loForm.RectangleToClient(loButton.RectangleToScreen(loButton.ClientRectangle))
                    If Not loForm.ClientRectangle.Contains(loBounds) OrElse loBounds.IntersectsWith(loText.Bounds) Then Shown.Add("Hidden: " & loButton.Text)
                Next
                If Not Agree AndAlso loButtons.Any(Function(x) x.DialogResult = DialogResult.Cancel) Then
                    Dim loEscape As Message = Message.Create(loForm.Handle, &H100, New IntPtr(Keys.Escape), IntPtr.Zero)
                    loForm.PreProcessMessage(loEscape)
                Else
                    loButtons.First(Function(x) (x.DialogResult = DialogResult.Yes OrElse x.DialogResult = DialogResult.OK) = Agree).PerformClick()
                End If
            ElseIf OnDialog IsNot Nothing Then
                Dim loStep As Action(Of Form) = OnDialog
                OnDialog = Nothing
                loStep(loForm)
            End If
        Next
    End Sub

End Module

''' <summary>After the last test: the example's forms disposed on its UI thread, which then ends.</summary>
Public Class ExampleShutdown
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        Ui(Sub()
               Main.Dispose()
               Application.ExitThread()
           End Sub)
    End Sub
End Class

<CollectionDefinition("Example")>
Public Class ExampleCollection
    Implements ICollectionFixture(Of ExampleShutdown)
End Class
