<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class R_MailMergeForm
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
        Me.bsCmbTemplate = New System.Windows.Forms.BindingSource(Me.components)
        Me.bsData = New System.Windows.Forms.BindingSource(Me.components)
        Me.richTxtView = New R_FrontEnd.R_RadRichTextEditor()
        Me.btnCancel = New R_FrontEnd.R_RadButton(Me.components)
        Me.btnOK = New R_FrontEnd.R_RadButton(Me.components)
        CType(Me.bsCmbTemplate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.richTxtView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnOK, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'richTxtView
        '
        Me.richTxtView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.richTxtView.BorderColor = System.Drawing.Color.FromArgb(CType(CType(156, Byte), Integer), CType(CType(189, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.richTxtView.Location = New System.Drawing.Point(12, 12)
        Me.richTxtView.Name = "richTxtView"
        Me.richTxtView.R_ConductorGridSource = Nothing
        Me.richTxtView.R_ConductorSource = Nothing
        Me.richTxtView.SelectionFill = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(158, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.richTxtView.Size = New System.Drawing.Size(525, 430)
        Me.richTxtView.TabIndex = 3
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(427, 448)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.R_ConductorGridSource = Nothing
        Me.btnCancel.R_ConductorSource = Nothing
        Me.btnCancel.R_DescriptionId = Nothing
        Me.btnCancel.R_ResourceId = Nothing
        Me.btnCancel.Size = New System.Drawing.Size(110, 24)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(311, 448)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.R_ConductorGridSource = Nothing
        Me.btnOK.R_ConductorSource = Nothing
        Me.btnOK.R_DescriptionId = Nothing
        Me.btnOK.R_ResourceId = Nothing
        Me.btnOK.Size = New System.Drawing.Size(110, 24)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "OK"
        '
        'R_MailMergeForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(549, 484)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.richTxtView)
        Me.Name = "R_MailMergeForm"
        Me.RootElement.ApplyShapeToControl = True
        CType(Me.bsCmbTemplate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.richTxtView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnOK, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents bsCmbTemplate As System.Windows.Forms.BindingSource
    Friend WithEvents bsData As System.Windows.Forms.BindingSource
    Friend WithEvents richTxtView As R_FrontEnd.R_RadRichTextEditor
    Friend WithEvents btnCancel As R_FrontEnd.R_RadButton
    Friend WithEvents btnOK As R_FrontEnd.R_RadButton
End Class
