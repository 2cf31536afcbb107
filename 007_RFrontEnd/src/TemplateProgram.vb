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
End Class
