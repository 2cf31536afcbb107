' Defines a button that opens another form, in view access, as a tab of the RadDock that hosts the
' current form. On click, R_Before_Open_Form supplies the target form and a parameter. A tab named
' after the form is reused if it exists; otherwise the form is embedded in a new document window,
' added to the dock and initialised in View model. The calling form is then disabled.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports Telerik.WinControls.UI.Docking
Imports System.Drawing

<LicenseProvider(GetType(R_LicenseProvider))> _
<ToolboxBitmap(GetType(Telerik.WinControls.UI.RadButton))> _
Partial Public Class R_View
    Inherits R_RadButton
    ''' <summary>
    ''' The handler must assign poTargetForm; leaving it Nothing makes the click do nothing.
    ''' </summary>
    Public Delegate Sub R_Before_Open_FormEventHandler(ByRef poTargetForm As R_FormBase, ByRef poParameter As Object)
    Public Event R_Before_Open_Form As R_Before_Open_FormEventHandler
    Public Delegate Sub R_Access_View_FormEventHandler(ByRef pcViewAccess As String)
    <Obsolete("Not used again!")>
    Public Event R_Access_View_Form As R_Access_View_FormEventHandler
    ''' <summary>
    ''' Stored through R_Run_As_Modal but never read by the click handler.
    ''' </summary>
    Private _RunAsModal As Boolean = True
    Private _cTitle As String
    Private _EnableOnInquiry As Boolean = True

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()

        If (container IsNot Nothing) Then
            container.Add(Me)
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    <Browsable(False)>
    <DefaultValue(True)>
    <Description("Set this to true if you want to open form as modal")>
    <Category("Sollania FrontEnd Library")>
    <Obsolete("Not used")>
    Public Property R_Run_As_Modal() As Boolean
        Get
            Return _RunAsModal
        End Get
        Set(ByVal value As Boolean)
            _RunAsModal = value
        End Set
    End Property


    <Browsable(True)>
    <Description("Set title form")>
    <Category("Sollania FrontEnd Library")>
    Public Property R_Title As String
        Get
            Return _cTitle
        End Get
        Set(ByVal value As String)
            _cTitle = value
        End Set
    End Property


    <Browsable(True)>
    <DefaultValue(True)>
    <Category("Sollania FrontEnd Library")>
    Public Shadows Property R_EnableOnInquiry As Boolean
        Get
            Return _EnableOnInquiry
        End Get
        Set(ByVal value As Boolean)
            _EnableOnInquiry = value
            ' Kept locally and forwarded to the base class so both stay in step.
            MyBase.R_EnableOnInquiry = value
        End Set
    End Property


    Private Sub R_View_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Click
        Dim loFormTarget As R_FormBase = Nothing
        Dim loParameter As Object = Nothing
        ' Passed to the target's _SetAccess as its access code.
        Dim lcAccess As String = "V"

        RaiseEvent R_Before_Open_Form(loFormTarget, loParameter)

        If loFormTarget Is Nothing Then Return
        DirectCast(loFormTarget, R_IFormAccess)._SetAccess(lcAccess)

        Dim lctitle As String = loFormTarget.Text.ToString.Trim
        Dim lcNameOfForm As String = loFormTarget.Name.ToString.Trim
        Dim loDocument As R_DocumentWindow = Nothing

        ' Requires the host form to sit exactly four parent levels below the RadDock; otherwise
        ' the cast or a Nothing parent fails.
        Dim loRadDock As RadDock = DirectCast(Me.FindForm.Parent.Parent.Parent.Parent, RadDock)
        Try
            ' Example: form name "frmItem" gives key "DockWindowfrmItemView"; when that tab
            ' exists, the newly supplied form is not added or shown.
            loDocument = DirectCast(loRadDock.DockWindows("DockWindow" & lcNameOfForm.Trim & "View"), R_DocumentWindow)
        Catch ex As KeyNotFoundException
            loDocument = New R_DocumentWindow
            loDocument.Name = "DockWindow" & lcNameOfForm.Trim & "View"
            loDocument.Text = lctitle
            loDocument.R_Form = loFormTarget
            loDocument.CloseAction = DockWindowCloseAction.Close
            ' The index is the dock window count before this document is added.
            loDocument.R_DocumentIndex = loRadDock.DockWindows.Count

            ' Embeds the form inside the tab: owned by the caller, borderless, not top level,
            ' filling the window.
            loFormTarget.Owner = Me.FindForm
            loFormTarget.FormBorderStyle = Windows.Forms.FormBorderStyle.None
            loFormTarget.TopLevel = False
            loFormTarget.Dock = DockStyle.Fill
            loDocument.Controls.Add(loFormTarget)

            ' A set R_Title replaces the form's own text as the tab caption.
            If String.IsNullOrEmpty(_cTitle) = False Then
                loDocument.Text = _cTitle
            End If
            loFormTarget.Show()
            loRadDock.AddDocument(loDocument)
            ' Initialised after being docked, in View model, with this button as the caller.
            DirectCast(loFormTarget, R_IFormBase)._InitFromMaster(loParameter, R_eFormModel.View, Me, Nothing)
            loDocument.TabStrip.TabIndex = 0
        Finally
            ' Activates either the existing tab or the newly created one.
            If Not loDocument Is Nothing Then
                loRadDock.ActiveWindow = loDocument
            End If
        End Try

        loRadDock = Nothing
        ' The calling form stays disabled after the view opens.
        Me.FindForm.Enabled = False
    End Sub

End Class
