<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class R_Golf2Course
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                Try
                    R_RemoveFlight(eWhichFlight.AllFlight)
                Catch ex As System.Exception

                End Try
            End If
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
        Me.pnlLeftFlight = New System.Windows.Forms.Panel()
        Me.pnlRightFlight = New System.Windows.Forms.Panel()
        Me.pnlTeeTime = New System.Windows.Forms.Panel()
        Me.lblTeeTime = New System.Windows.Forms.Label()
        Me.pnlTeeTime.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlLeftFlight
        '
        Me.pnlLeftFlight.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeftFlight.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeftFlight.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlLeftFlight.Name = "pnlLeftFlight"
        Me.pnlLeftFlight.Size = New System.Drawing.Size(772, 95)
        Me.pnlLeftFlight.TabIndex = 0
        '
        'pnlRightFlight
        '
        Me.pnlRightFlight.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlRightFlight.Location = New System.Drawing.Point(865, 0)
        Me.pnlRightFlight.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.pnlRightFlight.Name = "pnlRightFlight"
        Me.pnlRightFlight.Size = New System.Drawing.Size(775, 95)
        Me.pnlRightFlight.TabIndex = 1
        '
        'pnlTeeTime
        '
        Me.pnlTeeTime.BackColor = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.pnlTeeTime.Controls.Add(Me.lblTeeTime)
        Me.pnlTeeTime.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTeeTime.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pnlTeeTime.Location = New System.Drawing.Point(772, 0)
        Me.pnlTeeTime.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.pnlTeeTime.Name = "pnlTeeTime"
        Me.pnlTeeTime.Size = New System.Drawing.Size(93, 95)
        Me.pnlTeeTime.TabIndex = 2
        '
        'lblTeeTime
        '
        Me.lblTeeTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTeeTime.Location = New System.Drawing.Point(0, 0)
        Me.lblTeeTime.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTeeTime.Name = "lblTeeTime"
        Me.lblTeeTime.Size = New System.Drawing.Size(91, 37)
        Me.lblTeeTime.TabIndex = 0
        Me.lblTeeTime.Text = "05.00"
        Me.lblTeeTime.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'R_Golf2Course
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlTeeTime)
        Me.Controls.Add(Me.pnlRightFlight)
        Me.Controls.Add(Me.pnlLeftFlight)
        Me.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.MaximumSize = New System.Drawing.Size(1640, 110)
        Me.MinimumSize = New System.Drawing.Size(1640, 41)
        Me.Name = "R_Golf2Course"
        Me.Size = New System.Drawing.Size(1640, 95)
        Me.pnlTeeTime.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlLeftFlight As System.Windows.Forms.Panel
    Friend WithEvents pnlRightFlight As System.Windows.Forms.Panel
    Friend WithEvents pnlTeeTime As System.Windows.Forms.Panel
    Friend WithEvents lblTeeTime As System.Windows.Forms.Label
End Class
