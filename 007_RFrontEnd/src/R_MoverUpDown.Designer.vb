<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class R_MoverUpDown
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
        Me.rrbAddAll = New R_FrontEnd.R_RadButton(Me.components)
        Me.rrbRemoveAll = New R_FrontEnd.R_RadButton(Me.components)
        Me.rrbRemove = New R_FrontEnd.R_RadButton(Me.components)
        Me.rrbAdd = New R_FrontEnd.R_RadButton(Me.components)
        CType(Me.rrbAddAll, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rrbRemoveAll, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rrbRemove, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rrbAdd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'rrbAddAll
        '
        Me.rrbAddAll.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.rrbAddAll.Image = My.Resources.Resources._7_double_down
        Me.rrbAddAll.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.rrbAddAll.Location = New System.Drawing.Point(3, 3)
        Me.rrbAddAll.Name = "rrbAddAll"
        Me.rrbAddAll.R_ConductorGridSource = Nothing
        Me.rrbAddAll.R_ConductorSource = Nothing
        Me.rrbAddAll.R_FontType = R_FrontEnd.R_FontTypeEnumeration.eFontType.Reguler
        Me.rrbAddAll.R_ResourceId = Nothing
        Me.rrbAddAll.Size = New System.Drawing.Size(40, 40)
        Me.rrbAddAll.TabIndex = 0
        '
        'rrbRemoveAll
        '
        Me.rrbRemoveAll.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.rrbRemoveAll.Image = My.Resources.Resources._8_double_up
        Me.rrbRemoveAll.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.rrbRemoveAll.Location = New System.Drawing.Point(157, 3)
        Me.rrbRemoveAll.Name = "rrbRemoveAll"
        Me.rrbRemoveAll.R_ConductorGridSource = Nothing
        Me.rrbRemoveAll.R_ConductorSource = Nothing
        Me.rrbRemoveAll.R_FontType = R_FrontEnd.R_FontTypeEnumeration.eFontType.Reguler
        Me.rrbRemoveAll.R_ResourceId = Nothing
        Me.rrbRemoveAll.Size = New System.Drawing.Size(40, 40)
        Me.rrbRemoveAll.TabIndex = 3
        '
        'rrbRemove
        '
        Me.rrbRemove.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.rrbRemove.Image = My.Resources.Resources._3_up
        Me.rrbRemove.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.rrbRemove.Location = New System.Drawing.Point(111, 3)
        Me.rrbRemove.Name = "rrbRemove"
        Me.rrbRemove.R_ConductorGridSource = Nothing
        Me.rrbRemove.R_ConductorSource = Nothing
        Me.rrbRemove.R_FontType = R_FrontEnd.R_FontTypeEnumeration.eFontType.Reguler
        Me.rrbRemove.R_ResourceId = Nothing
        Me.rrbRemove.Size = New System.Drawing.Size(40, 40)
        Me.rrbRemove.TabIndex = 2
        '
        'rrbAdd
        '
        Me.rrbAdd.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.rrbAdd.Image = My.Resources.Resources._4_down
        Me.rrbAdd.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.rrbAdd.Location = New System.Drawing.Point(49, 3)
        Me.rrbAdd.Name = "rrbAdd"
        Me.rrbAdd.R_ConductorGridSource = Nothing
        Me.rrbAdd.R_ConductorSource = Nothing
        Me.rrbAdd.R_FontType = R_FrontEnd.R_FontTypeEnumeration.eFontType.Reguler
        Me.rrbAdd.R_ResourceId = Nothing
        Me.rrbAdd.Size = New System.Drawing.Size(40, 40)
        Me.rrbAdd.TabIndex = 1
        '
        'R_MoverUpDown
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.rrbRemoveAll)
        Me.Controls.Add(Me.rrbRemove)
        Me.Controls.Add(Me.rrbAdd)
        Me.Controls.Add(Me.rrbAddAll)
        Me.Name = "R_MoverUpDown"
        Me.Size = New System.Drawing.Size(201, 47)
        CType(Me.rrbAddAll, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rrbRemoveAll, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rrbRemove, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rrbAdd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rrbAddAll As R_FrontEnd.R_RadButton
    Friend WithEvents rrbAdd As R_FrontEnd.R_RadButton
    Friend WithEvents rrbRemoveAll As R_FrontEnd.R_RadButton
    Friend WithEvents rrbRemove As R_FrontEnd.R_RadButton

End Class
