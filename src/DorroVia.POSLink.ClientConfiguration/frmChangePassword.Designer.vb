<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmChangePassword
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
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents cmdAccept As System.Windows.Forms.Button
	Public WithEvents txtPasswordVerify As System.Windows.Forms.TextBox
	Public WithEvents txtPassword As System.Windows.Forms.TextBox
	Public WithEvents lblInstruction As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmChangePassword))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cmdAccept = New System.Windows.Forms.Button
		Me.txtPasswordVerify = New System.Windows.Forms.TextBox
		Me.txtPassword = New System.Windows.Forms.TextBox
		Me.lblInstruction = New System.Windows.Forms.Label
		Me.SuspendLayout()
		Me.ToolTip1.Active = True
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.Text = "Change Password"
		Me.ClientSize = New System.Drawing.Size(222, 112)
		Me.Location = New System.Drawing.Point(3, 21)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ControlBox = True
		Me.Enabled = True
		Me.KeyPreview = False
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.HelpButton = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		Me.Name = "frmChangePassword"
		Me.cmdAccept.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdAccept.Text = "Accept Change"
		Me.cmdAccept.Size = New System.Drawing.Size(119, 24)
		Me.cmdAccept.Location = New System.Drawing.Point(52, 84)
		Me.cmdAccept.TabIndex = 3
		Me.cmdAccept.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdAccept.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAccept.CausesValidation = True
		Me.cmdAccept.Enabled = True
		Me.cmdAccept.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAccept.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdAccept.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAccept.TabStop = True
		Me.cmdAccept.Name = "cmdAccept"
		Me.txtPasswordVerify.AutoSize = False
		Me.txtPasswordVerify.Font = New System.Drawing.Font("Wingdings", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
		Me.txtPasswordVerify.Size = New System.Drawing.Size(207, 29)
		Me.txtPasswordVerify.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.txtPasswordVerify.Location = New System.Drawing.Point(4, 51)
		Me.txtPasswordVerify.PasswordChar = Global.Microsoft.VisualBasic.ChrW(108)
		Me.txtPasswordVerify.TabIndex = 2
		Me.txtPasswordVerify.AcceptsReturn = True
		Me.txtPasswordVerify.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.txtPasswordVerify.BackColor = System.Drawing.SystemColors.Window
		Me.txtPasswordVerify.CausesValidation = True
		Me.txtPasswordVerify.Enabled = True
		Me.txtPasswordVerify.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtPasswordVerify.HideSelection = True
		Me.txtPasswordVerify.ReadOnly = False
		Me.txtPasswordVerify.MaxLength = 0
		Me.txtPasswordVerify.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtPasswordVerify.MultiLine = False
		Me.txtPasswordVerify.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtPasswordVerify.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.txtPasswordVerify.TabStop = True
		Me.txtPasswordVerify.Visible = True
		Me.txtPasswordVerify.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.txtPasswordVerify.Name = "txtPasswordVerify"
		Me.txtPassword.AutoSize = False
		Me.txtPassword.Font = New System.Drawing.Font("Wingdings", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
		Me.txtPassword.Size = New System.Drawing.Size(207, 25)
		Me.txtPassword.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.txtPassword.Location = New System.Drawing.Point(4, 23)
		Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(108)
		Me.txtPassword.TabIndex = 1
		Me.txtPassword.AcceptsReturn = True
		Me.txtPassword.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.txtPassword.BackColor = System.Drawing.SystemColors.Window
		Me.txtPassword.CausesValidation = True
		Me.txtPassword.Enabled = True
		Me.txtPassword.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtPassword.HideSelection = True
		Me.txtPassword.ReadOnly = False
		Me.txtPassword.MaxLength = 0
		Me.txtPassword.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtPassword.MultiLine = False
		Me.txtPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtPassword.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.txtPassword.TabStop = True
		Me.txtPassword.Visible = True
		Me.txtPassword.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.txtPassword.Name = "txtPassword"
		Me.lblInstruction.Text = "Enter The New Password Twice To Change"
		Me.lblInstruction.Size = New System.Drawing.Size(220, 18)
		Me.lblInstruction.Location = New System.Drawing.Point(4, 4)
		Me.lblInstruction.TabIndex = 0
		Me.lblInstruction.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblInstruction.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblInstruction.BackColor = System.Drawing.SystemColors.Control
		Me.lblInstruction.Enabled = True
		Me.lblInstruction.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblInstruction.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblInstruction.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblInstruction.UseMnemonic = True
		Me.lblInstruction.Visible = True
		Me.lblInstruction.AutoSize = False
		Me.lblInstruction.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblInstruction.Name = "lblInstruction"
		Me.Controls.Add(cmdAccept)
		Me.Controls.Add(txtPasswordVerify)
		Me.Controls.Add(txtPassword)
		Me.Controls.Add(lblInstruction)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
