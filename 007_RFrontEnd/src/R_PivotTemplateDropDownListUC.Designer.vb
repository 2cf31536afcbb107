<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class R_PivotTemplateDropDownListUC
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
        Me.BSPivotTemplate = New System.Windows.Forms.BindingSource(Me.components)
        Me.R_RadDropDownList1 = New R_FrontEnd.R_RadDropDownList(Me.components)
        CType(Me.BSPivotTemplate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.R_RadDropDownList1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BSPivotTemplate
        '
        Me.BSPivotTemplate.DataSource = GetType(R_Common.R_PivotPar)
        '
        'R_RadDropDownList1
        '
        Me.R_RadDropDownList1.AutoCompleteDisplayMember = Nothing
        Me.R_RadDropDownList1.AutoCompleteValueMember = Nothing
        Me.R_RadDropDownList1.DataSource = Me.BSPivotTemplate
        Me.R_RadDropDownList1.DisplayMember = "CTEMPLATE_ID"
        Me.R_RadDropDownList1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.R_RadDropDownList1.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.R_RadDropDownList1.Location = New System.Drawing.Point(0, 0)
        Me.R_RadDropDownList1.Name = "R_RadDropDownList1"
        Me.R_RadDropDownList1.R_ConductorGridSource = Nothing
        Me.R_RadDropDownList1.R_ConductorSource = Nothing
        Me.R_RadDropDownList1.R_FontType = R_FrontEnd.R_FontTypeEnumeration.eFontType.Reguler
        Me.R_RadDropDownList1.Size = New System.Drawing.Size(200, 20)
        Me.R_RadDropDownList1.TabIndex = 0
        Me.R_RadDropDownList1.Text = "Pivot Template"
        Me.R_RadDropDownList1.ValueMember = "CTEMPLATE_ID"
        '
        'R_PivotTemplateDropDownListUC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.R_RadDropDownList1)
        Me.Name = "R_PivotTemplateDropDownListUC"
        Me.Size = New System.Drawing.Size(200, 25)
        CType(Me.BSPivotTemplate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.R_RadDropDownList1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents BSPivotTemplate As System.Windows.Forms.BindingSource
    Friend WithEvents R_RadDropDownList1 As R_FrontEnd.R_RadDropDownList
End Class
