Imports R_FrontEnd
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.UI.Docking

''' <summary>
''' The host form: a RadDock whose first tab holds the menu, laid out as R_RunProg lays out a program (a document
''' window, a TemplateProgram, its dock and the menu form's window), so that the menu's R_RunProg buttons find this
''' dock as their R_DockMenu and open their programs as tabs beside it.
''' </summary>
Public Class MainForm
    Inherits RadForm

    Friend WithEvents dockMain As New RadDock With {.Dock = DockStyle.Fill}
    Friend ReadOnly frmMenu As New MenuForm

    Public Sub New()
        Text = "R_FrontEnd example"
        ClientSize = New Size(1000, 640)
        Controls.Add(dockMain)

        Dim loTemplate As New TemplateProgram With {.TopLevel = False, .FormBorderStyle = FormBorderStyle.None, .Dock = DockStyle.Fill}
        Dim loMenuTab As New R_DocumentWindow With {.Name = "DockWindowMenu", .Text = "Menu"}
        loMenuTab.Controls.Add(loTemplate)
        loTemplate.Show()

        Dim loMenuWindow As New R_DocumentWindow With {.Name = "DockWindowMenuForm", .Text = "Menu", .R_Form = frmMenu}
        frmMenu.TopLevel = False
        frmMenu.FormBorderStyle = FormBorderStyle.None
        frmMenu.Dock = DockStyle.Fill
        loMenuWindow.Controls.Add(frmMenu)
        frmMenu.Show()
        loTemplate.Controls.OfType(Of RadDock)().First().AddDocument(loMenuWindow)
        dockMain.AddDocument(loMenuTab)
    End Sub

    ''' <summary>
    ''' Closing a program's tab asks its screens first (R_FormBase.R_Closing: confirmation while editing, unlocking);
    ''' a screen that cancels keeps the tab.
    ''' </summary>
    Private Sub dockMain_DockWindowClosing(sender As Object, e As DockWindowCancelEventArgs) Handles dockMain.DockWindowClosing
        For Each loWindow As R_DocumentWindow In e.DockWindow.Controls.OfType(Of TemplateProgram)().
                SelectMany(Function(x) x.Controls.OfType(Of RadDock)().First().DockWindows).OfType(Of R_DocumentWindow)()
            If Not e.Cancel AndAlso loWindow.R_Form IsNot Nothing Then
                loWindow.R_Form.R_Closing(e)
            End If
        Next
    End Sub

End Class
