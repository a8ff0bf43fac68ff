<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmPassword
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents txtPassword As System.Windows.Forms.TextBox
	Public WithEvents lblInstruction As System.Windows.Forms.Label
	Public WithEvents Picture1 As System.Windows.Forms.Label
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.cmdOK = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.txtPassword = New System.Windows.Forms.TextBox
		Me.lblInstruction = New System.Windows.Forms.Label
		Me.Picture1 = New System.Windows.Forms.Label
		Me.SuspendLayout()
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.Text = "Config Password"
		Me.ClientSize = New System.Drawing.Size(222, 112)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.AcceptButton = Me.cmdOK
		Me.CancelButton = Me.cmdCancel
		Me.Name = "frmPassword"
		Me.lblInstruction.Text = "Enter The Config Password"
		Me.lblInstruction.Size = New System.Drawing.Size(214, 18)
		Me.lblInstruction.Location = New System.Drawing.Point(4, 4)
		Me.lblInstruction.TabIndex = 0
		Me.lblInstruction.Name = "lblInstruction"
		Me.txtPassword.Font = New System.Drawing.Font("Wingdings", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
		Me.txtPassword.Size = New System.Drawing.Size(207, 25)
		Me.txtPassword.Location = New System.Drawing.Point(4, 23)
		Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(108)
		Me.txtPassword.TabIndex = 1
		Me.txtPassword.Name = "txtPassword"
		Me.Picture1.Text = "Wrong Password"
		Me.Picture1.ForeColor = System.Drawing.Color.Red
		Me.Picture1.Size = New System.Drawing.Size(207, 18)
		Me.Picture1.Location = New System.Drawing.Point(4, 56)
		Me.Picture1.Visible = False
		Me.Picture1.Name = "Picture1"
		Me.cmdOK.Text = "OK"
		Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.cmdOK.Size = New System.Drawing.Size(100, 24)
		Me.cmdOK.Location = New System.Drawing.Point(4, 84)
		Me.cmdOK.TabIndex = 2
		Me.cmdOK.Name = "cmdOK"
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
		Me.cmdCancel.Location = New System.Drawing.Point(111, 84)
		Me.cmdCancel.TabIndex = 3
		Me.cmdCancel.Name = "cmdCancel"
		Me.Controls.Add(lblInstruction)
		Me.Controls.Add(txtPassword)
		Me.Controls.Add(Picture1)
		Me.Controls.Add(cmdOK)
		Me.Controls.Add(cmdCancel)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
