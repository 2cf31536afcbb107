<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class R_GolfChooseSlotTarget
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.chkBox1 = New System.Windows.Forms.CheckBox()
        Me.chkBox2 = New System.Windows.Forms.CheckBox()
        Me.chkBox3 = New System.Windows.Forms.CheckBox()
        Me.chkBox4 = New System.Windows.Forms.CheckBox()
        Me.lblChooseCaption = New System.Windows.Forms.Label()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'chkBox1
        '
        Me.chkBox1.AutoSize = True
        Me.chkBox1.Location = New System.Drawing.Point(26, 49)
        Me.chkBox1.Name = "chkBox1"
        Me.chkBox1.Size = New System.Drawing.Size(15, 14)
        Me.chkBox1.TabIndex = 0
        Me.chkBox1.UseVisualStyleBackColor = True
        Me.chkBox1.Visible = False
        '
        'chkBox2
        '
        Me.chkBox2.AutoSize = True
        Me.chkBox2.Location = New System.Drawing.Point(26, 72)
        Me.chkBox2.Name = "chkBox2"
        Me.chkBox2.Size = New System.Drawing.Size(15, 14)
        Me.chkBox2.TabIndex = 1
        Me.chkBox2.UseVisualStyleBackColor = True
        Me.chkBox2.Visible = False
        '
        'chkBox3
        '
        Me.chkBox3.AutoSize = True
        Me.chkBox3.Location = New System.Drawing.Point(26, 95)
        Me.chkBox3.Name = "chkBox3"
        Me.chkBox3.Size = New System.Drawing.Size(15, 14)
        Me.chkBox3.TabIndex = 2
        Me.chkBox3.UseVisualStyleBackColor = True
        Me.chkBox3.Visible = False
        '
        'chkBox4
        '
        Me.chkBox4.AutoSize = True
        Me.chkBox4.Location = New System.Drawing.Point(26, 118)
        Me.chkBox4.Name = "chkBox4"
        Me.chkBox4.Size = New System.Drawing.Size(15, 14)
        Me.chkBox4.TabIndex = 3
        Me.chkBox4.UseVisualStyleBackColor = True
        Me.chkBox4.Visible = False
        '
        'lblChooseCaption
        '
        Me.lblChooseCaption.AutoSize = True
        Me.lblChooseCaption.Location = New System.Drawing.Point(26, 13)
        Me.lblChooseCaption.Name = "lblChooseCaption"
        Me.lblChooseCaption.Size = New System.Drawing.Size(42, 13)
        Me.lblChooseCaption.TabIndex = 4
        Me.lblChooseCaption.Text = "caption"
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(319, 179)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 5
        Me.btnOk.Text = "OK"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(400, 179)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'R_GolfChooseSlotTarget
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(485, 233)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.lblChooseCaption)
        Me.Controls.Add(Me.chkBox4)
        Me.Controls.Add(Me.chkBox3)
        Me.Controls.Add(Me.chkBox2)
        Me.Controls.Add(Me.chkBox1)
        Me.MinimumSize = New System.Drawing.Size(501, 249)
        Me.Name = "R_GolfChooseSlotTarget"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "  "
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents lblChooseCaption As System.Windows.Forms.Label
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
