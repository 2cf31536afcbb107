<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class R_TakingPictureForm
    Inherits R_FormBase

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
        Me.pbDisplay = New System.Windows.Forms.PictureBox()
        Me.rrddlCameraList = New R_FrontEnd.R_RadDropDownList(Me.components)
        Me.BSAvailableCamera = New System.Windows.Forms.BindingSource(Me.components)
        Me.rrbChangeCamera = New R_FrontEnd.R_RadButton(Me.components)
        Me.rrbCapture = New R_FrontEnd.R_RadButton(Me.components)
        Me.rrbConfiguration = New R_FrontEnd.R_RadButton(Me.components)
        Me.pbResult = New System.Windows.Forms.PictureBox()
        Me.rrbSave = New R_FrontEnd.R_RadButton(Me.components)
        CType(Me.pbDisplay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rrddlCameraList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BSAvailableCamera, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rrbChangeCamera, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rrbCapture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rrbConfiguration, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rrbSave, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pbDisplay
        '
        Me.pbDisplay.Location = New System.Drawing.Point(0, 35)
        Me.pbDisplay.Name = "pbDisplay"
        Me.pbDisplay.Size = New System.Drawing.Size(300, 225)
        Me.pbDisplay.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbDisplay.TabIndex = 0
        Me.pbDisplay.TabStop = False
        '
        'rrddlCameraList
        '
        Me.rrddlCameraList.DataSource = Me.BSAvailableCamera
        Me.rrddlCameraList.DisplayMember = "Name"
        Me.rrddlCameraList.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.rrddlCameraList.Location = New System.Drawing.Point(0, 9)
        Me.rrddlCameraList.Name = "rrddlCameraList"
        Me.rrddlCameraList.R_ConductorGridSource = Nothing
        Me.rrddlCameraList.R_ConductorSource = Nothing
        Me.rrddlCameraList.R_FontType = R_FrontEnd.R_FontTypeEnumeration.eFontType.Reguler
        Me.rrddlCameraList.Size = New System.Drawing.Size(300, 20)
        Me.rrddlCameraList.TabIndex = 1
        Me.rrddlCameraList.ValueMember = "Name"
        '
        'BSAvailableCamera
        '
        Me.BSAvailableCamera.DataSource = GetType(Touchless.Vision.Camera.Camera)
        '
        'rrbChangeCamera
        '
        Me.rrbChangeCamera.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Bold)
        Me.rrbChangeCamera.Location = New System.Drawing.Point(306, 6)
        Me.rrbChangeCamera.Name = "rrbChangeCamera"
        Me.rrbChangeCamera.R_ConductorGridSource = Nothing
        Me.rrbChangeCamera.R_ConductorSource = Nothing
        Me.rrbChangeCamera.R_DescriptionId = Nothing
        Me.rrbChangeCamera.R_FontType = R_FrontEnd.R_FontTypeEnumeration.eFontType.Reguler
        Me.rrbChangeCamera.R_ResourceId = Nothing
        Me.rrbChangeCamera.Size = New System.Drawing.Size(200, 24)
        Me.rrbChangeCamera.TabIndex = 2
        Me.rrbChangeCamera.Text = "Change camera"
        '
        'rrbCapture
        '
        Me.rrbCapture.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Bold)
        Me.rrbCapture.Location = New System.Drawing.Point(0, 266)
        Me.rrbCapture.Name = "rrbCapture"
        Me.rrbCapture.R_ConductorGridSource = Nothing
        Me.rrbCapture.R_ConductorSource = Nothing
        Me.rrbCapture.R_DescriptionId = Nothing
        Me.rrbCapture.R_FontType = R_FrontEnd.R_FontTypeEnumeration.eFontType.Reguler
        Me.rrbCapture.R_ResourceId = Nothing
        Me.rrbCapture.Size = New System.Drawing.Size(300, 64)
        Me.rrbCapture.TabIndex = 3
        Me.rrbCapture.Text = "Capture"
        '
        'rrbConfiguration
        '
        Me.rrbConfiguration.Enabled = False
        Me.rrbConfiguration.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Bold)
        Me.rrbConfiguration.Location = New System.Drawing.Point(306, 197)
        Me.rrbConfiguration.Name = "rrbConfiguration"
        Me.rrbConfiguration.R_ConductorGridSource = Nothing
        Me.rrbConfiguration.R_ConductorSource = Nothing
        Me.rrbConfiguration.R_DescriptionId = Nothing
        Me.rrbConfiguration.R_FontType = R_FrontEnd.R_FontTypeEnumeration.eFontType.Reguler
        Me.rrbConfiguration.R_ResourceId = Nothing
        Me.rrbConfiguration.Size = New System.Drawing.Size(200, 63)
        Me.rrbConfiguration.TabIndex = 4
        Me.rrbConfiguration.Text = "Configuration"
        '
        'pbResult
        '
        Me.pbResult.Location = New System.Drawing.Point(306, 35)
        Me.pbResult.Name = "pbResult"
        Me.pbResult.Size = New System.Drawing.Size(200, 150)
        Me.pbResult.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbResult.TabIndex = 5
        Me.pbResult.TabStop = False
        '
        'rrbSave
        '
        Me.rrbSave.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.rrbSave.Enabled = False
        Me.rrbSave.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Bold)
        Me.rrbSave.Location = New System.Drawing.Point(306, 266)
        Me.rrbSave.Name = "rrbSave"
        Me.rrbSave.R_ConductorGridSource = Nothing
        Me.rrbSave.R_ConductorSource = Nothing
        Me.rrbSave.R_DescriptionId = Nothing
        Me.rrbSave.R_FontType = R_FrontEnd.R_FontTypeEnumeration.eFontType.Reguler
        Me.rrbSave.R_ResourceId = Nothing
        Me.rrbSave.Size = New System.Drawing.Size(200, 64)
        Me.rrbSave.TabIndex = 4
        Me.rrbSave.Text = "Save"
        '
        'R_TakingPictureForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(508, 331)
        Me.Controls.Add(Me.rrbSave)
        Me.Controls.Add(Me.pbResult)
        Me.Controls.Add(Me.rrbConfiguration)
        Me.Controls.Add(Me.rrbCapture)
        Me.Controls.Add(Me.rrbChangeCamera)
        Me.Controls.Add(Me.rrddlCameraList)
        Me.Controls.Add(Me.pbDisplay)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "R_TakingPictureForm"
        Me.RootElement.ApplyShapeToControl = True
        Me.Text = "Taking picture"
        CType(Me.pbDisplay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rrddlCameraList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BSAvailableCamera, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rrbChangeCamera, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rrbCapture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rrbConfiguration, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rrbSave, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents pbDisplay As PictureBox
    Friend WithEvents rrddlCameraList As R_RadDropDownList
    Friend WithEvents rrbChangeCamera As R_RadButton
    Friend WithEvents rrbCapture As R_RadButton
    Friend WithEvents rrbConfiguration As R_RadButton
    Friend WithEvents BSAvailableCamera As BindingSource
    Friend WithEvents pbResult As System.Windows.Forms.PictureBox
    Friend WithEvents rrbSave As R_RadButton
End Class
