<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class R_CrystalOptionButton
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
        Me.components = New System.ComponentModel.Container()
        Me.R_CrystalButton1 = New R_FrontEnd.R_CrystalButton(Me.components)
        Me.R_CrystalOption1 = New R_FrontEnd.R_CrystalOption()
        CType(Me.R_CrystalButton1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.R_CrystalOption1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'R_CrystalButton1
        '
        Me.R_CrystalButton1.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Bold)
        Me.R_CrystalButton1.Location = New System.Drawing.Point(358, 3)
        Me.R_CrystalButton1.Name = "R_CrystalButton1"
        Me.R_CrystalButton1.R_ConductorGridSource = Nothing
        Me.R_CrystalButton1.R_ConductorSource = Nothing
        Me.R_CrystalButton1.R_CrystalOption = Me.R_CrystalOption1
        Me.R_CrystalButton1.R_FontType = R_FrontEnd.R_FontTypeEnumeration.eFontType.Reguler
        Me.R_CrystalButton1.R_ReportTitle = Nothing
        Me.R_CrystalButton1.R_ResourceId = Nothing
        Me.R_CrystalButton1.R_Text = R_eText.R_TextCrystalButton.Ok
        Me.R_CrystalButton1.Size = New System.Drawing.Size(110, 76)
        Me.R_CrystalButton1.TabIndex = 1
        Me.R_CrystalButton1.Text = "R_CrystalButton1"
        '
        'R_CrystalOption1
        '
        Me.R_CrystalOption1.Location = New System.Drawing.Point(0, 0)
        Me.R_CrystalOption1.Name = "R_CrystalOption1"
        Me.R_CrystalOption1.Size = New System.Drawing.Size(352, 79)
        Me.R_CrystalOption1.TabIndex = 0
        '
        'R_CrystalOptionButton
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.R_CrystalButton1)
        Me.Controls.Add(Me.R_CrystalOption1)
        Me.Name = "R_CrystalOptionButton"
        Me.Size = New System.Drawing.Size(474, 84)
        CType(Me.R_CrystalButton1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.R_CrystalOption1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents R_CrystalOption1 As R_FrontEnd.R_CrystalOption
    Friend WithEvents R_CrystalButton1 As R_FrontEnd.R_CrystalButton

End Class
