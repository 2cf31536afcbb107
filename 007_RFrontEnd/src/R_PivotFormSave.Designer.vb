<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class R_PivotFormSave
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
        Me.rrtbSaveAs = New R_RadTextBox(Me.components)
        Me.rrccbBroadcast = New R_RadCheckBox(Me.components)
        Me.rrbSaveAs = New R_RadButton(Me.components)
        Me.btnCancel = New R_RadButton(Me.components)
        Me.R_RadLabel1 = New R_RadLabel(Me.components)
        CType(Me.rrtbSaveAs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rrccbBroadcast, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rrbSaveAs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.R_RadLabel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'rrtbSaveAs
        '
        Me.rrtbSaveAs.Location = New System.Drawing.Point(92, 12)
        Me.rrtbSaveAs.Name = "rrtbSaveAs"
        Me.rrtbSaveAs.R_ConductorGridSource = Nothing
        Me.rrtbSaveAs.R_ConductorSource = Nothing
        Me.rrtbSaveAs.R_UDT = Nothing
        Me.rrtbSaveAs.Size = New System.Drawing.Size(226, 20)
        Me.rrtbSaveAs.TabIndex = 0
        '
        'rrccbBroadcast
        '
        Me.rrccbBroadcast.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.rrccbBroadcast.Location = New System.Drawing.Point(92, 38)
        Me.rrccbBroadcast.Name = "rrccbBroadcast"
        Me.rrccbBroadcast.R_ConductorGridSource = Nothing
        Me.rrccbBroadcast.R_ConductorSource = Nothing
        Me.rrccbBroadcast.R_FontType = R_FontTypeEnumeration.eFontType.Reguler
        Me.rrccbBroadcast.R_ResourceId = "BroadcastTemplate"
        Me.rrccbBroadcast.Size = New System.Drawing.Size(71, 18)
        Me.rrccbBroadcast.TabIndex = 1
        Me.rrccbBroadcast.Text = "Broadcast"
        '
        'rrbSaveAs
        '
        Me.rrbSaveAs.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Bold)
        Me.rrbSaveAs.Location = New System.Drawing.Point(92, 68)
        Me.rrbSaveAs.Name = "rrbSaveAs"
        Me.rrbSaveAs.R_ConductorGridSource = Nothing
        Me.rrbSaveAs.R_ConductorSource = Nothing
        Me.rrbSaveAs.R_DescriptionId = Nothing
        Me.rrbSaveAs.R_ResourceId = "Save"
        Me.rrbSaveAs.Size = New System.Drawing.Size(107, 24)
        Me.rrbSaveAs.TabIndex = 2
        Me.rrbSaveAs.Text = "Save"
        '
        'btnCancel
        '
        Me.btnCancel.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnCancel.Location = New System.Drawing.Point(211, 68)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.R_ConductorGridSource = Nothing
        Me.btnCancel.R_ConductorSource = Nothing
        Me.btnCancel.R_DescriptionId = Nothing
        Me.btnCancel.R_ResourceId = "Cancel"
        Me.btnCancel.Size = New System.Drawing.Size(107, 24)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        '
        'R_RadLabel1
        '
        Me.R_RadLabel1.AutoSize = False
        Me.R_RadLabel1.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.R_RadLabel1.Location = New System.Drawing.Point(12, 12)
        Me.R_RadLabel1.Name = "R_RadLabel1"
        Me.R_RadLabel1.R_FontType = R_FontTypeEnumeration.eFontType.Reguler
        Me.R_RadLabel1.R_ResourceId = "SaveAs"
        Me.R_RadLabel1.Size = New System.Drawing.Size(74, 18)
        Me.R_RadLabel1.TabIndex = 4
        Me.R_RadLabel1.Text = "Save as:"
        '
        'R_PivotFormSave
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(330, 104)
        Me.Controls.Add(Me.R_RadLabel1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.rrbSaveAs)
        Me.Controls.Add(Me.rrccbBroadcast)
        Me.Controls.Add(Me.rrtbSaveAs)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "R_PivotFormSave"
        Me.RootElement.ApplyShapeToControl = True
        Me.Text = "Save Pivot"
        CType(Me.rrtbSaveAs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rrccbBroadcast, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rrbSaveAs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.R_RadLabel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rrtbSaveAs As R_RadTextBox
    Friend WithEvents rrccbBroadcast As R_RadCheckBox
    Friend WithEvents rrbSaveAs As R_RadButton
    Friend WithEvents btnCancel As R_RadButton
    Friend WithEvents R_RadLabel1 As R_RadLabel
End Class
