<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Public WithEvents tmrLicenseCheck As System.Windows.Forms.Timer
    Public WithEvents tmrBlink As System.Windows.Forms.Timer
    Public WithEvents tmrScanCountDown As System.Windows.Forms.Timer
    Public WithEvents butCheckOrders As System.Windows.Forms.Button
    Public WithEvents tmrCheckOrders As System.Windows.Forms.Timer
    Public WithEvents rtMsgLog As System.Windows.Forms.RichTextBox
    Public WithEvents lblVersion As System.Windows.Forms.Label
    Public WithEvents lblerroff As System.Windows.Forms.Label
    Public WithEvents lblBusy As System.Windows.Forms.Label
    Public WithEvents lblIdle As System.Windows.Forms.Label
    Public WithEvents lblStatusLabel As System.Windows.Forms.Label
    Public WithEvents lblError As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.tmrLicenseCheck = New System.Windows.Forms.Timer(Me.components)
        Me.tmrBlink = New System.Windows.Forms.Timer(Me.components)
        Me.tmrScanCountDown = New System.Windows.Forms.Timer(Me.components)
        Me.butCheckOrders = New System.Windows.Forms.Button()
        Me.tmrCheckOrders = New System.Windows.Forms.Timer(Me.components)
        Me.rtMsgLog = New System.Windows.Forms.RichTextBox()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.lblerroff = New System.Windows.Forms.Label()
        Me.lblBusy = New System.Windows.Forms.Label()
        Me.lblIdle = New System.Windows.Forms.Label()
        Me.lblStatusLabel = New System.Windows.Forms.Label()
        Me.lblError = New System.Windows.Forms.Label()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.lblTimeToNextScan = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'tmrLicenseCheck
        '
        Me.tmrLicenseCheck.Interval = 60000
        '
        'tmrBlink
        '
        Me.tmrBlink.Enabled = True
        Me.tmrBlink.Interval = 500
        '
        'tmrScanCountDown
        '
        Me.tmrScanCountDown.Interval = 1000
        '
        'butCheckOrders
        '
        Me.butCheckOrders.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butCheckOrders.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.butCheckOrders.Cursor = System.Windows.Forms.Cursors.Default
        Me.butCheckOrders.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butCheckOrders.ForeColor = System.Drawing.SystemColors.ControlText
        Me.butCheckOrders.Location = New System.Drawing.Point(240, 208)
        Me.butCheckOrders.Name = "butCheckOrders"
        Me.butCheckOrders.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.butCheckOrders.Size = New System.Drawing.Size(169, 25)
        Me.butCheckOrders.TabIndex = 1
        Me.butCheckOrders.Text = "Check for new orders"
        Me.butCheckOrders.UseVisualStyleBackColor = False
        Me.butCheckOrders.Visible = False
        '
        'tmrCheckOrders
        '
        Me.tmrCheckOrders.Interval = 1000
        '
        'rtMsgLog
        '
        Me.rtMsgLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtMsgLog.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtMsgLog.Location = New System.Drawing.Point(8, 24)
        Me.rtMsgLog.Name = "rtMsgLog"
        Me.rtMsgLog.Size = New System.Drawing.Size(641, 177)
        Me.rtMsgLog.TabIndex = 0
        Me.rtMsgLog.Text = ""
        '
        'lblVersion
        '
        Me.lblVersion.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblVersion.BackColor = System.Drawing.SystemColors.Control
        Me.lblVersion.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblVersion.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersion.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblVersion.Location = New System.Drawing.Point(514, 0)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblVersion.Size = New System.Drawing.Size(127, 17)
        Me.lblVersion.TabIndex = 9
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblerroff
        '
        Me.lblerroff.BackColor = System.Drawing.Color.White
        Me.lblerroff.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblerroff.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblerroff.ForeColor = System.Drawing.Color.Blue
        Me.lblerroff.Location = New System.Drawing.Point(559, 210)
        Me.lblerroff.Name = "lblerroff"
        Me.lblerroff.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblerroff.Size = New System.Drawing.Size(90, 17)
        Me.lblerroff.TabIndex = 8
        Me.lblerroff.Visible = False
        '
        'lblBusy
        '
        Me.lblBusy.BackColor = System.Drawing.Color.White
        Me.lblBusy.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBusy.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBusy.ForeColor = System.Drawing.Color.Blue
        Me.lblBusy.Location = New System.Drawing.Point(88, 0)
        Me.lblBusy.Name = "lblBusy"
        Me.lblBusy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBusy.Size = New System.Drawing.Size(81, 17)
        Me.lblBusy.TabIndex = 7
        Me.lblBusy.Text = "BUSY"
        Me.lblBusy.Visible = False
        '
        'lblIdle
        '
        Me.lblIdle.BackColor = System.Drawing.Color.White
        Me.lblIdle.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblIdle.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIdle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblIdle.Location = New System.Drawing.Point(88, 0)
        Me.lblIdle.Name = "lblIdle"
        Me.lblIdle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblIdle.Size = New System.Drawing.Size(81, 17)
        Me.lblIdle.TabIndex = 6
        Me.lblIdle.Text = "IDLE"
        Me.lblIdle.Visible = False
        '
        'lblStatusLabel
        '
        Me.lblStatusLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblStatusLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStatusLabel.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatusLabel.ForeColor = System.Drawing.Color.Black
        Me.lblStatusLabel.Location = New System.Drawing.Point(0, 0)
        Me.lblStatusLabel.Name = "lblStatusLabel"
        Me.lblStatusLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStatusLabel.Size = New System.Drawing.Size(81, 17)
        Me.lblStatusLabel.TabIndex = 5
        Me.lblStatusLabel.Text = "STATUS:"
        Me.lblStatusLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblError
        '
        Me.lblError.BackColor = System.Drawing.Color.White
        Me.lblError.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblError.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblError.ForeColor = System.Drawing.Color.Red
        Me.lblError.Location = New System.Drawing.Point(88, 0)
        Me.lblError.Name = "lblError"
        Me.lblError.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblError.Size = New System.Drawing.Size(81, 17)
        Me.lblError.TabIndex = 4
        Me.lblError.Text = "ERROR"
        Me.lblError.Visible = False
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Text = "NorbeLor POSLINK"
        Me.NotifyIcon1.Visible = True
        '
        'lblTimeToNextScan
        '
        Me.lblTimeToNextScan.BackColor = System.Drawing.SystemColors.Control
        Me.lblTimeToNextScan.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTimeToNextScan.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTimeToNextScan.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTimeToNextScan.Location = New System.Drawing.Point(416, 0)
        Me.lblTimeToNextScan.Name = "lblTimeToNextScan"
        Me.lblTimeToNextScan.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTimeToNextScan.Size = New System.Drawing.Size(65, 25)
        Me.lblTimeToNextScan.TabIndex = 3
        Me.lblTimeToNextScan.Visible = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(240, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(169, 17)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Seconds to Next Scan:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label1.Visible = False
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(661, 242)
        Me.Controls.Add(Me.butCheckOrders)
        Me.Controls.Add(Me.rtMsgLog)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.lblerroff)
        Me.Controls.Add(Me.lblBusy)
        Me.Controls.Add(Me.lblIdle)
        Me.Controls.Add(Me.lblStatusLabel)
        Me.Controls.Add(Me.lblError)
        Me.Controls.Add(Me.lblTimeToNextScan)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.Name = "MainForm"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "NorbeLor POSLINK"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Public WithEvents lblTimeToNextScan As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
End Class
