' Implements a Print button that asks a handler for a form and a parameter, then opens that form
' as a tabbed document in the enclosing RadDock. It also disables the calling form. Option Compare
' Text makes string comparisons in this file case-insensitive. On click, an existing dock window
' with the same title is reused and activated. Otherwise a new R_DocumentWindow hosts the form,
' which is initialized as a Detail with this button as its master. NotifyStatus keeps the button
' disabled during init, add and edit. In the other listed states it is enabled only when there is
' data and access.
Option Compare Text

Imports Telerik.WinControls.UI

<ToolboxBitmap(GetType(RadButton))>
Public Class R_Print
    Inherits R_UpdSavBase

    Public Event R_Before_Open_Form(ByRef poTargetForm As R_FormBase, ByRef poParameter As Object)

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()

        If (container IsNot Nothing) Then
            container.Add(Me)
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    Private Sub R_Print_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        ' The default caption and the "Print" menu resource id are set first; at run time the
        ' caption is then replaced by the language-based menu text.
        Me.Text = "&Print"
        _ResourceIdMenu = "Print"
        If Me.DesignMode = False Then
            If String.IsNullOrEmpty(Me.Text) = False Then
                R_RadControlExt.setTextLanguageBasedMenu(Me, Me)
            End If
        End If
    End Sub

    Protected Overrides Sub R_CRUD_Click(sender As Object, e As EventArgs)
        ' A conductor from the base class is required; without one only a warning is shown.
        If _Conductor Is Nothing = False Then
            Dim loFormTarget As R_FormBase = Nothing
            Dim loParameter As Object = Nothing
            ' The handler fills both values ByRef; if it leaves the form as Nothing, the click
            ' does nothing more.
            RaiseEvent R_Before_Open_Form(loFormTarget, loParameter)

            If loFormTarget Is Nothing = False Then
                Dim lctitle As String = loFormTarget.Text.ToString().Trim()
                Dim loDoc As R_DocumentWindow = Nothing
                ' This relies on the RadDock being exactly four parent levels above the calling
                ' form; DirectCast throws if that hierarchy differs.
                Dim loRadDock As Telerik.WinControls.UI.Docking.RadDock = DirectCast(FindForm().Parent.Parent.Parent.Parent, Telerik.WinControls.UI.Docking.RadDock)
                Try
                    ' The window is keyed by "DockWindow" plus the trimmed title, so forms with
                    ' equal titles share one tab. If the window already exists it is reused, and
                    ' the new form instance is disposed without being shown or initialized.
                    loDoc = loRadDock.DockWindows("DockWindow" + lctitle.Trim())
                    If Not loDoc.Controls.Contains(loFormTarget) Then
                        loFormTarget.Dispose()
                    End If
                Catch ex As Collections.Generic.KeyNotFoundException
                    loDoc = New R_DocumentWindow()
                    loDoc.Name = "DockWindow" + lctitle.Trim()
                    loDoc.Text = lctitle
                    loDoc.R_Form = loFormTarget
                    loDoc.CloseAction = Telerik.WinControls.UI.Docking.DockWindowCloseAction.Hide
                    ' The form is embedded as a borderless, non-top-level child that fills the
                    ' document window, owned by the calling form.
                    loFormTarget.Owner = Me.FindForm
                    loFormTarget.FormBorderStyle = FormBorderStyle.None
                    loFormTarget.TopLevel = False
                    loFormTarget.Dock = DockStyle.Fill
                    loDoc.Controls.Add(loFormTarget)
                    loFormTarget.Show()
                    loRadDock.AddDocument(loDoc)
                    ' Initialization runs only after the form is shown and docked, passing the
                    ' parameter, the Detail model and this button as master.
                    DirectCast(loFormTarget, R_IFormBase)._InitFromMaster(loParameter, R_eFormModel.Detail, Me, Nothing)
                    loDoc.TabStrip.TabIndex = 0
                Finally
                    ' This runs on both the reuse and the create path and activates whichever
                    ' window was found or made.
                    If loDoc IsNot Nothing Then
                        loRadDock.ActiveWindow = loDoc
                    End If
                End Try
                loRadDock = Nothing
                ' The calling form is disabled on both paths once the document window is active.
                FindForm.Enabled = False
            End If
        Else
            MsgBox("Conductor Source Can't Empty", MsgBoxStyle.Exclamation, "Warning")
        End If
    End Sub

    Public Overrides Sub NotifyStatus(status As String, HasData As Boolean)
        ' Statuses outside the listed cases leave Enabled unchanged.
        Dim locase As String = LCase(status)

        Select Case locase
            Case "init"
                Me.Enabled = False
            Case "add"
                Me.Enabled = False
            Case "edit"
                Me.Enabled = False
            Case "normal"
                ' For example, if HasData is True and _HasAccess is False, the button is disabled.
                Me.Enabled = HasData AndAlso _HasAccess

            Case "save"
                Me.Enabled = HasData AndAlso _HasAccess
            Case "cancel"
                Me.Enabled = HasData AndAlso _HasAccess
            Case "remove"
                Me.Enabled = HasData AndAlso _HasAccess
        End Select
    End Sub
End Class
