<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class R_GolfReservation
    Inherits System.Windows.Forms.UserControl

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                'Free Used Resource from "RemoveAllFlight"
                Try
                    Me.R_RemoveAllFlight()
                Catch ex As Exception
                End Try
            End If
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.pnlHeader = New System.Windows.Forms.Panel()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.lblRightCourse = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label11 = New System.Windows.Forms.Button()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.lblLeftCourse = New System.Windows.Forms.Button()
        Me.pnlUp = New System.Windows.Forms.Panel()
        Me.pnlDown = New System.Windows.Forms.Panel()
        Me.tmrScroll = New System.Windows.Forms.Timer(Me.components)
        Me.pnlMain = New R_FrontEnd.R_NonFlickerFlowLayOutPanel()
        Me.R_TransparentPanel1 = New R_FrontEnd.R_TransparentPanel()
        Me.pnlHeader.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlHeader
        '
        Me.pnlHeader.BackColor = System.Drawing.Color.Transparent
        Me.pnlHeader.Controls.Add(Me.Panel7)
        Me.pnlHeader.Controls.Add(Me.Panel2)
        Me.pnlHeader.Controls.Add(Me.Panel4)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(1673, 31)
        Me.pnlHeader.TabIndex = 1
        '
        'Panel7
        '
        Me.Panel7.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Panel7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel7.Controls.Add(Me.lblRightCourse)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel7.Location = New System.Drawing.Point(867, 0)
        Me.Panel7.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(775, 31)
        Me.Panel7.TabIndex = 2
        '
        'lblRightCourse
        '
        Me.lblRightCourse.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblRightCourse.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRightCourse.ForeColor = System.Drawing.Color.Crimson
        Me.lblRightCourse.Location = New System.Drawing.Point(0, 0)
        Me.lblRightCourse.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.lblRightCourse.Name = "lblRightCourse"
        Me.lblRightCourse.Size = New System.Drawing.Size(773, 29)
        Me.lblRightCourse.TabIndex = 3
        Me.lblRightCourse.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.Label11)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel2.Location = New System.Drawing.Point(777, 0)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(90, 31)
        Me.Panel2.TabIndex = 1
        '
        'Label11
        '
        Me.Label11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.Crimson
        Me.Label11.Location = New System.Drawing.Point(0, 0)
        Me.Label11.Margin = New System.Windows.Forms.Padding(0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(88, 29)
        Me.Label11.TabIndex = 2
        Me.Label11.Text = "Time"
        Me.Label11.UseVisualStyleBackColor = True
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.lblLeftCourse)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(777, 31)
        Me.Panel4.TabIndex = 0
        '
        'lblLeftCourse
        '
        Me.lblLeftCourse.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblLeftCourse.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLeftCourse.ForeColor = System.Drawing.Color.Crimson
        Me.lblLeftCourse.Location = New System.Drawing.Point(0, 0)
        Me.lblLeftCourse.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.lblLeftCourse.Name = "lblLeftCourse"
        Me.lblLeftCourse.Size = New System.Drawing.Size(775, 29)
        Me.lblLeftCourse.TabIndex = 1
        Me.lblLeftCourse.UseVisualStyleBackColor = True
        '
        'pnlUp
        '
        Me.pnlUp.AllowDrop = True
        Me.pnlUp.BackColor = System.Drawing.Color.MistyRose
        Me.pnlUp.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlUp.Location = New System.Drawing.Point(0, 31)
        Me.pnlUp.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.pnlUp.Name = "pnlUp"
        Me.pnlUp.Size = New System.Drawing.Size(1673, 12)
        Me.pnlUp.TabIndex = 0
        '
        'pnlDown
        '
        Me.pnlDown.AllowDrop = True
        Me.pnlDown.BackColor = System.Drawing.Color.MistyRose
        Me.pnlDown.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlDown.Location = New System.Drawing.Point(0, 480)
        Me.pnlDown.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.pnlDown.Name = "pnlDown"
        Me.pnlDown.Size = New System.Drawing.Size(1673, 12)
        Me.pnlDown.TabIndex = 1
        '
        'tmrScroll
        '
        '
        'pnlMain
        '
        Me.pnlMain.AllowDrop = True
        Me.pnlMain.AutoScroll = True
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.pnlMain.Location = New System.Drawing.Point(0, 43)
        Me.pnlMain.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.pnlMain.MaximumSize = New System.Drawing.Size(1673, 0)
        Me.pnlMain.MinimumSize = New System.Drawing.Size(1673, 246)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(1673, 437)
        Me.pnlMain.TabIndex = 0
        Me.pnlMain.WrapContents = False
        '
        'R_TransparentPanel1
        '
        Me.R_TransparentPanel1.Location = New System.Drawing.Point(0, 0)
        Me.R_TransparentPanel1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.R_TransparentPanel1.Name = "R_TransparentPanel1"
        Me.R_TransparentPanel1.Size = New System.Drawing.Size(1673, 31)
        Me.R_TransparentPanel1.TabIndex = 2
        '
        'R_GolfReservation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.pnlUp)
        Me.Controls.Add(Me.pnlHeader)
        Me.Controls.Add(Me.pnlDown)
        Me.Controls.Add(Me.R_TransparentPanel1)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "R_GolfReservation"
        Me.Size = New System.Drawing.Size(1673, 492)
        Me.pnlHeader.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlHeader As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents lblLeftCourse As System.Windows.Forms.Button
    Friend WithEvents lblRightCourse As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Button
    Friend WithEvents R_TransparentPanel1 As R_TransparentPanel
    Friend WithEvents pnlUp As System.Windows.Forms.Panel
    Friend WithEvents pnlDown As System.Windows.Forms.Panel
    Friend WithEvents tmrScroll As System.Windows.Forms.Timer
    Friend WithEvents pnlMain As R_NonFlickerFlowLayOutPanel

End Class
