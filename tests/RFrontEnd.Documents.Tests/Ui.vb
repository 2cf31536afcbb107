Imports System.Threading
Imports R_FrontEnd
Imports Telerik.WinControls.UI

''' <summary>
''' The tests' one WinForms thread (STA, with its own message loop): screens are made and driven on it only. While an
''' action runs there, each modal form that opens is answered as a user would (its accept button, else closed) and
''' what it showed is recorded.
''' </summary>
Friend Module Ui

    Friend ReadOnly TemporaryPath As String = IO.Path.Combine(IO.Path.GetTempPath(), "RFrontEnd.Documents.Tests")
    Private ReadOnly _oLoop As Control = _StartLoop()

    Private Function _StartLoop() As Control
        Dim loReady As New ManualResetEventSlim
        Dim loLoop As Control = Nothing
        Dim loThread As New Thread(Sub()
                                       loLoop = New Control
                                       loLoop.CreateControl()
                                       loReady.Set()
                                       Application.Run()
                                   End Sub) With {.IsBackground = True}
        loThread.SetApartmentState(ApartmentState.STA)
        loThread.Start()
        loReady.Wait()
        ' Session settings a program makes at its start.
        CType(New R_GlobalVar, R_IGlobalVarInitiator).Set_TemporaryPath(TemporaryPath)
        Return loLoop
    End Function

    Friend Function Invoke(Of T)(poFunc As Func(Of T)) As T
        Return DirectCast(_oLoop.Invoke(poFunc), T)
    End Function

    Friend Sub Invoke(poAction As Action)
        _oLoop.Invoke(poAction)
    End Sub

    ''' <summary>
    ''' Puts poControl on a shown host screen, runs poAction on it and closes the screen; returns what the modal
    ''' forms that opened meanwhile showed, one line each (form type: texts).
    ''' </summary>
    Friend Function OnScreen(Of T As Control)(poControl As Func(Of T), poAction As Action(Of T)) As List(Of String)
        Return Invoke(Function()
                          Dim loShown As New List(Of String)
                          Dim loSeen As New HashSet(Of Form)
                          Using loHost As New R_FormBase, loTimer As New Windows.Forms.Timer With {.Interval = 50}
                              Dim loControl As T = poControl()
                              loHost.Controls.Add(loControl)
                              loHost.Show()
                              AddHandler loTimer.Tick,
                                  Sub()
                                      For Each loForm As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal AndAlso f.Visible AndAlso loSeen.Add(f)).ToList
                                          loShown.Add(loForm.GetType.Name & ": " & Texts(loForm))
                                          If loForm.AcceptButton IsNot Nothing Then loForm.AcceptButton.PerformClick() Else loForm.Close()
                                      Next
                                  End Sub
                              loTimer.Start()
                              poAction(loControl)
                              loTimer.Stop()
                          End Using
                          Return loShown
                      End Function)
    End Function

    ''' <summary>
    ''' The texts a form shows: its controls' texts, and the errors listed in the error form's grid.
    ''' </summary>
    Friend Function Texts(poForm As Control) As String
        Dim loTexts As New List(Of String)
        Dim loControls As New Queue(Of Control)(poForm.Controls.Cast(Of Control))
        While loControls.Count > 0
            Dim loControl As Control = loControls.Dequeue
            If Not String.IsNullOrEmpty(loControl.Text) Then loTexts.Add(loControl.Text)
            Dim loErrors = TryCast(TryCast(TryCast(loControl, RadGridView)?.MasterTemplate.DataSource, BindingSource)?.DataSource, IEnumerable(Of R_Common.R_Error))
            If loErrors IsNot Nothing Then loTexts.AddRange(loErrors.Select(Function(x) x.ErrDescp))
            For Each loChild As Control In loControl.Controls
                loControls.Enqueue(loChild)
            Next
        End While
        Return String.Join(" | ", loTexts)
    End Function

    ''' <summary>
    ''' The records the screens under test report or merge.
    ''' </summary>
    Friend Function Departments() As List(Of DepartmentDTO)
        Return New List(Of DepartmentDTO) From {New DepartmentDTO With {.CDEPT_CODE = "FIN", .CDEPT_NAME = "Finance"},
                                                New DepartmentDTO With {.CDEPT_CODE = "HRD", .CDEPT_NAME = "Human Resources"}}
    End Function

End Module

Public Class DepartmentDTO
    Public Property CDEPT_CODE As String
    Public Property CDEPT_NAME As String
End Class
