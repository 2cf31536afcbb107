Namespace R_GolfCalendar
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class R_CalendarStatus
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        _btnRight = New System.Windows.Forms.Button()
        _btnLeft = New System.Windows.Forms.Button()
        _contextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(components)
        _miNote = New System.Windows.Forms.ToolStripMenuItem()
        _contextMenuStrip1.SuspendLayout()
        SuspendLayout()
        ' 
        ' _btnRight
        ' 
        _btnRight.Font = New System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Bold)
        _btnRight.Location = New System.Drawing.Point(60, 13)
        _btnRight.Name = "_btnRight"
        _btnRight.Size = New System.Drawing.Size(42, 29)
        _btnRight.TabIndex = 4
        _btnRight.Text = ">"
        _btnRight.UseVisualStyleBackColor = False
        ' 
        ' _btnLeft
        ' 
        _btnLeft.Font = New System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Bold)
        _btnLeft.Location = New System.Drawing.Point(12, 13)
        _btnLeft.Name = "_btnLeft"
        _btnLeft.Size = New System.Drawing.Size(42, 29)
        _btnLeft.TabIndex = 3
        _btnLeft.Text = "<"
        _btnLeft.UseVisualStyleBackColor = False
        ' 
        ' _contextMenuStrip1
        ' 
        _contextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {_miNote})
        _contextMenuStrip1.Name = "_contextMenuStrip1"
        _contextMenuStrip1.Size = New System.Drawing.Size(153, 48)
        ' 
        ' _miNote
        ' 
        _miNote.Name = "_miNote"
        _miNote.Size = New System.Drawing.Size(152, 22)
        _miNote.Text = "Note..."
        ' 
        ' R_CalendarStatus
        ' 
        AutoScaleDimensions = New System.Drawing.SizeF(6F, 13F)
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Controls.Add(_btnRight)
        Controls.Add(_btnLeft)
        Name = "R_CalendarStatus"
        Size = New System.Drawing.Size(512, 440)
        _contextMenuStrip1.ResumeLayout(False)
        ResumeLayout(False)
    End Sub

    Friend WithEvents _btnRight As System.Windows.Forms.Button
    Friend WithEvents _btnLeft As System.Windows.Forms.Button
    Private WithEvents _contextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Private WithEvents _miNote As System.Windows.Forms.ToolStripMenuItem

End Class
End Namespace
