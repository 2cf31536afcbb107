<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class R_EmailForm
    Inherits R_FrontEnd.R_FormBase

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
        Me.components = New System.ComponentModel.Container
        Me.R_RadLabel1 = New R_FrontEnd.R_RadLabel(Me.components)
        Me.txtFrom = New R_FrontEnd.R_RadTextBox(Me.components)
        Me.R_RadLabel2 = New R_FrontEnd.R_RadLabel(Me.components)
        Me.R_RadLabel3 = New R_FrontEnd.R_RadLabel(Me.components)
        Me.R_RadLabel4 = New R_FrontEnd.R_RadLabel(Me.components)
        Me.R_RadLabel5 = New R_FrontEnd.R_RadLabel(Me.components)
        Me.txtSubject = New R_FrontEnd.R_RadTextBox(Me.components)
        Me.pnlBody = New Telerik.WinControls.UI.RadPanel
        Me.btnAttachment = New R_FrontEnd.R_RadButton(Me.components)
        Me.R_RadLabel6 = New R_FrontEnd.R_RadLabel(Me.components)
        Me.pnlAttachment = New Telerik.WinControls.UI.RadCollapsiblePanel
        Me.OpenDialog = New System.Windows.Forms.OpenFileDialog
        Me.txtCC = New R_FrontEnd.R_RadTextBox(Me.components)
        Me.txtBCC = New R_FrontEnd.R_RadTextBox(Me.components)
        Me.btnOk = New R_FrontEnd.R_RadButton(Me.components)
        Me.btnCancel = New R_FrontEnd.R_RadButton(Me.components)
        Me.ErrEmpty = New R_FrontEnd.R_ErrorProvider(Me.components)
        Me.lblAttachment = New System.Windows.Forms.Label
        Me.txtTo = New R_FrontEnd.R_RadCheckedDropDownList
        CType(Me.R_RadLabel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFrom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.R_RadLabel2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.R_RadLabel3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.R_RadLabel4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.R_RadLabel5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSubject, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlBody, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnAttachment, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.R_RadLabel6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlAttachment, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBCC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnOk, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrEmpty, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'R_RadLabel1
        '
        Me.R_RadLabel1.AutoSize = False
        Me.R_RadLabel1.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.R_RadLabel1.Location = New System.Drawing.Point(12, 12)
        Me.R_RadLabel1.Name = "R_RadLabel1"
        Me.R_RadLabel1.R_FontType = R_FrontEnd.R_FontTypeEnumeration.eFontType.Reguler
        Me.R_RadLabel1.R_ResourceId = Nothing
        Me.R_RadLabel1.Size = New System.Drawing.Size(62, 18)
        Me.R_RadLabel1.TabIndex = 0
        Me.R_RadLabel1.Text = "Reply To"
        '
        'txtFrom
        '
        Me.txtFrom.Location = New System.Drawing.Point(80, 11)
        Me.txtFrom.Name = "txtFrom"
        Me.txtFrom.R_ConductorGridSource = Nothing
        Me.txtFrom.R_ConductorSource = Nothing
        Me.txtFrom.R_UDT = Nothing
        Me.txtFrom.Size = New System.Drawing.Size(746, 20)
        Me.txtFrom.TabIndex = 0
        '
        'R_RadLabel2
        '
        Me.R_RadLabel2.AutoSize = False
        Me.R_RadLabel2.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.R_RadLabel2.Location = New System.Drawing.Point(12, 36)
        Me.R_RadLabel2.Name = "R_RadLabel2"
        Me.R_RadLabel2.R_FontType = R_FrontEnd.R_FontTypeEnumeration.eFontType.Reguler
        Me.R_RadLabel2.R_ResourceId = Nothing
        Me.R_RadLabel2.Size = New System.Drawing.Size(46, 18)
        Me.R_RadLabel2.TabIndex = 1
        Me.R_RadLabel2.Text = "To"
        '
        'R_RadLabel3
        '
        Me.R_RadLabel3.AutoSize = False
        Me.R_RadLabel3.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.R_RadLabel3.Location = New System.Drawing.Point(12, 84)
        Me.R_RadLabel3.Name = "R_RadLabel3"
        Me.R_RadLabel3.R_FontType = R_FrontEnd.R_FontTypeEnumeration.eFontType.Reguler
        Me.R_RadLabel3.R_ResourceId = Nothing
        Me.R_RadLabel3.Size = New System.Drawing.Size(46, 18)
        Me.R_RadLabel3.TabIndex = 3
        Me.R_RadLabel3.Text = "BCC"
        '
        'R_RadLabel4
        '
        Me.R_RadLabel4.AutoSize = False
        Me.R_RadLabel4.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.R_RadLabel4.Location = New System.Drawing.Point(12, 60)
        Me.R_RadLabel4.Name = "R_RadLabel4"
        Me.R_RadLabel4.R_FontType = R_FrontEnd.R_FontTypeEnumeration.eFontType.Reguler
        Me.R_RadLabel4.R_ResourceId = Nothing
        Me.R_RadLabel4.Size = New System.Drawing.Size(46, 18)
        Me.R_RadLabel4.TabIndex = 2
        Me.R_RadLabel4.Text = "CC"
        '
        'R_RadLabel5
        '
        Me.R_RadLabel5.AutoSize = False
        Me.R_RadLabel5.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.R_RadLabel5.Location = New System.Drawing.Point(12, 108)
        Me.R_RadLabel5.Name = "R_RadLabel5"
        Me.R_RadLabel5.R_FontType = R_FrontEnd.R_FontTypeEnumeration.eFontType.Reguler
        Me.R_RadLabel5.R_ResourceId = Nothing
        Me.R_RadLabel5.Size = New System.Drawing.Size(46, 18)
        Me.R_RadLabel5.TabIndex = 4
        Me.R_RadLabel5.Text = "Subject"
        '
        'txtSubject
        '
        Me.txtSubject.Location = New System.Drawing.Point(80, 107)
        Me.txtSubject.Name = "txtSubject"
        Me.txtSubject.R_ConductorGridSource = Nothing
        Me.txtSubject.R_ConductorSource = Nothing
        Me.txtSubject.R_UDT = Nothing
        Me.txtSubject.Size = New System.Drawing.Size(746, 20)
        Me.txtSubject.TabIndex = 4
        '
        'pnlBody
        '
        Me.pnlBody.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlBody.Location = New System.Drawing.Point(12, 153)
        Me.pnlBody.Name = "pnlBody"
        Me.pnlBody.Size = New System.Drawing.Size(839, 226)
        Me.pnlBody.TabIndex = 5
        '
        'btnAttachment
        '
        Me.btnAttachment.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnAttachment.Location = New System.Drawing.Point(314, 388)
        Me.btnAttachment.Name = "btnAttachment"
        Me.btnAttachment.R_ConductorGridSource = Nothing
        Me.btnAttachment.R_ConductorSource = Nothing
        Me.btnAttachment.R_DescriptionId = Nothing
        Me.btnAttachment.R_ResourceId = Nothing
        Me.btnAttachment.Size = New System.Drawing.Size(132, 24)
        Me.btnAttachment.TabIndex = 6
        Me.btnAttachment.Text = "Add more Attachment"
        '
        'R_RadLabel6
        '
        Me.R_RadLabel6.AutoSize = False
        Me.R_RadLabel6.Font = New System.Drawing.Font("Calibri", 9.0!)
        Me.R_RadLabel6.Location = New System.Drawing.Point(12, 132)
        Me.R_RadLabel6.Name = "R_RadLabel6"
        Me.R_RadLabel6.R_FontType = R_FrontEnd.R_FontTypeEnumeration.eFontType.Reguler
        Me.R_RadLabel6.R_ResourceId = Nothing
        Me.R_RadLabel6.Size = New System.Drawing.Size(64, 18)
        Me.R_RadLabel6.TabIndex = 6
        Me.R_RadLabel6.Text = "Body"
        '
        'pnlAttachment
        '
        Me.pnlAttachment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlAttachment.HeaderText = "Attachments"
        Me.pnlAttachment.IsExpanded = False
        Me.pnlAttachment.Location = New System.Drawing.Point(0, 418)
        Me.pnlAttachment.Name = "pnlAttachment"
        Me.pnlAttachment.OwnerBoundsCache = New System.Drawing.Rectangle(0, 418, 851, 161)
        '
        '
        '
        Me.pnlAttachment.PanelContainer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlAttachment.PanelContainer.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlAttachment.PanelContainer.Size = New System.Drawing.Size(841, 154)
        Me.pnlAttachment.Size = New System.Drawing.Size(851, 21)
        Me.pnlAttachment.TabIndex = 8
        Me.pnlAttachment.Text = "Attachments"
        '
        'OpenDialog
        '
        Me.OpenDialog.Multiselect = True
        Me.OpenDialog.Title = "Attachments - Please Select 1 or more file"
        '
        'txtCC
        '
        Me.txtCC.Location = New System.Drawing.Point(80, 59)
        Me.txtCC.Name = "txtCC"
        Me.txtCC.R_ConductorGridSource = Nothing
        Me.txtCC.R_ConductorSource = Nothing
        Me.txtCC.R_UDT = Nothing
        Me.txtCC.Size = New System.Drawing.Size(746, 20)
        Me.txtCC.TabIndex = 2
        '
        'txtBCC
        '
        Me.txtBCC.Location = New System.Drawing.Point(80, 83)
        Me.txtBCC.Name = "txtBCC"
        Me.txtBCC.R_ConductorGridSource = Nothing
        Me.txtBCC.R_ConductorSource = Nothing
        Me.txtBCC.R_UDT = Nothing
        Me.txtBCC.Size = New System.Drawing.Size(746, 20)
        Me.txtBCC.TabIndex = 3
        '
        'btnOk
        '
        Me.btnOk.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnOk.Location = New System.Drawing.Point(625, 388)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.R_ConductorGridSource = Nothing
        Me.btnOk.R_ConductorSource = Nothing
        Me.btnOk.R_DescriptionId = Nothing
        Me.btnOk.R_ResourceId = Nothing
        Me.btnOk.Size = New System.Drawing.Size(110, 24)
        Me.btnOk.TabIndex = 7
        Me.btnOk.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnCancel.Location = New System.Drawing.Point(741, 388)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.R_ConductorGridSource = Nothing
        Me.btnCancel.R_ConductorSource = Nothing
        Me.btnCancel.R_DescriptionId = Nothing
        Me.btnCancel.R_ResourceId = Nothing
        Me.btnCancel.Size = New System.Drawing.Size(110, 24)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "Cancel"
        '
        'ErrEmpty
        '
        Me.ErrEmpty.ContainerControl = Me
        Me.ErrEmpty.R_ConductorSource = Nothing
        '
        'lblAttachment
        '
        Me.lblAttachment.AutoSize = True
        Me.lblAttachment.Location = New System.Drawing.Point(12, 394)
        Me.lblAttachment.Name = "lblAttachment"
        Me.lblAttachment.Size = New System.Drawing.Size(292, 13)
        Me.lblAttachment.TabIndex = 9
        Me.lblAttachment.Text = "Your document will be sent as attachment automatically"
        '
        'txtTo
        '
        Me.txtTo.Location = New System.Drawing.Point(80, 36)
        Me.txtTo.Name = "txtTo"
        Me.txtTo.R_ConductorGridSource = Nothing
        Me.txtTo.R_ConductorSource = Nothing
        Me.txtTo.Size = New System.Drawing.Size(746, 24)
        Me.txtTo.TabIndex = 1
        '
        'R_EmailForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(852, 446)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtTo)
        Me.Controls.Add(Me.lblAttachment)
        Me.Controls.Add(Me.txtSubject)
        Me.Controls.Add(Me.txtFrom)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.txtBCC)
        Me.Controls.Add(Me.txtCC)
        Me.Controls.Add(Me.pnlAttachment)
        Me.Controls.Add(Me.btnAttachment)
        Me.Controls.Add(Me.R_RadLabel6)
        Me.Controls.Add(Me.pnlBody)
        Me.Controls.Add(Me.R_RadLabel5)
        Me.Controls.Add(Me.R_RadLabel3)
        Me.Controls.Add(Me.R_RadLabel4)
        Me.Controls.Add(Me.R_RadLabel2)
        Me.Controls.Add(Me.R_RadLabel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "R_EmailForm"
        Me.RootElement.ApplyShapeToControl = True
        Me.Text = "Email Form"
        CType(Me.R_RadLabel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFrom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.R_RadLabel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.R_RadLabel3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.R_RadLabel4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.R_RadLabel5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSubject, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlBody, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnAttachment, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.R_RadLabel6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlAttachment, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBCC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnOk, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrEmpty, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents R_RadLabel1 As R_FrontEnd.R_RadLabel
    Friend WithEvents R_RadLabel2 As R_FrontEnd.R_RadLabel
    Friend WithEvents R_RadLabel3 As R_FrontEnd.R_RadLabel
    Friend WithEvents R_RadLabel4 As R_FrontEnd.R_RadLabel
    Friend WithEvents R_RadLabel5 As R_FrontEnd.R_RadLabel
    Friend WithEvents pnlBody As Telerik.WinControls.UI.RadPanel
    Friend WithEvents btnAttachment As R_FrontEnd.R_RadButton
    Friend WithEvents R_RadLabel6 As R_FrontEnd.R_RadLabel
    Friend WithEvents pnlAttachment As Telerik.WinControls.UI.RadCollapsiblePanel
    Friend WithEvents OpenDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents txtFrom As R_FrontEnd.R_RadTextBox
    Friend WithEvents txtSubject As R_FrontEnd.R_RadTextBox
    Friend WithEvents txtCC As R_FrontEnd.R_RadTextBox
    Friend WithEvents txtBCC As R_FrontEnd.R_RadTextBox
    Friend WithEvents btnOk As R_FrontEnd.R_RadButton
    Friend WithEvents btnCancel As R_FrontEnd.R_RadButton
    Friend WithEvents ErrEmpty As R_FrontEnd.R_ErrorProvider
    Friend WithEvents lblAttachment As System.Windows.Forms.Label
    Friend WithEvents txtTo As R_FrontEnd.R_RadCheckedDropDownList
End Class
