''' <summary>
''' The inner form of a program tab opened by R_RunProg: it fills its R_DocumentWindow and holds the program's
''' own RadDock (RadDockTemplate), in which the program's form and its predefined sub-screens are documents.
''' </summary>
Public Class TemplateProgram
    Inherits Telerik.WinControls.UI.RadForm

    Friend WithEvents RadDockTemplate As Telerik.WinControls.UI.Docking.RadDock

    Public Sub New()
        RadDockTemplate = New Telerik.WinControls.UI.Docking.RadDock
        RadDockTemplate.Dock = DockStyle.Fill
        Me.Controls.Add(RadDockTemplate)
    End Sub

    ''' <summary>
    ''' Name of the window of the program's form that a closing detail, view or other child returned to (set by
    ''' R_FormBase when the child closes).
    ''' </summary>
    Public Property R_FormParent As String

    ''' <summary>
    ''' Closing a tab of the program closes its form first (R_FormBase.R_Closing: confirmation while editing,
    ''' unlocking, return to the owner); a form that cancels keeps its tab.
    ''' </summary>
    Private Sub RadDockTemplate_DockWindowClosing(sender As Object, e As Telerik.WinControls.UI.Docking.DockWindowCancelEventArgs) Handles RadDockTemplate.DockWindowClosing
        Dim loWindow As R_DocumentWindow = TryCast(e.DockWindow, R_DocumentWindow)
        If loWindow IsNot Nothing AndAlso loWindow.R_Form IsNot Nothing Then
            loWindow.R_Form.R_Closing(e)
        End If
    End Sub
End Class
