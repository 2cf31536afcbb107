Imports System.ComponentModel
Imports R_FrontEnd
Imports Telerik.WinControls.UI.Docking

''' <summary>A record the screens show.</summary>
<Serializable>
Public Class Customer
    Public Property CCUSTOMER_ID As String
    Public Property CNAME As String
End Class

''' <summary>
''' The smallest host of a program's screen: a window with a RadDock in which the screen sits in an
''' R_DocumentWindow with its access set (as R_RunProg does). Closing a tab runs its screen's closing, and
''' R_FormParent receives the window a returning screen came back to (both as R_RunProg's template does).
''' </summary>
Public Class HostForm
    Inherits Form

    Public ReadOnly Property R_Dock As New RadDock With {.Dock = DockStyle.Fill}
    Public Property R_FormParent As String

    Public Sub New(poScreen As R_FormBase)
        Dim loWindow As New R_DocumentWindow With {.Name = "DockWindow" & poScreen.Name, .Text = poScreen.Text, .R_Form = poScreen}
        Controls.Add(R_Dock)
        AddHandler R_Dock.DockWindowClosing, Sub(sender, e) DirectCast(e.DockWindow, R_DocumentWindow).R_Form.R_Closing(e)
        StartPosition = FormStartPosition.Manual
        Bounds = New Rectangle(0, 0, 900, 600)
        CType(poScreen, R_IFormAccess)._SetAccess("A,U,D,P,V")
        poScreen.TopLevel = False
        poScreen.FormBorderStyle = FormBorderStyle.None
        poScreen.Dock = DockStyle.Fill
        loWindow.Controls.Add(poScreen)
        poScreen.Show()
        R_Dock.AddDocument(loWindow)
    End Sub
End Class

''' <summary>A program's screen: a header conductor over one customer, a print button and an inquiry button.</summary>
Public Class CustomerScreen
    Inherits R_FormBase

    Public ReadOnly Property R_Conductor1 As New R_Conductor
    Public ReadOnly Property btnPrint As New R_Print With {.Name = "btnPrint"}
    Public ReadOnly Property btnInquiry As New R_Inquiry With {.Name = "btnInquiry", .Top = 30}
    ''' <summary>The returns from the tabs it opened: event and button.</summary>
    Public ReadOnly Property R_Returns As New List(Of String)

    Public Sub New()
        Name = "CustomerScreen"
        Text = "Customers"
        CType(R_Conductor1, ISupportInitialize).BeginInit()
        R_Conductor1.R_IsHeader = True
        R_Conductor1.R_BindingSource = New BindingSource()
        btnPrint.R_ConductorSource = R_Conductor1
        Controls.AddRange({btnPrint, btnInquiry})
        CType(R_Conductor1, ISupportInitialize).EndInit()
        AddHandler R_Conductor1.R_ServiceGetRecord, Sub(poEntity As Object, ByRef poResult As Object) poResult = New Customer With {.CCUSTOMER_ID = poEntity.CCUSTOMER_ID, .CNAME = "Acme"}
        AddHandler R_Return_From_Detail, Sub(poForm, pcButton) R_Returns.Add("Detail " & pcButton)
        AddHandler R_Return_From_Inquiry, Sub(poForm, pcButton) R_Returns.Add("Inquiry " & pcButton)
    End Sub
End Class

''' <summary>A popup of a program that picks a customer and hands it back through its R_ReturnPopUp.</summary>
Public Class PickCustomerForm
    Inherits R_FormBase

    Public ReadOnly Property R_Return As New R_ReturnPopUp With {.Top = 40}
    ''' <summary>Set by the program while the choice may not be handed back yet.</summary>
    Public Property R_Refuse As Boolean

    Public Sub New()
        R_Return.BeginInit()
        Controls.Add(R_Return)
        R_Return.EndInit()
        AddHandler R_Return.R_SetPopUpResult, Sub(ByRef poResult As Object) poResult = New Customer With {.CCUSTOMER_ID = "C2", .CNAME = "Beta"}
        AddHandler R_Return.R_ValidationPopUpResult, Sub(ByRef plCancel As Boolean, peResult As DialogResult) plCancel = R_Refuse AndAlso peResult = DialogResult.OK
    End Sub
End Class
