<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class R_CrystalOption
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
        components = New System.ComponentModel.Container()
        rrrbPrint = New R_RadRadioButton(components)
        rrrbView = New R_RadRadioButton(components)
        R_RadGroupBox1 = New R_RadGroupBox(components)
        rrbProperties = New R_RadButton(components)
        rrtbPrinterName = New R_RadTextBox(components)
        CType(rrrbPrint, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(rrrbView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(R_RadGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        R_RadGroupBox1.SuspendLayout()
        CType(rrbProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(rrtbPrinterName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'rrrbPrint
        '
        rrrbPrint.Font = New System.Drawing.Font("Calibri", 9.0!)
        rrrbPrint.Location = New System.Drawing.Point(5, 45)
        rrrbPrint.Name = "rrrbPrint"
        rrrbPrint.R_ConductorGridSource = Nothing
        rrrbPrint.R_ConductorSource = Nothing
        rrrbPrint.R_FontType = R_FontTypeEnumeration.eFontType.Reguler
        rrrbPrint.R_ResourceId = Nothing
        rrrbPrint.Size = New System.Drawing.Size(55, 18)
        rrrbPrint.TabIndex = 1
        rrrbPrint.Text = "Printer"
        '
        'rrrbView
        '
        rrrbView.Font = New System.Drawing.Font("Calibri", 9.0!)
        rrrbView.Location = New System.Drawing.Point(5, 21)
        rrrbView.Name = "rrrbView"
        rrrbView.R_ConductorGridSource = Nothing
        rrrbView.R_ConductorSource = Nothing
        rrrbView.R_FontType = R_FontTypeEnumeration.eFontType.Reguler
        rrrbView.R_ResourceId = Nothing
        rrrbView.Size = New System.Drawing.Size(55, 18)
        rrrbView.TabIndex = 0
        rrrbView.Text = "Screen"
        '
        'R_RadGroupBox1
        '
        R_RadGroupBox1.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        R_RadGroupBox1.Controls.Add(rrbProperties)
        R_RadGroupBox1.Controls.Add(rrtbPrinterName)
        R_RadGroupBox1.Controls.Add(rrrbPrint)
        R_RadGroupBox1.Controls.Add(rrrbView)
        R_RadGroupBox1.Font = New System.Drawing.Font("Calibri", 9.0!)
        R_RadGroupBox1.HeaderText = "Output to"
        R_RadGroupBox1.Location = New System.Drawing.Point(3, 3)
        R_RadGroupBox1.Name = "R_RadGroupBox1"
        R_RadGroupBox1.R_ConductorGridSource = Nothing
        R_RadGroupBox1.R_ConductorSource = Nothing
        R_RadGroupBox1.R_FontType = R_FontTypeEnumeration.eFontType.Reguler
        R_RadGroupBox1.R_ResourceId = Nothing
        R_RadGroupBox1.Size = New System.Drawing.Size(346, 72)
        R_RadGroupBox1.TabIndex = 2
        R_RadGroupBox1.Text = "Output to"
        '
        'rrbProperties
        '
        rrbProperties.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Bold)
        rrbProperties.Location = New System.Drawing.Point(230, 41)
        rrbProperties.Name = "rrbProperties"
        rrbProperties.R_ConductorGridSource = Nothing
        rrbProperties.R_ConductorSource = Nothing
        rrbProperties.R_DescriptionId = Nothing
        rrbProperties.R_ResourceId = Nothing
        rrbProperties.Size = New System.Drawing.Size(110, 24)
        rrbProperties.TabIndex = 2
        rrbProperties.Text = "Properties"
        '
        'rrtbPrinterName
        '
        rrtbPrinterName.Location = New System.Drawing.Point(81, 43)
        rrtbPrinterName.Name = "rrtbPrinterName"
        rrtbPrinterName.R_ConductorGridSource = Nothing
        rrtbPrinterName.R_ConductorSource = Nothing
        rrtbPrinterName.R_UDT = Nothing
        rrtbPrinterName.ReadOnly = True
        rrtbPrinterName.Size = New System.Drawing.Size(143, 20)
        rrtbPrinterName.TabIndex = 2
        rrtbPrinterName.TabStop = False
        '
        'R_CrystalOption
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(R_RadGroupBox1)
        Me.Name = "R_CrystalOption"
        Me.Size = New System.Drawing.Size(352, 79)
        CType(rrrbPrint, System.ComponentModel.ISupportInitialize).EndInit()
        CType(rrrbView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(R_RadGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        R_RadGroupBox1.ResumeLayout(False)
        R_RadGroupBox1.PerformLayout()
        CType(rrbProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(rrtbPrinterName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rrrbPrint As R_RadRadioButton
    Friend WithEvents rrrbView As R_RadRadioButton
    Friend WithEvents R_RadGroupBox1 As R_RadGroupBox
    Friend WithEvents rrbProperties As R_RadButton
    Friend WithEvents rrtbPrinterName As R_RadTextBox
End Class
