<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class R_ScanForm
    Inherits R_FrontEnd.R_FormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.rrbSelectSource = New R_FrontEnd.R_RadButton(Me.components)
        Me.rrbScan = New R_FrontEnd.R_RadButton(Me.components)
        Me.rrbSave = New R_FrontEnd.R_RadButton(Me.components)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rrbSelectSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rrbScan, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rrbSave, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(128, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(464, 480)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'rrbSelectSource
        '
        Me.rrbSelectSource.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Bold)
        Me.rrbSelectSource.Location = New System.Drawing.Point(12, 12)
        Me.rrbSelectSource.Name = "rrbSelectSource"
        Me.rrbSelectSource.R_ConductorGridSource = Nothing
        Me.rrbSelectSource.R_ConductorSource = Nothing
        Me.rrbSelectSource.R_DescriptionId = Nothing
        Me.rrbSelectSource.R_ResourceId = "_SelectSource"
        Me.rrbSelectSource.Size = New System.Drawing.Size(110, 24)
        Me.rrbSelectSource.TabIndex = 1
        Me.rrbSelectSource.Text = "Select source"
        '
        'rrbScan
        '
        Me.rrbScan.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Bold)
        Me.rrbScan.Location = New System.Drawing.Point(12, 42)
        Me.rrbScan.Name = "rrbScan"
        Me.rrbScan.R_ConductorGridSource = Nothing
        Me.rrbScan.R_ConductorSource = Nothing
        Me.rrbScan.R_DescriptionId = Nothing
        Me.rrbScan.R_ResourceId = "_Scan"
        Me.rrbScan.Size = New System.Drawing.Size(110, 54)
        Me.rrbScan.TabIndex = 2
        Me.rrbScan.Text = "Scan"
        '
        'rrbSave
        '
        Me.rrbSave.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.rrbSave.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Bold)
        Me.rrbSave.Location = New System.Drawing.Point(12, 447)
        Me.rrbSave.Name = "rrbSave"
        Me.rrbSave.R_ConductorGridSource = Nothing
        Me.rrbSave.R_ConductorSource = Nothing
        Me.rrbSave.R_DescriptionId = Nothing
        Me.rrbSave.R_ResourceId = "Save"
        Me.rrbSave.Size = New System.Drawing.Size(110, 45)
        Me.rrbSave.TabIndex = 3
        Me.rrbSave.Text = "Save"
        '
        'R_ScanForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(604, 496)
        Me.Controls.Add(Me.rrbSave)
        Me.Controls.Add(Me.rrbScan)
        Me.Controls.Add(Me.rrbSelectSource)
        Me.Controls.Add(Me.PictureBox1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "R_ScanForm"
        Me.RootElement.ApplyShapeToControl = True
        Me.Text = "Scan form"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rrbSelectSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rrbScan, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rrbSave, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents rrbSelectSource As R_FrontEnd.R_RadButton
    Friend WithEvents rrbScan As R_FrontEnd.R_RadButton
    Friend WithEvents rrbSave As R_FrontEnd.R_RadButton
End Class
