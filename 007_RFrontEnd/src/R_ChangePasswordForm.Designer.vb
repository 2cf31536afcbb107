<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class R_ChangePasswordForm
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
        Me.R_RadLabel4 = New R_FrontEnd.R_RadLabel(Me.components)
        Me.R_RadLabel2 = New R_FrontEnd.R_RadLabel(Me.components)
        Me.R_RadLabel1 = New R_FrontEnd.R_RadLabel(Me.components)
        Me.btnCancel = New R_FrontEnd.R_RadButton(Me.components)
        Me.btnOK = New R_FrontEnd.R_RadButton(Me.components)
        Me.txtOld = New R_FrontEnd.R_RadPasswordBox()
        Me.txtNew = New R_FrontEnd.R_RadPasswordBox()
        Me.txtRepeat = New R_FrontEnd.R_RadPasswordBox()
        CType(Me.R_RadLabel4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.R_RadLabel2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.R_RadLabel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnOK, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtOld, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNew, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtRepeat, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'R_RadLabel4
        '
        Me.R_RadLabel4.AutoSize = False
        Me.R_RadLabel4.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.R_RadLabel4.Location = New System.Drawing.Point(26, 84)
        Me.R_RadLabel4.Name = "R_RadLabel4"
        Me.R_RadLabel4.R_FontType = R_FrontEnd.R_FontTypeEnumeration.eFontType.Reguler
        Me.R_RadLabel4.R_ResourceId = Nothing
        Me.R_RadLabel4.Size = New System.Drawing.Size(123, 18)
        Me.R_RadLabel4.TabIndex = 5
        Me.R_RadLabel4.Text = "Repeat New Password"
        '
        'R_RadLabel2
        '
        Me.R_RadLabel2.AutoSize = False
        Me.R_RadLabel2.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.R_RadLabel2.Location = New System.Drawing.Point(26, 55)
        Me.R_RadLabel2.Name = "R_RadLabel2"
        Me.R_RadLabel2.R_FontType = R_FrontEnd.R_FontTypeEnumeration.eFontType.Reguler
        Me.R_RadLabel2.R_ResourceId = Nothing
        Me.R_RadLabel2.Size = New System.Drawing.Size(100, 18)
        Me.R_RadLabel2.TabIndex = 4
        Me.R_RadLabel2.Text = "New Password"
        '
        'R_RadLabel1
        '
        Me.R_RadLabel1.AutoSize = False
        Me.R_RadLabel1.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.R_RadLabel1.Location = New System.Drawing.Point(26, 26)
        Me.R_RadLabel1.Name = "R_RadLabel1"
        Me.R_RadLabel1.R_FontType = R_FrontEnd.R_FontTypeEnumeration.eFontType.Reguler
        Me.R_RadLabel1.R_ResourceId = Nothing
        Me.R_RadLabel1.Size = New System.Drawing.Size(100, 18)
        Me.R_RadLabel1.TabIndex = 3
        Me.R_RadLabel1.Text = "Old Password"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnCancel.Location = New System.Drawing.Point(326, 115)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.R_ConductorGridSource = Nothing
        Me.btnCancel.R_ConductorSource = Nothing
        Me.btnCancel.R_FontType = R_FrontEnd.R_FontTypeEnumeration.eFontType.Reguler
        Me.btnCancel.R_ResourceId = Nothing
        Me.btnCancel.Size = New System.Drawing.Size(110, 24)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "Cancel"
        '
        'btnOK
        '
        Me.btnOK.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnOK.Location = New System.Drawing.Point(210, 115)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.R_ConductorGridSource = Nothing
        Me.btnOK.R_ConductorSource = Nothing
        Me.btnOK.R_FontType = R_FrontEnd.R_FontTypeEnumeration.eFontType.Reguler
        Me.btnOK.R_ResourceId = Nothing
        Me.btnOK.Size = New System.Drawing.Size(110, 24)
        Me.btnOK.TabIndex = 9
        Me.btnOK.Text = "OK"
        '
        'txtOld
        '
        Me.txtOld.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.txtOld.Location = New System.Drawing.Point(155, 19)
        Me.txtOld.Name = "txtOld"
        Me.txtOld.PasswordChar = Global.Microsoft.VisualBasic.ChrW(8226)
        Me.txtOld.R_ConductorGridSource = Nothing
        Me.txtOld.R_ConductorSource = Nothing
        Me.txtOld.R_UDT = Nothing
        Me.txtOld.Size = New System.Drawing.Size(211, 25)
        Me.txtOld.TabIndex = 1
        '
        'txtNew
        '
        Me.txtNew.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.txtNew.Location = New System.Drawing.Point(155, 48)
        Me.txtNew.Name = "txtNew"
        Me.txtNew.PasswordChar = Global.Microsoft.VisualBasic.ChrW(8226)
        Me.txtNew.R_ConductorGridSource = Nothing
        Me.txtNew.R_ConductorSource = Nothing
        Me.txtNew.R_UDT = Nothing
        Me.txtNew.Size = New System.Drawing.Size(211, 25)
        Me.txtNew.TabIndex = 2
        '
        'txtRepeat
        '
        Me.txtRepeat.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.txtRepeat.Location = New System.Drawing.Point(155, 77)
        Me.txtRepeat.Name = "txtRepeat"
        Me.txtRepeat.PasswordChar = Global.Microsoft.VisualBasic.ChrW(8226)
        Me.txtRepeat.R_ConductorGridSource = Nothing
        Me.txtRepeat.R_ConductorSource = Nothing
        Me.txtRepeat.R_UDT = Nothing
        Me.txtRepeat.Size = New System.Drawing.Size(211, 25)
        Me.txtRepeat.TabIndex = 3
        '
        'ChangePass
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(448, 145)
        Me.Controls.Add(Me.txtRepeat)
        Me.Controls.Add(Me.txtNew)
        Me.Controls.Add(Me.txtOld)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.R_RadLabel4)
        Me.Controls.Add(Me.R_RadLabel2)
        Me.Controls.Add(Me.R_RadLabel1)
        Me.Name = "ChangePass"
        Me.RootElement.ApplyShapeToControl = True
        Me.Text = "Change password"
        CType(Me.R_RadLabel4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.R_RadLabel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.R_RadLabel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnOK, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtOld, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNew, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtRepeat, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents R_RadLabel4 As R_RadLabel
    Friend WithEvents R_RadLabel2 As R_RadLabel
    Friend WithEvents R_RadLabel1 As R_RadLabel
    Friend WithEvents btnCancel As R_RadButton
    Friend WithEvents btnOK As R_RadButton
    Friend WithEvents txtOld As R_RadPasswordBox
    Friend WithEvents txtNew As R_RadPasswordBox
    Friend WithEvents txtRepeat As R_RadPasswordBox
End Class
