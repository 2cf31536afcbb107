<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class R_FormBase
	Inherits Telerik.WinControls.UI.RadForm

	'Form overrides dispose to clean up the component list.
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
			GC.Collect()
			GC.WaitForPendingFinalizers()
			GC.Collect()
		End Try
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.HPSollania = New System.Windows.Forms.HelpProvider()
		CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'R_FormBase
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
		Me.ClientSize = New System.Drawing.Size(1277, 575)
		Me.Name = "R_FormBase"
		Me.RootElement.ApplyShapeToControl = True
		Me.Text = "R_FormBase"
		CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub

	Friend WithEvents HPSollania As System.Windows.Forms.HelpProvider
End Class
