Imports R_FrontEnd
Namespace Global.R_FrontEnd
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class R_MoverUnbound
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
        Me.btnBottom = New TallaTec.R_RadButton(Me.components)
        Me.btnDown = New TallaTec.R_RadButton(Me.components)
        Me.btnUp = New TallaTec.R_RadButton(Me.components)
        Me.btnTop = New TallaTec.R_RadButton(Me.components)
        CType(Me.btnBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnUp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnTop, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnBottom
        '
        Me.btnBottom.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.btnBottom.Image = My.Resources.Resources._10_end
        Me.btnBottom.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnBottom.Location = New System.Drawing.Point(3, 154)
        Me.btnBottom.Name = "btnBottom"
        Me.btnBottom.R_ConductorGridSource = Nothing
        Me.btnBottom.R_ConductorSource = Nothing
        Me.btnBottom.R_FontType = TallaTec.R_FontTypeEnumeration.eFontType.Reguler
        Me.btnBottom.R_ResourceId = Nothing
        Me.btnBottom.Size = New System.Drawing.Size(40, 40)
        Me.btnBottom.TabIndex = 3
        '
        'btnDown
        '
        Me.btnDown.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.btnDown.Image = My.Resources.Resources._4_down
        Me.btnDown.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnDown.Location = New System.Drawing.Point(3, 108)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.R_ConductorGridSource = Nothing
        Me.btnDown.R_ConductorSource = Nothing
        Me.btnDown.R_FontType = TallaTec.R_FontTypeEnumeration.eFontType.Reguler
        Me.btnDown.R_ResourceId = Nothing
        Me.btnDown.Size = New System.Drawing.Size(40, 40)
        Me.btnDown.TabIndex = 2
        '
        'btnUp
        '
        Me.btnUp.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.btnUp.Image = My.Resources.Resources._3_up
        Me.btnUp.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnUp.Location = New System.Drawing.Point(3, 49)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.R_ConductorGridSource = Nothing
        Me.btnUp.R_ConductorSource = Nothing
        Me.btnUp.R_FontType = TallaTec.R_FontTypeEnumeration.eFontType.Reguler
        Me.btnUp.R_ResourceId = Nothing
        Me.btnUp.Size = New System.Drawing.Size(40, 40)
        Me.btnUp.TabIndex = 1
        '
        'btnTop
        '
        Me.btnTop.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.btnTop.Image = My.Resources.Resources._9_first
        Me.btnTop.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnTop.Location = New System.Drawing.Point(3, 3)
        Me.btnTop.Name = "btnTop"
        Me.btnTop.R_ConductorGridSource = Nothing
        Me.btnTop.R_ConductorSource = Nothing
        Me.btnTop.R_FontType = TallaTec.R_FontTypeEnumeration.eFontType.Reguler
        Me.btnTop.R_ResourceId = Nothing
        Me.btnTop.Size = New System.Drawing.Size(40, 40)
        Me.btnTop.TabIndex = 0
        Me.btnTop.Tag = ""
        Me.btnTop.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'R_MoverUnbound
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnBottom)
        Me.Controls.Add(Me.btnDown)
        Me.Controls.Add(Me.btnUp)
        Me.Controls.Add(Me.btnTop)
        Me.Name = "R_MoverUnbound"
        Me.Size = New System.Drawing.Size(46, 197)
        CType(Me.btnBottom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnUp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnTop, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnTop As TallaTec.R_RadButton
    Friend WithEvents btnUp As TallaTec.R_RadButton
    Friend WithEvents btnDown As TallaTec.R_RadButton
    Friend WithEvents btnBottom As TallaTec.R_RadButton

End Class
End Namespace
