<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class R_SelectedPanel
    Inherits System.Windows.Forms.Panel

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Components Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Components Designer
    'It can be modified using the Components Designer.
    'Do Not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New ComponentModel.Container
    End Sub

End Class
