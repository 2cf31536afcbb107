<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class R_GolfSlot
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
        Me.lblReservationName = New System.Windows.Forms.Label()
        Me.lblReservationNo = New System.Windows.Forms.Label()
        Me.lblReservationType = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblPassportNo = New System.Windows.Forms.Label()
        Me.lblPlayerType = New System.Windows.Forms.Label()
        Me.lblAgentId = New System.Windows.Forms.Label()
        Me.R_TransparentPanel1 = New R_FrontEnd.R_TransparentPanel()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblReservationName
        '
        Me.lblReservationName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblReservationName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReservationName.Location = New System.Drawing.Point(4, 15)
        Me.lblReservationName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblReservationName.Name = "lblReservationName"
        Me.lblReservationName.Size = New System.Drawing.Size(148, 16)
        Me.lblReservationName.TabIndex = 0
        Me.lblReservationName.Text = "Reservation Name"
        Me.lblReservationName.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblReservationNo
        '
        Me.lblReservationNo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblReservationNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReservationNo.Location = New System.Drawing.Point(4, 46)
        Me.lblReservationNo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblReservationNo.Name = "lblReservationNo"
        Me.lblReservationNo.Size = New System.Drawing.Size(148, 15)
        Me.lblReservationNo.TabIndex = 1
        Me.lblReservationNo.Text = "Reservation Number"
        Me.lblReservationNo.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblReservationType
        '
        Me.lblReservationType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblReservationType.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReservationType.Location = New System.Drawing.Point(4, 61)
        Me.lblReservationType.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblReservationType.Name = "lblReservationType"
        Me.lblReservationType.Size = New System.Drawing.Size(148, 15)
        Me.lblReservationType.TabIndex = 2
        Me.lblReservationType.Text = "Reservation Type"
        Me.lblReservationType.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Controls.Add(Me.lblPassportNo)
        Me.Panel1.Controls.Add(Me.lblPlayerType)
        Me.Panel1.Controls.Add(Me.lblAgentId)
        Me.Panel1.Controls.Add(Me.lblReservationType)
        Me.Panel1.Controls.Add(Me.lblReservationNo)
        Me.Panel1.Controls.Add(Me.lblReservationName)
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(156, 70)
        Me.Panel1.TabIndex = 4
        '
        'lblPassportNo
        '
        Me.lblPassportNo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPassportNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPassportNo.Location = New System.Drawing.Point(4, 31)
        Me.lblPassportNo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPassportNo.Name = "lblPassportNo"
        Me.lblPassportNo.Size = New System.Drawing.Size(148, 15)
        Me.lblPassportNo.TabIndex = 3
        Me.lblPassportNo.Text = "Passport No"
        Me.lblPassportNo.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblPlayerType
        '
        Me.lblPlayerType.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!)
        Me.lblPlayerType.Location = New System.Drawing.Point(80, 0)
        Me.lblPlayerType.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPlayerType.Name = "lblPlayerType"
        Me.lblPlayerType.Size = New System.Drawing.Size(73, 15)
        Me.lblPlayerType.TabIndex = 0
        Me.lblPlayerType.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblAgentId
        '
        Me.lblAgentId.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAgentId.Location = New System.Drawing.Point(0, 0)
        Me.lblAgentId.Margin = New System.Windows.Forms.Padding(0)
        Me.lblAgentId.Name = "lblAgentId"
        Me.lblAgentId.Size = New System.Drawing.Size(73, 15)
        Me.lblAgentId.TabIndex = 0
        '
        'R_TransparentPanel1
        '
        Me.R_TransparentPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.R_TransparentPanel1.Location = New System.Drawing.Point(0, 0)
        Me.R_TransparentPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.R_TransparentPanel1.Name = "R_TransparentPanel1"
        Me.R_TransparentPanel1.Size = New System.Drawing.Size(151, 68)
        Me.R_TransparentPanel1.TabIndex = 5
        '
        'R_GolfSlot
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.R_TransparentPanel1)
        Me.Controls.Add(Me.Panel1)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "R_GolfSlot"
        Me.Size = New System.Drawing.Size(157, 70)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblReservationName As System.Windows.Forms.Label
    Friend WithEvents lblReservationNo As System.Windows.Forms.Label
    Friend WithEvents lblReservationType As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents R_TransparentPanel1 As R_TransparentPanel
    Friend WithEvents lblAgentId As System.Windows.Forms.Label
    Friend WithEvents lblPlayerType As System.Windows.Forms.Label
    Friend WithEvents lblPassportNo As System.Windows.Forms.Label

End Class
