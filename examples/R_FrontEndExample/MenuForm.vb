Imports R_FrontEnd

''' <summary>
''' The menu: one R_RunProg button per program of the user's access list.
''' </summary>
Public Class MenuForm
    Inherits R_FormBase

    Friend WithEvents btnGSM00500 As New R_RunProg With {.Name = "btnGSM00500", .Text = "Departments", .Bounds = New Rectangle(20, 20, 160, 30)}

    Public Sub New()
        Name = "MenuForm"
        Text = "Menu"
        R_ShowCloseConfirmation = False
        Controls.Add(btnGSM00500)
    End Sub

    Private Sub btnGSM00500_R_Before_Open_Form(ByRef poTargetForm As R_FormBase, ByRef poParameter As Object) Handles btnGSM00500.R_Before_Open_Form
        poTargetForm = New GSM00500Form
    End Sub

End Class
