<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class R_CropImageForm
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
        Me.R_RadPanel1 = New R_FrontEnd.R_RadPanel()
        Me.pbImage = New System.Windows.Forms.PictureBox()
        Me.btnCrop = New R_FrontEnd.R_RadButton(Me.components)
        Me.btnCancel = New R_FrontEnd.R_RadButton(Me.components)
        Me.btnBrowse = New R_FrontEnd.R_RadButton(Me.components)
        CType(Me.R_RadPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.R_RadPanel1.SuspendLayout()
        CType(Me.pbImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnCrop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnBrowse, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'R_RadPanel1
        '
        Me.R_RadPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.R_RadPanel1.Controls.Add(Me.pbImage)
        Me.R_RadPanel1.Location = New System.Drawing.Point(13, 13)
        Me.R_RadPanel1.Name = "R_RadPanel1"
        Me.R_RadPanel1.R_ConductorGridSource = Nothing
        Me.R_RadPanel1.R_ConductorSource = Nothing
        Me.R_RadPanel1.Size = New System.Drawing.Size(450, 281)
        Me.R_RadPanel1.TabIndex = 0
        '
        'pbImage
        '
        Me.pbImage.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.pbImage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pbImage.Location = New System.Drawing.Point(0, 0)
        Me.pbImage.Name = "pbImage"
        Me.pbImage.Size = New System.Drawing.Size(450, 281)
        Me.pbImage.TabIndex = 0
        Me.pbImage.TabStop = False
        '
        'btnCrop
        '
        Me.btnCrop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCrop.Location = New System.Drawing.Point(237, 306)
        Me.btnCrop.Name = "btnCrop"
        Me.btnCrop.R_ConductorGridSource = Nothing
        Me.btnCrop.R_ConductorSource = Nothing
        Me.btnCrop.R_DescriptionId = Nothing
        Me.btnCrop.R_ResourceId = Nothing
        Me.btnCrop.Size = New System.Drawing.Size(110, 24)
        Me.btnCrop.TabIndex = 1
        Me.btnCrop.Text = "Crop Image"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(353, 306)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.R_ConductorGridSource = Nothing
        Me.btnCancel.R_ConductorSource = Nothing
        Me.btnCancel.R_DescriptionId = Nothing
        Me.btnCancel.R_ResourceId = Nothing
        Me.btnCancel.Size = New System.Drawing.Size(110, 24)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        '
        'btnBrowse
        '
        Me.btnBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnBrowse.Location = New System.Drawing.Point(13, 306)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.R_ConductorGridSource = Nothing
        Me.btnBrowse.R_ConductorSource = Nothing
        Me.btnBrowse.R_DescriptionId = Nothing
        Me.btnBrowse.R_ResourceId = Nothing
        Me.btnBrowse.Size = New System.Drawing.Size(110, 24)
        Me.btnBrowse.TabIndex = 3
        Me.btnBrowse.Text = "Browse"
        '
        'R_CropImageForm
        '
        Me.ClientSize = New System.Drawing.Size(475, 335)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnCrop)
        Me.Controls.Add(Me.R_RadPanel1)
        Me.Name = "R_CropImageForm"
        Me.RootElement.ApplyShapeToControl = True
        Me.Text = "Crop Image"
        CType(Me.R_RadPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.R_RadPanel1.ResumeLayout(False)
        CType(Me.pbImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnCrop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnBrowse, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents R_RadPanel1 As R_FrontEnd.R_RadPanel
    Friend WithEvents btnCrop As R_FrontEnd.R_RadButton
    Friend WithEvents btnCancel As R_FrontEnd.R_RadButton
    Friend WithEvents pbImage As System.Windows.Forms.PictureBox
    Friend WithEvents btnBrowse As R_FrontEnd.R_RadButton
End Class
