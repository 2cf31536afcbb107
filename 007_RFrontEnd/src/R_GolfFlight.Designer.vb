<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class R_GolfFlight
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                Try
                    For lnIndex = 1 To 4
                        _UnBindingControl(lnIndex)
                    Next
                Catch ex As Exception

                End Try

            End If
            If disposing AndAlso (components IsNot Nothing) Then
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
        Me.R_SelectedPanel1 = New R_FrontEnd.R_SelectedPanel()
        Me.PnlFlightSelect = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.pnlDragDrop = New R_FrontEnd.R_DragDropPanel()
        Me.btnAction = New System.Windows.Forms.Button()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.PnlSlot1 = New R_FrontEnd.R_SelectedPanel()
        Me.PnlSlot2 = New R_FrontEnd.R_SelectedPanel()
        Me.PnlSlot3 = New R_FrontEnd.R_SelectedPanel()
        Me.PnlSlot4 = New R_FrontEnd.R_SelectedPanel()
        Me.R_SelectedPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'R_SelectedPanel1
        '
        Me.R_SelectedPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.R_SelectedPanel1.Controls.Add(Me.PnlFlightSelect)
        Me.R_SelectedPanel1.Controls.Add(Me.Panel1)
        Me.R_SelectedPanel1.Controls.Add(Me.btnAction)
        Me.R_SelectedPanel1.Controls.Add(Me.FlowLayoutPanel1)
        Me.R_SelectedPanel1.Location = New System.Drawing.Point(0, 0)
        Me.R_SelectedPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.R_SelectedPanel1.Name = "R_SelectedPanel1"
        Me.R_SelectedPanel1.R_IsSelected = False
        Me.R_SelectedPanel1.R_IsSelectedFromOutsideOnly = True
        Me.R_SelectedPanel1.Size = New System.Drawing.Size(775, 88)
        Me.R_SelectedPanel1.TabIndex = 2
        '
        'PnlFlightSelect
        '
        Me.PnlFlightSelect.BackColor = System.Drawing.Color.MistyRose
        Me.PnlFlightSelect.Location = New System.Drawing.Point(24, 2)
        Me.PnlFlightSelect.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.PnlFlightSelect.Name = "PnlFlightSelect"
        Me.PnlFlightSelect.Size = New System.Drawing.Size(27, 83)
        Me.PnlFlightSelect.TabIndex = 4
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.pnlDragDrop)
        Me.Panel1.Location = New System.Drawing.Point(3, 2)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.Panel1.Size = New System.Drawing.Size(19, 83)
        Me.Panel1.TabIndex = 0
        '
        'pnlDragDrop
        '
        Me.pnlDragDrop.AllowDrop = True
        Me.pnlDragDrop.BackColor = System.Drawing.Color.LightSkyBlue
        Me.pnlDragDrop.Location = New System.Drawing.Point(3, 2)
        Me.pnlDragDrop.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.pnlDragDrop.Name = "pnlDragDrop"
        Me.pnlDragDrop.Size = New System.Drawing.Size(13, 83)
        Me.pnlDragDrop.TabIndex = 2
        '
        'btnAction
        '
        Me.btnAction.Location = New System.Drawing.Point(757, 2)
        Me.btnAction.Margin = New System.Windows.Forms.Padding(0)
        Me.btnAction.Name = "btnAction"
        Me.btnAction.Size = New System.Drawing.Size(13, 83)
        Me.btnAction.TabIndex = 1
        Me.btnAction.UseVisualStyleBackColor = True
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.AutoSize = True
        Me.FlowLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FlowLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.FlowLayoutPanel1.Controls.Add(Me.PnlSlot1)
        Me.FlowLayoutPanel1.Controls.Add(Me.PnlSlot2)
        Me.FlowLayoutPanel1.Controls.Add(Me.PnlSlot3)
        Me.FlowLayoutPanel1.Controls.Add(Me.PnlSlot4)
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(51, 2)
        Me.FlowLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(682, 75)
        Me.FlowLayoutPanel1.TabIndex = 0
        '
        'PnlSlot1
        '
        Me.PnlSlot1.BackColor = System.Drawing.Color.Transparent
        Me.PnlSlot1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlSlot1.Location = New System.Drawing.Point(3, 0)
        Me.PnlSlot1.Margin = New System.Windows.Forms.Padding(0)
        Me.PnlSlot1.Name = "PnlSlot1"
        Me.PnlSlot1.R_IsSelected = False
        Me.PnlSlot1.R_IsSelectedFromOutsideOnly = False
        Me.PnlSlot1.Size = New System.Drawing.Size(163, 75)
        Me.PnlSlot1.TabIndex = 0
        '
        'PnlSlot2
        '
        Me.PnlSlot2.BackColor = System.Drawing.Color.Transparent
        Me.PnlSlot2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlSlot2.Location = New System.Drawing.Point(170, 0)
        Me.PnlSlot2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.PnlSlot2.Name = "PnlSlot2"
        Me.PnlSlot2.R_IsSelected = False
        Me.PnlSlot2.R_IsSelectedFromOutsideOnly = False
        Me.PnlSlot2.Size = New System.Drawing.Size(163, 75)
        Me.PnlSlot2.TabIndex = 1
        '
        'PnlSlot3
        '
        Me.PnlSlot3.BackColor = System.Drawing.Color.Transparent
        Me.PnlSlot3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlSlot3.Location = New System.Drawing.Point(341, 0)
        Me.PnlSlot3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.PnlSlot3.Name = "PnlSlot3"
        Me.PnlSlot3.R_IsSelected = False
        Me.PnlSlot3.R_IsSelectedFromOutsideOnly = False
        Me.PnlSlot3.Size = New System.Drawing.Size(163, 75)
        Me.PnlSlot3.TabIndex = 2
        '
        'PnlSlot4
        '
        Me.PnlSlot4.BackColor = System.Drawing.Color.Transparent
        Me.PnlSlot4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlSlot4.Location = New System.Drawing.Point(512, 0)
        Me.PnlSlot4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.PnlSlot4.Name = "PnlSlot4"
        Me.PnlSlot4.R_IsSelected = False
        Me.PnlSlot4.R_IsSelectedFromOutsideOnly = False
        Me.PnlSlot4.Size = New System.Drawing.Size(163, 75)
        Me.PnlSlot4.TabIndex = 3
        '
        'R_GolfFlight
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.R_SelectedPanel1)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.MinimumSize = New System.Drawing.Size(775, 79)
        Me.Name = "R_GolfFlight"
        Me.Size = New System.Drawing.Size(775, 79)
        Me.R_SelectedPanel1.ResumeLayout(False)
        Me.R_SelectedPanel1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FlowLayoutPanel1 As FlowLayoutPanel
    Friend WithEvents btnAction As Button
    Friend WithEvents PnlSlot1 As R_FrontEnd.R_SelectedPanel
    Friend WithEvents PnlSlot2 As R_FrontEnd.R_SelectedPanel
    Friend WithEvents PnlSlot3 As R_FrontEnd.R_SelectedPanel
    Friend WithEvents PnlSlot4 As R_FrontEnd.R_SelectedPanel
    Friend WithEvents pnlDragDrop As R_FrontEnd.R_DragDropPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PnlFlightSelect As System.Windows.Forms.Panel
    Friend WithEvents R_SelectedPanel1 As R_FrontEnd.R_SelectedPanel

End Class
