<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class R_RoomButton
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
        Me.Fpnl1 = New System.Windows.Forms.FlowLayoutPanel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.pnlDirty = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.pnlInspected = New System.Windows.Forms.Panel
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.pnlNoLuggageOrOut = New System.Windows.Forms.Panel
        Me.Panel9 = New System.Windows.Forms.Panel
        Me.pnlExtraBed = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.pnlSmoking = New System.Windows.Forms.Panel
        Me.Fpnl2 = New System.Windows.Forms.FlowLayoutPanel
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.pnlExpectedArrival = New System.Windows.Forms.Panel
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.pnlDueOut = New System.Windows.Forms.Panel
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.pnlDiscrepancy = New System.Windows.Forms.Panel
        Me.lblRoomNo = New System.Windows.Forms.Label
        Me.pnlConnecting = New System.Windows.Forms.Panel
        Me.Panel10 = New System.Windows.Forms.Panel
        Me.pnlDisability = New System.Windows.Forms.Panel
        Me.Panel12 = New System.Windows.Forms.Panel
        Me.R_TransparentPanel1 = New R_FrontEnd.R_TransparentPanel
        Me.Fpnl1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Fpnl2.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.SuspendLayout()
        '
        'Fpnl1
        '
        Me.Fpnl1.AutoSize = True
        Me.Fpnl1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Fpnl1.Controls.Add(Me.Panel1)
        Me.Fpnl1.Controls.Add(Me.Panel2)
        Me.Fpnl1.Controls.Add(Me.Panel7)
        Me.Fpnl1.Controls.Add(Me.Panel9)
        Me.Fpnl1.Controls.Add(Me.Panel4)
        Me.Fpnl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Fpnl1.Location = New System.Drawing.Point(0, 0)
        Me.Fpnl1.Name = "Fpnl1"
        Me.Fpnl1.Size = New System.Drawing.Size(110, 22)
        Me.Fpnl1.TabIndex = 6
        '
        'Panel1
        '
        Me.Panel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel1.Controls.Add(Me.pnlDirty)
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(16, 16)
        Me.Panel1.TabIndex = 9
        '
        'pnlDirty
        '
        Me.pnlDirty.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDirty.Location = New System.Drawing.Point(0, 0)
        Me.pnlDirty.Name = "pnlDirty"
        Me.pnlDirty.Size = New System.Drawing.Size(16, 16)
        Me.pnlDirty.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel2.Controls.Add(Me.pnlInspected)
        Me.Panel2.Location = New System.Drawing.Point(25, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(16, 16)
        Me.Panel2.TabIndex = 9
        '
        'pnlInspected
        '
        Me.pnlInspected.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlInspected.Location = New System.Drawing.Point(0, 0)
        Me.pnlInspected.Name = "pnlInspected"
        Me.pnlInspected.Size = New System.Drawing.Size(16, 16)
        Me.pnlInspected.TabIndex = 0
        '
        'Panel7
        '
        Me.Panel7.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel7.Controls.Add(Me.pnlNoLuggageOrOut)
        Me.Panel7.Location = New System.Drawing.Point(47, 3)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(16, 16)
        Me.Panel7.TabIndex = 10
        '
        'pnlNoLuggageOrOut
        '
        Me.pnlNoLuggageOrOut.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlNoLuggageOrOut.Location = New System.Drawing.Point(0, 0)
        Me.pnlNoLuggageOrOut.Name = "pnlNoLuggageOrOut"
        Me.pnlNoLuggageOrOut.Size = New System.Drawing.Size(16, 16)
        Me.pnlNoLuggageOrOut.TabIndex = 0
        '
        'Panel9
        '
        Me.Panel9.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel9.Controls.Add(Me.pnlExtraBed)
        Me.Panel9.Location = New System.Drawing.Point(69, 3)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(16, 16)
        Me.Panel9.TabIndex = 11
        '
        'pnlExtraBed
        '
        Me.pnlExtraBed.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlExtraBed.Location = New System.Drawing.Point(0, 0)
        Me.pnlExtraBed.Name = "pnlExtraBed"
        Me.pnlExtraBed.Size = New System.Drawing.Size(16, 16)
        Me.pnlExtraBed.TabIndex = 0
        '
        'Panel3
        '
        Me.Panel3.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel3.Controls.Add(Me.pnlSmoking)
        Me.Panel3.Location = New System.Drawing.Point(47, 3)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(16, 16)
        Me.Panel3.TabIndex = 9
        '
        'pnlSmoking
        '
        Me.pnlSmoking.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSmoking.Location = New System.Drawing.Point(0, 0)
        Me.pnlSmoking.Name = "pnlSmoking"
        Me.pnlSmoking.Size = New System.Drawing.Size(16, 16)
        Me.pnlSmoking.TabIndex = 0
        '
        'Fpnl2
        '
        Me.Fpnl2.AutoSize = True
        Me.Fpnl2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Fpnl2.Controls.Add(Me.Panel5)
        Me.Fpnl2.Controls.Add(Me.Panel6)
        Me.Fpnl2.Controls.Add(Me.Panel3)
        Me.Fpnl2.Controls.Add(Me.Panel10)
        Me.Fpnl2.Controls.Add(Me.Panel12)
        Me.Fpnl2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Fpnl2.Location = New System.Drawing.Point(0, 43)
        Me.Fpnl2.Name = "Fpnl2"
        Me.Fpnl2.Size = New System.Drawing.Size(110, 22)
        Me.Fpnl2.TabIndex = 7
        '
        'Panel4
        '
        Me.Panel4.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel4.Controls.Add(Me.pnlExpectedArrival)
        Me.Panel4.Location = New System.Drawing.Point(91, 3)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(16, 16)
        Me.Panel4.TabIndex = 10
        '
        'pnlExpectedArrival
        '
        Me.pnlExpectedArrival.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlExpectedArrival.Location = New System.Drawing.Point(0, 0)
        Me.pnlExpectedArrival.Name = "pnlExpectedArrival"
        Me.pnlExpectedArrival.Size = New System.Drawing.Size(16, 16)
        Me.pnlExpectedArrival.TabIndex = 0
        '
        'Panel5
        '
        Me.Panel5.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel5.Controls.Add(Me.pnlDueOut)
        Me.Panel5.Location = New System.Drawing.Point(3, 3)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(16, 16)
        Me.Panel5.TabIndex = 11
        '
        'pnlDueOut
        '
        Me.pnlDueOut.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDueOut.Location = New System.Drawing.Point(0, 0)
        Me.pnlDueOut.Name = "pnlDueOut"
        Me.pnlDueOut.Size = New System.Drawing.Size(16, 16)
        Me.pnlDueOut.TabIndex = 0
        '
        'Panel6
        '
        Me.Panel6.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel6.Controls.Add(Me.pnlDiscrepancy)
        Me.Panel6.Location = New System.Drawing.Point(25, 3)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(16, 16)
        Me.Panel6.TabIndex = 12
        '
        'pnlDiscrepancy
        '
        Me.pnlDiscrepancy.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDiscrepancy.Location = New System.Drawing.Point(0, 0)
        Me.pnlDiscrepancy.Name = "pnlDiscrepancy"
        Me.pnlDiscrepancy.Size = New System.Drawing.Size(16, 16)
        Me.pnlDiscrepancy.TabIndex = 0
        '
        'lblRoomNo
        '
        Me.lblRoomNo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblRoomNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRoomNo.ForeColor = System.Drawing.Color.White
        Me.lblRoomNo.Location = New System.Drawing.Point(0, 22)
        Me.lblRoomNo.Name = "lblRoomNo"
        Me.lblRoomNo.Size = New System.Drawing.Size(110, 21)
        Me.lblRoomNo.TabIndex = 8
        Me.lblRoomNo.Text = "Label1"
        Me.lblRoomNo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlConnecting
        '
        Me.pnlConnecting.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlConnecting.Location = New System.Drawing.Point(0, 0)
        Me.pnlConnecting.Name = "pnlConnecting"
        Me.pnlConnecting.Size = New System.Drawing.Size(16, 16)
        Me.pnlConnecting.TabIndex = 0
        '
        'Panel10
        '
        Me.Panel10.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel10.Controls.Add(Me.pnlConnecting)
        Me.Panel10.Location = New System.Drawing.Point(69, 3)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(16, 16)
        Me.Panel10.TabIndex = 13
        '
        'pnlDisability
        '
        Me.pnlDisability.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDisability.Location = New System.Drawing.Point(0, 0)
        Me.pnlDisability.Name = "pnlDisability"
        Me.pnlDisability.Size = New System.Drawing.Size(16, 16)
        Me.pnlDisability.TabIndex = 0
        '
        'Panel12
        '
        Me.Panel12.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel12.Controls.Add(Me.pnlDisability)
        Me.Panel12.Location = New System.Drawing.Point(91, 3)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(16, 16)
        Me.Panel12.TabIndex = 12
        '
        'R_TransparentPanel1
        '
        Me.R_TransparentPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.R_TransparentPanel1.BackColor = System.Drawing.Color.Transparent
        Me.R_TransparentPanel1.Location = New System.Drawing.Point(0, 0)
        Me.R_TransparentPanel1.Name = "R_TransparentPanel1"
        Me.R_TransparentPanel1.Size = New System.Drawing.Size(110, 65)
        Me.R_TransparentPanel1.TabIndex = 9
        '
        'R_RoomButton
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.R_TransparentPanel1)
        Me.Controls.Add(Me.lblRoomNo)
        Me.Controls.Add(Me.Fpnl1)
        Me.Controls.Add(Me.Fpnl2)
        Me.MinimumSize = New System.Drawing.Size(110, 65)
        Me.Name = "R_RoomButton"
        Me.Size = New System.Drawing.Size(110, 65)
        Me.Fpnl1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel9.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Fpnl2.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel10.ResumeLayout(False)
        Me.Panel12.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Fpnl1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Fpnl2 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents lblRoomNo As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents R_TransparentPanel1 As R_TransparentPanel
    Friend WithEvents pnlDirty As System.Windows.Forms.Panel
    Friend WithEvents pnlInspected As System.Windows.Forms.Panel
    Friend WithEvents pnlSmoking As System.Windows.Forms.Panel
    Friend WithEvents pnlExpectedArrival As System.Windows.Forms.Panel
    Friend WithEvents pnlDueOut As System.Windows.Forms.Panel
    Friend WithEvents pnlDiscrepancy As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents pnlNoLuggageOrOut As System.Windows.Forms.Panel
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents pnlExtraBed As System.Windows.Forms.Panel
    Friend WithEvents Panel12 As System.Windows.Forms.Panel
    Friend WithEvents pnlDisability As System.Windows.Forms.Panel
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents pnlConnecting As System.Windows.Forms.Panel

End Class
