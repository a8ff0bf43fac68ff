Partial Class frmMain
	Inherits System.Windows.Forms.Form
	
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.tmrStart = New System.Windows.Forms.Timer(Me.components)
        Me.cmdSave = New System.Windows.Forms.Button
        Me.lblVersion = New System.Windows.Forms.Label
        Me._SSTab1_TabPage_Dinerware = New System.Windows.Forms.TabPage
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label44 = New System.Windows.Forms.Label
        Me.clbDinerwareScreenCats = New System.Windows.Forms.CheckedListBox
        Me.cbDinerwareCashTender = New System.Windows.Forms.ComboBox
        Me.cbDinerwareOnlineTender = New System.Windows.Forms.ComboBox
        Me.cbDinerwareMenuItem = New System.Windows.Forms.ComboBox
        Me.cbDinerwareUsers = New System.Windows.Forms.ComboBox
        Me.Label51 = New System.Windows.Forms.Label
        Me.txtDinerwareCashTenderID = New System.Windows.Forms.TextBox
        Me.txtDinerwareExternalPaymentTenderID = New System.Windows.Forms.TextBox
        Me.txtDinerwareMessageMenuItemID = New System.Windows.Forms.TextBox
        Me.txtDinerwareSysUser = New System.Windows.Forms.TextBox
        Me.Label50 = New System.Windows.Forms.Label
        Me.Label47 = New System.Windows.Forms.Label
        Me.Label46 = New System.Windows.Forms.Label
        Me._SSTab1_TabPage_Aloha = New System.Windows.Forms.TabPage
        Me.chkReadDebout = New System.Windows.Forms.CheckBox
        Me.chkAlohaAddDelDataToCheck = New System.Windows.Forms.CheckBox
        Me.chkAlohaPizzaMode = New System.Windows.Forms.CheckBox
        Me.btnKillAloha = New System.Windows.Forms.Button
        Me.chkAlohaUsePivotSeat = New System.Windows.Forms.CheckBox
        Me.Label55 = New System.Windows.Forms.Label
        Me.txtIntTermID = New System.Windows.Forms.TextBox
        Me.txtAlohaLoginPassword = New System.Windows.Forms.TextBox
        Me.txtEmpID = New System.Windows.Forms.TextBox
        Me.txtTermID = New System.Windows.Forms.TextBox
        Me.txtQueueID = New System.Windows.Forms.TextBox
        Me.txtDelPtrID = New System.Windows.Forms.TextBox
        Me.txtMsgPtrID = New System.Windows.Forms.TextBox
        Me.txtContactMenuItemID = New System.Windows.Forms.TextBox
        Me.txtPayApproveTimeout = New System.Windows.Forms.TextBox
        Me.txtJobCode = New System.Windows.Forms.TextBox
        Me.txtOpenMenuItemID = New System.Windows.Forms.TextBox
        Me.txtCustFormPrinter = New System.Windows.Forms.TextBox
        Me.txtDefaultTableID = New System.Windows.Forms.TextBox
        Me.txtMgrID = New System.Windows.Forms.TextBox
        Me.txtVoidReasonID = New System.Windows.Forms.TextBox
        Me.Label54 = New System.Windows.Forms.Label
        Me.chkAlohaPrintChkOnOrder = New System.Windows.Forms.CheckBox
        Me.Label45 = New System.Windows.Forms.Label
        Me.rbAlohaTS = New System.Windows.Forms.RadioButton
        Me.rbAlohaQS = New System.Windows.Forms.RadioButton
        Me.chkEFreqEnabled = New System.Windows.Forms.CheckBox
        Me.chkAddContactLast = New System.Windows.Forms.CheckBox
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me.txtMaxAgeDays = New System.Windows.Forms.TextBox
        Me.txtCustomChitPrinterList = New System.Windows.Forms.TextBox
        Me.txtCustomChit = New System.Windows.Forms.TextBox
        Me.Label39 = New System.Windows.Forms.Label
        Me.Label38 = New System.Windows.Forms.Label
        Me.Label37 = New System.Windows.Forms.Label
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.txtExtOrderItemID = New System.Windows.Forms.TextBox
        Me.txtExtOrderIDPrefix = New System.Windows.Forms.TextBox
        Me.Label36 = New System.Windows.Forms.Label
        Me.Label35 = New System.Windows.Forms.Label
        Me.chkAddExtOrderID = New System.Windows.Forms.CheckBox
        Me.chkCustForm = New System.Windows.Forms.CheckBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.lblCustFormPrinter = New System.Windows.Forms.Label
        Me.Label34 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me._SSTab1_TabPage_POSType = New System.Windows.Forms.TabPage
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.rbM3700 = New System.Windows.Forms.RadioButton
        Me.rbDinerWare = New System.Windows.Forms.RadioButton
        Me.rbAloha = New System.Windows.Forms.RadioButton
        Me.Label43 = New System.Windows.Forms.Label
        Me._ssTab1_TabPage_InStoreServices = New System.Windows.Forms.TabPage
        Me.chkUseInStoreServices = New System.Windows.Forms.CheckBox
        Me.webServicesGroupbox = New System.Windows.Forms.GroupBox
        Me.cbProcessUnencryptedReqs = New System.Windows.Forms.CheckBox
        Me.txtToken = New System.Windows.Forms.TextBox
        Me.Label48 = New System.Windows.Forms.Label
        Me.txtInStoreServiceTcpPort = New System.Windows.Forms.TextBox
        Me.txtInStoreServiceIpAddress = New System.Windows.Forms.TextBox
        Me.Label82 = New System.Windows.Forms.Label
        Me.Label81 = New System.Windows.Forms.Label
        Me.Label53 = New System.Windows.Forms.Label
        Me.txtWSMaxResponseWait = New System.Windows.Forms.TextBox
        Me.Label49 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.txtExternalPublishingDirectory = New System.Windows.Forms.TextBox
        Me.Label52 = New System.Windows.Forms.Label
        Me._SSTab1_TabPage_HTTPFILE = New System.Windows.Forms.TabPage
        Me.chkUseHTTP = New System.Windows.Forms.CheckBox
        Me.frameHTTP = New System.Windows.Forms.GroupBox
        Me.txtClearResponseURL = New System.Windows.Forms.TextBox
        Me.txtClearRequestURL = New System.Windows.Forms.TextBox
        Me.chkUseHTTPPost = New System.Windows.Forms.CheckBox
        Me.txtRequestFmt = New System.Windows.Forms.TextBox
        Me.txtChkFreq = New System.Windows.Forms.TextBox
        Me.txtRequestTimeout = New System.Windows.Forms.TextBox
        Me.txtSecureServiceURL = New System.Windows.Forms.TextBox
        Me.Label41 = New System.Windows.Forms.Label
        Me.Label40 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.chkUseFile = New System.Windows.Forms.CheckBox
        Me.frameFile = New System.Windows.Forms.GroupBox
        Me.txtResponseDirectory = New System.Windows.Forms.TextBox
        Me.txtNewTicketDirectory = New System.Windows.Forms.TextBox
        Me.txtFileChkFreq = New System.Windows.Forms.TextBox
        Me.Label32 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me._SSTab1_TabPage_General = New System.Windows.Forms.TabPage
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label31 = New System.Windows.Forms.Label
        Me.Label33 = New System.Windows.Forms.Label
        Me.txtSiteID = New System.Windows.Forms.TextBox
        Me.txtAltLicURL = New System.Windows.Forms.TextBox
        Me.txtDebugLevel = New System.Windows.Forms.TextBox
        Me.chkMinimize = New System.Windows.Forms.CheckBox
        Me.cmdChangePassword = New System.Windows.Forms.Button
        Me.SSTab1 = New System.Windows.Forms.TabControl
        Me._SSTab1_TabPage_Micros = New System.Windows.Forms.TabPage
        Me.Label56 = New System.Windows.Forms.Label
        Me.tbRes5Item = New System.Windows.Forms.TextBox
        Me.rbMicrosDB5 = New System.Windows.Forms.RadioButton
        Me.rbMicrosDB4 = New System.Windows.Forms.RadioButton
        Me.tbM3700DBPassword = New System.Windows.Forms.TextBox
        Me.btnTestMicrosDBConn = New System.Windows.Forms.Button
        Me.tbM3700DBUser = New System.Windows.Forms.TextBox
        Me.tbM3700DBName = New System.Windows.Forms.TextBox
        Me.tbM3700ServiceTotal = New System.Windows.Forms.TextBox
        Me.tbM3700RevCenter = New System.Windows.Forms.TextBox
        Me.tbM3700ApiEmployee = New System.Windows.Forms.TextBox
        Me.tbM3700TableNumber = New System.Windows.Forms.TextBox
        Me.Label42 = New System.Windows.Forms.Label
        Me.Label30 = New System.Windows.Forms.Label
        Me.Label29 = New System.Windows.Forms.Label
        Me.Label28 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me._SSTab1_TabPage_PaymentRetrieval = New System.Windows.Forms.TabPage
        Me.prHostPwd = New System.Windows.Forms.TextBox
        Me.Label24 = New System.Windows.Forms.Label
        Me.prHostId = New System.Windows.Forms.TextBox
        Me.Label23 = New System.Windows.Forms.Label
        Me.prClientCertificatePassword = New System.Windows.Forms.TextBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.prClientCertificateFilename = New System.Windows.Forms.TextBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.prWebserviceEndpoint = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me._SSTab1_TabPage_Dinerware.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me._SSTab1_TabPage_Aloha.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me._SSTab1_TabPage_POSType.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me._ssTab1_TabPage_InStoreServices.SuspendLayout()
        Me.webServicesGroupbox.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me._SSTab1_TabPage_HTTPFILE.SuspendLayout()
        Me.frameHTTP.SuspendLayout()
        Me.frameFile.SuspendLayout()
        Me._SSTab1_TabPage_General.SuspendLayout()
        Me.SSTab1.SuspendLayout()
        Me._SSTab1_TabPage_Micros.SuspendLayout()
        Me._SSTab1_TabPage_PaymentRetrieval.SuspendLayout()
        Me.SuspendLayout()
        '
        'tmrStart
        '
        Me.tmrStart.Interval = 250
        '
        'cmdSave
        '
        Me.cmdSave.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSave.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSave.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSave.Location = New System.Drawing.Point(251, 476)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSave.Size = New System.Drawing.Size(89, 33)
        Me.cmdSave.TabIndex = 0
        Me.cmdSave.Text = "SAVE"
        Me.cmdSave.UseMnemonic = False
        Me.cmdSave.UseVisualStyleBackColor = False
        Me.cmdSave.Visible = False
        '
        'lblVersion
        '
        Me.lblVersion.BackColor = System.Drawing.SystemColors.Control
        Me.lblVersion.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblVersion.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersion.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblVersion.Location = New System.Drawing.Point(465, 492)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblVersion.Size = New System.Drawing.Size(137, 17)
        Me.lblVersion.TabIndex = 63
        Me.lblVersion.Text = "Version Here"
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblVersion.Visible = False
        '
        '_SSTab1_TabPage_Dinerware
        '
        Me._SSTab1_TabPage_Dinerware.Controls.Add(Me.GroupBox1)
        Me._SSTab1_TabPage_Dinerware.Controls.Add(Me.cbDinerwareCashTender)
        Me._SSTab1_TabPage_Dinerware.Controls.Add(Me.cbDinerwareOnlineTender)
        Me._SSTab1_TabPage_Dinerware.Controls.Add(Me.cbDinerwareMenuItem)
        Me._SSTab1_TabPage_Dinerware.Controls.Add(Me.cbDinerwareUsers)
        Me._SSTab1_TabPage_Dinerware.Controls.Add(Me.Label51)
        Me._SSTab1_TabPage_Dinerware.Controls.Add(Me.txtDinerwareCashTenderID)
        Me._SSTab1_TabPage_Dinerware.Controls.Add(Me.txtDinerwareExternalPaymentTenderID)
        Me._SSTab1_TabPage_Dinerware.Controls.Add(Me.txtDinerwareMessageMenuItemID)
        Me._SSTab1_TabPage_Dinerware.Controls.Add(Me.txtDinerwareSysUser)
        Me._SSTab1_TabPage_Dinerware.Controls.Add(Me.Label50)
        Me._SSTab1_TabPage_Dinerware.Controls.Add(Me.Label47)
        Me._SSTab1_TabPage_Dinerware.Controls.Add(Me.Label46)
        Me._SSTab1_TabPage_Dinerware.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage_Dinerware.Name = "_SSTab1_TabPage_Dinerware"
        Me._SSTab1_TabPage_Dinerware.Size = New System.Drawing.Size(603, 441)
        Me._SSTab1_TabPage_Dinerware.TabIndex = 8
        Me._SSTab1_TabPage_Dinerware.Text = "DinerWare"
        Me._SSTab1_TabPage_Dinerware.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label44)
        Me.GroupBox1.Controls.Add(Me.clbDinerwareScreenCats)
        Me.GroupBox1.Location = New System.Drawing.Point(25, 132)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(554, 297)
        Me.GroupBox1.TabIndex = 89
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Selected Dinerware Screen Categories"
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label44.Location = New System.Drawing.Point(11, 16)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(536, 14)
        Me.Label44.TabIndex = 1
        Me.Label44.Text = "Checked Screen Categories and associated menu items will be uploaded in the Menu " & _
            "Extraction"
        '
        'clbDinerwareScreenCats
        '
        Me.clbDinerwareScreenCats.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.clbDinerwareScreenCats.FormattingEnabled = True
        Me.clbDinerwareScreenCats.Location = New System.Drawing.Point(11, 33)
        Me.clbDinerwareScreenCats.Name = "clbDinerwareScreenCats"
        Me.clbDinerwareScreenCats.Size = New System.Drawing.Size(536, 256)
        Me.clbDinerwareScreenCats.TabIndex = 0
        '
        'cbDinerwareCashTender
        '
        Me.cbDinerwareCashTender.DisplayMember = "DisplayName"
        Me.cbDinerwareCashTender.FormattingEnabled = True
        Me.cbDinerwareCashTender.Location = New System.Drawing.Point(326, 104)
        Me.cbDinerwareCashTender.Name = "cbDinerwareCashTender"
        Me.cbDinerwareCashTender.Size = New System.Drawing.Size(253, 22)
        Me.cbDinerwareCashTender.TabIndex = 88
        '
        'cbDinerwareOnlineTender
        '
        Me.cbDinerwareOnlineTender.DisplayMember = "DisplayName"
        Me.cbDinerwareOnlineTender.FormattingEnabled = True
        Me.cbDinerwareOnlineTender.Location = New System.Drawing.Point(326, 72)
        Me.cbDinerwareOnlineTender.Name = "cbDinerwareOnlineTender"
        Me.cbDinerwareOnlineTender.Size = New System.Drawing.Size(253, 22)
        Me.cbDinerwareOnlineTender.TabIndex = 87
        '
        'cbDinerwareMenuItem
        '
        Me.cbDinerwareMenuItem.DisplayMember = "DisplayName"
        Me.cbDinerwareMenuItem.FormattingEnabled = True
        Me.cbDinerwareMenuItem.Location = New System.Drawing.Point(326, 44)
        Me.cbDinerwareMenuItem.Name = "cbDinerwareMenuItem"
        Me.cbDinerwareMenuItem.Size = New System.Drawing.Size(253, 22)
        Me.cbDinerwareMenuItem.TabIndex = 86
        '
        'cbDinerwareUsers
        '
        Me.cbDinerwareUsers.DisplayMember = "DisplayName"
        Me.cbDinerwareUsers.FormattingEnabled = True
        Me.cbDinerwareUsers.Location = New System.Drawing.Point(326, 15)
        Me.cbDinerwareUsers.Name = "cbDinerwareUsers"
        Me.cbDinerwareUsers.Size = New System.Drawing.Size(253, 22)
        Me.cbDinerwareUsers.TabIndex = 85
        '
        'Label51
        '
        Me.Label51.BackColor = System.Drawing.SystemColors.Control
        Me.Label51.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label51.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label51.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label51.Location = New System.Drawing.Point(27, 108)
        Me.Label51.Name = "Label51"
        Me.Label51.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label51.Size = New System.Drawing.Size(158, 18)
        Me.Label51.TabIndex = 83
        Me.Label51.Text = "Cash Tender ID:"
        Me.Label51.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtDinerwareCashTenderID
        '
        Me.txtDinerwareCashTenderID.AcceptsReturn = True
        Me.txtDinerwareCashTenderID.BackColor = System.Drawing.SystemColors.Window
        Me.txtDinerwareCashTenderID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDinerwareCashTenderID.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDinerwareCashTenderID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDinerwareCashTenderID.Location = New System.Drawing.Point(191, 105)
        Me.txtDinerwareCashTenderID.MaxLength = 0
        Me.txtDinerwareCashTenderID.Name = "txtDinerwareCashTenderID"
        Me.txtDinerwareCashTenderID.ReadOnly = True
        Me.txtDinerwareCashTenderID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDinerwareCashTenderID.Size = New System.Drawing.Size(129, 21)
        Me.txtDinerwareCashTenderID.TabIndex = 82
        '
        'txtDinerwareExternalPaymentTenderID
        '
        Me.txtDinerwareExternalPaymentTenderID.AcceptsReturn = True
        Me.txtDinerwareExternalPaymentTenderID.BackColor = System.Drawing.SystemColors.Window
        Me.txtDinerwareExternalPaymentTenderID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDinerwareExternalPaymentTenderID.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDinerwareExternalPaymentTenderID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDinerwareExternalPaymentTenderID.Location = New System.Drawing.Point(191, 73)
        Me.txtDinerwareExternalPaymentTenderID.MaxLength = 0
        Me.txtDinerwareExternalPaymentTenderID.Name = "txtDinerwareExternalPaymentTenderID"
        Me.txtDinerwareExternalPaymentTenderID.ReadOnly = True
        Me.txtDinerwareExternalPaymentTenderID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDinerwareExternalPaymentTenderID.Size = New System.Drawing.Size(129, 21)
        Me.txtDinerwareExternalPaymentTenderID.TabIndex = 80
        '
        'txtDinerwareMessageMenuItemID
        '
        Me.txtDinerwareMessageMenuItemID.AcceptsReturn = True
        Me.txtDinerwareMessageMenuItemID.BackColor = System.Drawing.SystemColors.Window
        Me.txtDinerwareMessageMenuItemID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDinerwareMessageMenuItemID.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDinerwareMessageMenuItemID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDinerwareMessageMenuItemID.Location = New System.Drawing.Point(191, 44)
        Me.txtDinerwareMessageMenuItemID.MaxLength = 0
        Me.txtDinerwareMessageMenuItemID.Name = "txtDinerwareMessageMenuItemID"
        Me.txtDinerwareMessageMenuItemID.ReadOnly = True
        Me.txtDinerwareMessageMenuItemID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDinerwareMessageMenuItemID.Size = New System.Drawing.Size(129, 21)
        Me.txtDinerwareMessageMenuItemID.TabIndex = 77
        '
        'txtDinerwareSysUser
        '
        Me.txtDinerwareSysUser.AcceptsReturn = True
        Me.txtDinerwareSysUser.BackColor = System.Drawing.SystemColors.Window
        Me.txtDinerwareSysUser.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDinerwareSysUser.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDinerwareSysUser.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDinerwareSysUser.Location = New System.Drawing.Point(191, 16)
        Me.txtDinerwareSysUser.MaxLength = 0
        Me.txtDinerwareSysUser.Name = "txtDinerwareSysUser"
        Me.txtDinerwareSysUser.ReadOnly = True
        Me.txtDinerwareSysUser.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDinerwareSysUser.Size = New System.Drawing.Size(129, 21)
        Me.txtDinerwareSysUser.TabIndex = 75
        '
        'Label50
        '
        Me.Label50.BackColor = System.Drawing.SystemColors.Control
        Me.Label50.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label50.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label50.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label50.Location = New System.Drawing.Point(6, 76)
        Me.Label50.Name = "Label50"
        Me.Label50.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label50.Size = New System.Drawing.Size(179, 18)
        Me.Label50.TabIndex = 81
        Me.Label50.Text = "External Payment Tender ID:"
        Me.Label50.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label47
        '
        Me.Label47.BackColor = System.Drawing.SystemColors.Control
        Me.Label47.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label47.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label47.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label47.Location = New System.Drawing.Point(27, 47)
        Me.Label47.Name = "Label47"
        Me.Label47.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label47.Size = New System.Drawing.Size(158, 18)
        Me.Label47.TabIndex = 78
        Me.Label47.Text = "Message Menu Item ID:"
        Me.Label47.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label46
        '
        Me.Label46.BackColor = System.Drawing.SystemColors.Control
        Me.Label46.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label46.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label46.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label46.Location = New System.Drawing.Point(27, 19)
        Me.Label46.Name = "Label46"
        Me.Label46.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label46.Size = New System.Drawing.Size(158, 18)
        Me.Label46.TabIndex = 76
        Me.Label46.Text = "Internet Employee ID:"
        Me.Label46.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_SSTab1_TabPage_Aloha
        '
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.chkReadDebout)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.chkAlohaAddDelDataToCheck)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.chkAlohaPizzaMode)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.btnKillAloha)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.chkAlohaUsePivotSeat)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.Label55)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.txtIntTermID)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.txtAlohaLoginPassword)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.txtEmpID)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.txtTermID)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.txtQueueID)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.txtDelPtrID)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.txtMsgPtrID)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.txtContactMenuItemID)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.txtPayApproveTimeout)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.txtJobCode)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.txtOpenMenuItemID)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.txtCustFormPrinter)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.txtDefaultTableID)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.txtMgrID)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.txtVoidReasonID)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.Label54)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.chkAlohaPrintChkOnOrder)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.Label45)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.rbAlohaTS)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.rbAlohaQS)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.chkEFreqEnabled)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.chkAddContactLast)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.Frame2)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.chkCustForm)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.Label8)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.Label3)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.Label4)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.Label6)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.Label7)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.Label9)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.Label10)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.Label16)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.Label19)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.Label20)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.lblCustFormPrinter)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.Label34)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.Label5)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.Label22)
        Me._SSTab1_TabPage_Aloha.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage_Aloha.Name = "_SSTab1_TabPage_Aloha"
        Me._SSTab1_TabPage_Aloha.Size = New System.Drawing.Size(603, 441)
        Me._SSTab1_TabPage_Aloha.TabIndex = 4
        Me._SSTab1_TabPage_Aloha.Text = "Aloha TS/QS"
        Me._SSTab1_TabPage_Aloha.UseVisualStyleBackColor = True
        '
        'chkReadDebout
        '
        Me.chkReadDebout.AutoSize = True
        Me.chkReadDebout.CheckAlign = System.Drawing.ContentAlignment.TopRight
        Me.chkReadDebout.Location = New System.Drawing.Point(476, 127)
        Me.chkReadDebout.Name = "chkReadDebout"
        Me.chkReadDebout.Size = New System.Drawing.Size(88, 18)
        Me.chkReadDebout.TabIndex = 118
        Me.chkReadDebout.Text = "Read Debout"
        Me.chkReadDebout.UseVisualStyleBackColor = True
        '
        'chkAlohaAddDelDataToCheck
        '
        Me.chkAlohaAddDelDataToCheck.AutoSize = True
        Me.chkAlohaAddDelDataToCheck.Location = New System.Drawing.Point(325, 251)
        Me.chkAlohaAddDelDataToCheck.Name = "chkAlohaAddDelDataToCheck"
        Me.chkAlohaAddDelDataToCheck.Size = New System.Drawing.Size(158, 18)
        Me.chkAlohaAddDelDataToCheck.TabIndex = 113
        Me.chkAlohaAddDelDataToCheck.Text = "Add Delivery Data to Check"
        Me.chkAlohaAddDelDataToCheck.UseVisualStyleBackColor = True
        '
        'chkAlohaPizzaMode
        '
        Me.chkAlohaPizzaMode.AutoSize = True
        Me.chkAlohaPizzaMode.CheckAlign = System.Drawing.ContentAlignment.TopRight
        Me.chkAlohaPizzaMode.Location = New System.Drawing.Point(327, 166)
        Me.chkAlohaPizzaMode.Name = "chkAlohaPizzaMode"
        Me.chkAlohaPizzaMode.Size = New System.Drawing.Size(138, 18)
        Me.chkAlohaPizzaMode.TabIndex = 112
        Me.chkAlohaPizzaMode.Text = "TS Pizza Mode Enabled"
        Me.chkAlohaPizzaMode.UseVisualStyleBackColor = True
        '
        'btnKillAloha
        '
        Me.btnKillAloha.BackColor = System.Drawing.Color.Red
        Me.btnKillAloha.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnKillAloha.Location = New System.Drawing.Point(405, 403)
        Me.btnKillAloha.Name = "btnKillAloha"
        Me.btnKillAloha.Size = New System.Drawing.Size(161, 23)
        Me.btnKillAloha.TabIndex = 111
        Me.btnKillAloha.Text = "Terminate Aloha Int Svr"
        Me.btnKillAloha.UseVisualStyleBackColor = False
        '
        'chkAlohaUsePivotSeat
        '
        Me.chkAlohaUsePivotSeat.AutoSize = True
        Me.chkAlohaUsePivotSeat.CheckAlign = System.Drawing.ContentAlignment.TopRight
        Me.chkAlohaUsePivotSeat.Location = New System.Drawing.Point(355, 127)
        Me.chkAlohaUsePivotSeat.Name = "chkAlohaUsePivotSeat"
        Me.chkAlohaUsePivotSeat.Size = New System.Drawing.Size(110, 18)
        Me.chkAlohaUsePivotSeat.TabIndex = 110
        Me.chkAlohaUsePivotSeat.Text = "Use Pivot Seating"
        Me.chkAlohaUsePivotSeat.UseVisualStyleBackColor = True
        '
        'Label55
        '
        Me.Label55.BackColor = System.Drawing.SystemColors.Control
        Me.Label55.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label55.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label55.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label55.Location = New System.Drawing.Point(6, 174)
        Me.Label55.Name = "Label55"
        Me.Label55.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label55.Size = New System.Drawing.Size(256, 19)
        Me.Label55.TabIndex = 109
        Me.Label55.Text = "(* Use only with 6.2.x or higher; else 0)"
        Me.Label55.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtIntTermID
        '
        Me.txtIntTermID.AcceptsReturn = True
        Me.txtIntTermID.BackColor = System.Drawing.SystemColors.Window
        Me.txtIntTermID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtIntTermID.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIntTermID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtIntTermID.Location = New System.Drawing.Point(189, 150)
        Me.txtIntTermID.MaxLength = 0
        Me.txtIntTermID.Name = "txtIntTermID"
        Me.txtIntTermID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtIntTermID.Size = New System.Drawing.Size(41, 21)
        Me.txtIntTermID.TabIndex = 107
        '
        'txtAlohaLoginPassword
        '
        Me.txtAlohaLoginPassword.AcceptsReturn = True
        Me.txtAlohaLoginPassword.BackColor = System.Drawing.SystemColors.Window
        Me.txtAlohaLoginPassword.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtAlohaLoginPassword.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAlohaLoginPassword.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtAlohaLoginPassword.Location = New System.Drawing.Point(189, 76)
        Me.txtAlohaLoginPassword.MaxLength = 0
        Me.txtAlohaLoginPassword.Name = "txtAlohaLoginPassword"
        Me.txtAlohaLoginPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtAlohaLoginPassword.Size = New System.Drawing.Size(121, 21)
        Me.txtAlohaLoginPassword.TabIndex = 27
        '
        'txtEmpID
        '
        Me.txtEmpID.AcceptsReturn = True
        Me.txtEmpID.BackColor = System.Drawing.SystemColors.Window
        Me.txtEmpID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtEmpID.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEmpID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtEmpID.Location = New System.Drawing.Point(189, 51)
        Me.txtEmpID.MaxLength = 0
        Me.txtEmpID.Name = "txtEmpID"
        Me.txtEmpID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtEmpID.Size = New System.Drawing.Size(65, 21)
        Me.txtEmpID.TabIndex = 26
        '
        'txtTermID
        '
        Me.txtTermID.AcceptsReturn = True
        Me.txtTermID.BackColor = System.Drawing.SystemColors.Window
        Me.txtTermID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTermID.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTermID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTermID.Location = New System.Drawing.Point(189, 123)
        Me.txtTermID.MaxLength = 0
        Me.txtTermID.Name = "txtTermID"
        Me.txtTermID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTermID.Size = New System.Drawing.Size(41, 21)
        Me.txtTermID.TabIndex = 29
        '
        'txtQueueID
        '
        Me.txtQueueID.AcceptsReturn = True
        Me.txtQueueID.BackColor = System.Drawing.SystemColors.Window
        Me.txtQueueID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtQueueID.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtQueueID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtQueueID.Location = New System.Drawing.Point(189, 221)
        Me.txtQueueID.MaxLength = 0
        Me.txtQueueID.Name = "txtQueueID"
        Me.txtQueueID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtQueueID.Size = New System.Drawing.Size(41, 21)
        Me.txtQueueID.TabIndex = 31
        '
        'txtDelPtrID
        '
        Me.txtDelPtrID.AcceptsReturn = True
        Me.txtDelPtrID.BackColor = System.Drawing.SystemColors.Window
        Me.txtDelPtrID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDelPtrID.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDelPtrID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDelPtrID.Location = New System.Drawing.Point(189, 248)
        Me.txtDelPtrID.MaxLength = 0
        Me.txtDelPtrID.Name = "txtDelPtrID"
        Me.txtDelPtrID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDelPtrID.Size = New System.Drawing.Size(122, 21)
        Me.txtDelPtrID.TabIndex = 34
        '
        'txtMsgPtrID
        '
        Me.txtMsgPtrID.AcceptsReturn = True
        Me.txtMsgPtrID.BackColor = System.Drawing.SystemColors.Window
        Me.txtMsgPtrID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMsgPtrID.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMsgPtrID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMsgPtrID.Location = New System.Drawing.Point(189, 272)
        Me.txtMsgPtrID.MaxLength = 0
        Me.txtMsgPtrID.Name = "txtMsgPtrID"
        Me.txtMsgPtrID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMsgPtrID.Size = New System.Drawing.Size(122, 21)
        Me.txtMsgPtrID.TabIndex = 35
        '
        'txtContactMenuItemID
        '
        Me.txtContactMenuItemID.AcceptsReturn = True
        Me.txtContactMenuItemID.BackColor = System.Drawing.SystemColors.Window
        Me.txtContactMenuItemID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtContactMenuItemID.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtContactMenuItemID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtContactMenuItemID.Location = New System.Drawing.Point(189, 196)
        Me.txtContactMenuItemID.MaxLength = 0
        Me.txtContactMenuItemID.Name = "txtContactMenuItemID"
        Me.txtContactMenuItemID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtContactMenuItemID.Size = New System.Drawing.Size(65, 21)
        Me.txtContactMenuItemID.TabIndex = 33
        '
        'txtPayApproveTimeout
        '
        Me.txtPayApproveTimeout.AcceptsReturn = True
        Me.txtPayApproveTimeout.BackColor = System.Drawing.SystemColors.Window
        Me.txtPayApproveTimeout.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPayApproveTimeout.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPayApproveTimeout.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPayApproveTimeout.Location = New System.Drawing.Point(189, 302)
        Me.txtPayApproveTimeout.MaxLength = 0
        Me.txtPayApproveTimeout.Name = "txtPayApproveTimeout"
        Me.txtPayApproveTimeout.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPayApproveTimeout.Size = New System.Drawing.Size(41, 21)
        Me.txtPayApproveTimeout.TabIndex = 36
        '
        'txtJobCode
        '
        Me.txtJobCode.AcceptsReturn = True
        Me.txtJobCode.BackColor = System.Drawing.SystemColors.Window
        Me.txtJobCode.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtJobCode.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtJobCode.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtJobCode.Location = New System.Drawing.Point(189, 100)
        Me.txtJobCode.MaxLength = 0
        Me.txtJobCode.Name = "txtJobCode"
        Me.txtJobCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtJobCode.Size = New System.Drawing.Size(65, 21)
        Me.txtJobCode.TabIndex = 28
        '
        'txtOpenMenuItemID
        '
        Me.txtOpenMenuItemID.AcceptsReturn = True
        Me.txtOpenMenuItemID.BackColor = System.Drawing.SystemColors.Window
        Me.txtOpenMenuItemID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtOpenMenuItemID.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOpenMenuItemID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtOpenMenuItemID.Location = New System.Drawing.Point(457, 104)
        Me.txtOpenMenuItemID.MaxLength = 0
        Me.txtOpenMenuItemID.Name = "txtOpenMenuItemID"
        Me.txtOpenMenuItemID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtOpenMenuItemID.Size = New System.Drawing.Size(65, 21)
        Me.txtOpenMenuItemID.TabIndex = 44
        '
        'txtCustFormPrinter
        '
        Me.txtCustFormPrinter.AcceptsReturn = True
        Me.txtCustFormPrinter.BackColor = System.Drawing.SystemColors.Window
        Me.txtCustFormPrinter.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCustFormPrinter.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCustFormPrinter.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCustFormPrinter.Location = New System.Drawing.Point(189, 365)
        Me.txtCustFormPrinter.MaxLength = 0
        Me.txtCustFormPrinter.Name = "txtCustFormPrinter"
        Me.txtCustFormPrinter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCustFormPrinter.Size = New System.Drawing.Size(377, 21)
        Me.txtCustFormPrinter.TabIndex = 38
        '
        'txtDefaultTableID
        '
        Me.txtDefaultTableID.AcceptsReturn = True
        Me.txtDefaultTableID.BackColor = System.Drawing.SystemColors.Window
        Me.txtDefaultTableID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDefaultTableID.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDefaultTableID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDefaultTableID.Location = New System.Drawing.Point(525, 272)
        Me.txtDefaultTableID.MaxLength = 0
        Me.txtDefaultTableID.Name = "txtDefaultTableID"
        Me.txtDefaultTableID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDefaultTableID.Size = New System.Drawing.Size(41, 21)
        Me.txtDefaultTableID.TabIndex = 32
        Me.txtDefaultTableID.Visible = False
        '
        'txtMgrID
        '
        Me.txtMgrID.AcceptsReturn = True
        Me.txtMgrID.BackColor = System.Drawing.SystemColors.Window
        Me.txtMgrID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMgrID.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMgrID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMgrID.Location = New System.Drawing.Point(501, 327)
        Me.txtMgrID.MaxLength = 0
        Me.txtMgrID.Name = "txtMgrID"
        Me.txtMgrID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMgrID.Size = New System.Drawing.Size(65, 21)
        Me.txtMgrID.TabIndex = 30
        Me.txtMgrID.Visible = False
        '
        'txtVoidReasonID
        '
        Me.txtVoidReasonID.AcceptsReturn = True
        Me.txtVoidReasonID.BackColor = System.Drawing.SystemColors.Window
        Me.txtVoidReasonID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtVoidReasonID.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVoidReasonID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtVoidReasonID.Location = New System.Drawing.Point(525, 300)
        Me.txtVoidReasonID.MaxLength = 0
        Me.txtVoidReasonID.Name = "txtVoidReasonID"
        Me.txtVoidReasonID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtVoidReasonID.Size = New System.Drawing.Size(41, 21)
        Me.txtVoidReasonID.TabIndex = 45
        Me.txtVoidReasonID.Visible = False
        '
        'Label54
        '
        Me.Label54.BackColor = System.Drawing.SystemColors.Control
        Me.Label54.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label54.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label54.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label54.Location = New System.Drawing.Point(3, 150)
        Me.Label54.Name = "Label54"
        Me.Label54.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label54.Size = New System.Drawing.Size(177, 19)
        Me.Label54.TabIndex = 108
        Me.Label54.Text = "Interface TERMINAL ID *:"
        Me.Label54.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkAlohaPrintChkOnOrder
        '
        Me.chkAlohaPrintChkOnOrder.AutoSize = True
        Me.chkAlohaPrintChkOnOrder.CheckAlign = System.Drawing.ContentAlignment.TopRight
        Me.chkAlohaPrintChkOnOrder.Location = New System.Drawing.Point(89, 345)
        Me.chkAlohaPrintChkOnOrder.Name = "chkAlohaPrintChkOnOrder"
        Me.chkAlohaPrintChkOnOrder.Size = New System.Drawing.Size(112, 18)
        Me.chkAlohaPrintChkOnOrder.TabIndex = 106
        Me.chkAlohaPrintChkOnOrder.Text = "Print Guest Check"
        Me.chkAlohaPrintChkOnOrder.UseVisualStyleBackColor = True
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(96, 17)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(87, 14)
        Me.Label45.TabIndex = 105
        Me.Label45.Text = "Aloha Software:"
        '
        'rbAlohaTS
        '
        Me.rbAlohaTS.AutoSize = True
        Me.rbAlohaTS.Checked = True
        Me.rbAlohaTS.Location = New System.Drawing.Point(189, 27)
        Me.rbAlohaTS.Name = "rbAlohaTS"
        Me.rbAlohaTS.Size = New System.Drawing.Size(90, 18)
        Me.rbAlohaTS.TabIndex = 104
        Me.rbAlohaTS.TabStop = True
        Me.rbAlohaTS.Text = "Table Service"
        Me.rbAlohaTS.UseVisualStyleBackColor = True
        '
        'rbAlohaQS
        '
        Me.rbAlohaQS.AutoSize = True
        Me.rbAlohaQS.Location = New System.Drawing.Point(189, 3)
        Me.rbAlohaQS.Name = "rbAlohaQS"
        Me.rbAlohaQS.Size = New System.Drawing.Size(92, 18)
        Me.rbAlohaQS.TabIndex = 103
        Me.rbAlohaQS.Text = "Quick Service"
        Me.rbAlohaQS.UseVisualStyleBackColor = True
        '
        'chkEFreqEnabled
        '
        Me.chkEFreqEnabled.BackColor = System.Drawing.SystemColors.Control
        Me.chkEFreqEnabled.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkEFreqEnabled.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkEFreqEnabled.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEFreqEnabled.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkEFreqEnabled.Location = New System.Drawing.Point(59, 327)
        Me.chkEFreqEnabled.Name = "chkEFreqEnabled"
        Me.chkEFreqEnabled.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkEFreqEnabled.Size = New System.Drawing.Size(142, 19)
        Me.chkEFreqEnabled.TabIndex = 102
        Me.chkEFreqEnabled.Text = "E Frequency Enabled"
        Me.chkEFreqEnabled.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkEFreqEnabled.UseVisualStyleBackColor = False
        '
        'chkAddContactLast
        '
        Me.chkAddContactLast.BackColor = System.Drawing.SystemColors.Control
        Me.chkAddContactLast.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkAddContactLast.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAddContactLast.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAddContactLast.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAddContactLast.Location = New System.Drawing.Point(339, 145)
        Me.chkAddContactLast.Name = "chkAddContactLast"
        Me.chkAddContactLast.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAddContactLast.Size = New System.Drawing.Size(126, 21)
        Me.chkAddContactLast.TabIndex = 101
        Me.chkAddContactLast.Text = "Add Contact Last"
        Me.chkAddContactLast.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkAddContactLast.UseVisualStyleBackColor = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.txtMaxAgeDays)
        Me.Frame2.Controls.Add(Me.txtCustomChitPrinterList)
        Me.Frame2.Controls.Add(Me.txtCustomChit)
        Me.Frame2.Controls.Add(Me.Label39)
        Me.Frame2.Controls.Add(Me.Label38)
        Me.Frame2.Controls.Add(Me.Label37)
        Me._SSTab1_TabPage_Aloha.Controls.Add(Me.Frame1)
        Me.Frame2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(325, 10)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(261, 88)
        Me.Frame2.TabIndex = 96
        Me.Frame2.TabStop = False
        Me.Frame2.Text = " Custom Chits "
        '
        'txtMaxAgeDays
        '
        Me.txtMaxAgeDays.AcceptsReturn = True
        Me.txtMaxAgeDays.BackColor = System.Drawing.SystemColors.Window
        Me.txtMaxAgeDays.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMaxAgeDays.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMaxAgeDays.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMaxAgeDays.Location = New System.Drawing.Point(113, 60)
        Me.txtMaxAgeDays.MaxLength = 0
        Me.txtMaxAgeDays.Name = "txtMaxAgeDays"
        Me.txtMaxAgeDays.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMaxAgeDays.Size = New System.Drawing.Size(41, 21)
        Me.txtMaxAgeDays.TabIndex = 99
        '
        'txtCustomChitPrinterList
        '
        Me.txtCustomChitPrinterList.AcceptsReturn = True
        Me.txtCustomChitPrinterList.BackColor = System.Drawing.SystemColors.Window
        Me.txtCustomChitPrinterList.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCustomChitPrinterList.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCustomChitPrinterList.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCustomChitPrinterList.Location = New System.Drawing.Point(113, 36)
        Me.txtCustomChitPrinterList.MaxLength = 0
        Me.txtCustomChitPrinterList.Name = "txtCustomChitPrinterList"
        Me.txtCustomChitPrinterList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCustomChitPrinterList.Size = New System.Drawing.Size(140, 21)
        Me.txtCustomChitPrinterList.TabIndex = 43
        '
        'txtCustomChit
        '
        Me.txtCustomChit.AcceptsReturn = True
        Me.txtCustomChit.BackColor = System.Drawing.SystemColors.Window
        Me.txtCustomChit.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCustomChit.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCustomChit.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCustomChit.Location = New System.Drawing.Point(113, 12)
        Me.txtCustomChit.MaxLength = 0
        Me.txtCustomChit.Name = "txtCustomChit"
        Me.txtCustomChit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCustomChit.Size = New System.Drawing.Size(140, 21)
        Me.txtCustomChit.TabIndex = 42
        '
        'Label39
        '
        Me.Label39.BackColor = System.Drawing.SystemColors.Control
        Me.Label39.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label39.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label39.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label39.Location = New System.Drawing.Point(6, 63)
        Me.Label39.Name = "Label39"
        Me.Label39.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label39.Size = New System.Drawing.Size(106, 17)
        Me.Label39.TabIndex = 100
        Me.Label39.Text = "Max Age Days:"
        Me.Label39.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label38
        '
        Me.Label38.BackColor = System.Drawing.SystemColors.Control
        Me.Label38.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label38.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label38.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label38.Location = New System.Drawing.Point(8, 39)
        Me.Label38.Name = "Label38"
        Me.Label38.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label38.Size = New System.Drawing.Size(106, 17)
        Me.Label38.TabIndex = 98
        Me.Label38.Text = "Printer ID(s):"
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label37
        '
        Me.Label37.BackColor = System.Drawing.SystemColors.Control
        Me.Label37.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label37.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label37.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label37.Location = New System.Drawing.Point(45, 15)
        Me.Label37.Name = "Label37"
        Me.Label37.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label37.Size = New System.Drawing.Size(69, 17)
        Me.Label37.TabIndex = 97
        Me.Label37.Text = "Chit Type:"
        Me.Label37.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.txtExtOrderItemID)
        Me.Frame1.Controls.Add(Me.txtExtOrderIDPrefix)
        Me.Frame1.Controls.Add(Me.Label36)
        Me.Frame1.Controls.Add(Me.Label35)
        Me.Frame1.Controls.Add(Me.chkAddExtOrderID)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(325, 275)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(261, 73)
        Me.Frame1.TabIndex = 93
        Me.Frame1.TabStop = False
        '
        'txtExtOrderItemID
        '
        Me.txtExtOrderItemID.AcceptsReturn = True
        Me.txtExtOrderItemID.BackColor = System.Drawing.SystemColors.Window
        Me.txtExtOrderItemID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtExtOrderItemID.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtExtOrderItemID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtExtOrderItemID.Location = New System.Drawing.Point(113, 46)
        Me.txtExtOrderItemID.MaxLength = 0
        Me.txtExtOrderItemID.Name = "txtExtOrderItemID"
        Me.txtExtOrderItemID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtExtOrderItemID.Size = New System.Drawing.Size(41, 21)
        Me.txtExtOrderItemID.TabIndex = 41
        '
        'txtExtOrderIDPrefix
        '
        Me.txtExtOrderIDPrefix.AcceptsReturn = True
        Me.txtExtOrderIDPrefix.BackColor = System.Drawing.SystemColors.Window
        Me.txtExtOrderIDPrefix.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtExtOrderIDPrefix.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtExtOrderIDPrefix.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtExtOrderIDPrefix.Location = New System.Drawing.Point(113, 22)
        Me.txtExtOrderIDPrefix.MaxLength = 0
        Me.txtExtOrderIDPrefix.Name = "txtExtOrderIDPrefix"
        Me.txtExtOrderIDPrefix.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtExtOrderIDPrefix.Size = New System.Drawing.Size(65, 21)
        Me.txtExtOrderIDPrefix.TabIndex = 40
        '
        'Label36
        '
        Me.Label36.BackColor = System.Drawing.SystemColors.Control
        Me.Label36.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label36.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label36.Location = New System.Drawing.Point(45, 49)
        Me.Label36.Name = "Label36"
        Me.Label36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label36.Size = New System.Drawing.Size(69, 17)
        Me.Label36.TabIndex = 95
        Me.Label36.Text = "Item ID:"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label35
        '
        Me.Label35.BackColor = System.Drawing.SystemColors.Control
        Me.Label35.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label35.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label35.Location = New System.Drawing.Point(45, 25)
        Me.Label35.Name = "Label35"
        Me.Label35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label35.Size = New System.Drawing.Size(69, 17)
        Me.Label35.TabIndex = 94
        Me.Label35.Text = "Prefix:"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkAddExtOrderID
        '
        Me.chkAddExtOrderID.BackColor = System.Drawing.SystemColors.Control
        Me.chkAddExtOrderID.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAddExtOrderID.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAddExtOrderID.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAddExtOrderID.Location = New System.Drawing.Point(11, 7)
        Me.chkAddExtOrderID.Name = "chkAddExtOrderID"
        Me.chkAddExtOrderID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAddExtOrderID.Size = New System.Drawing.Size(131, 16)
        Me.chkAddExtOrderID.TabIndex = 39
        Me.chkAddExtOrderID.Text = "Add External Order ID"
        Me.chkAddExtOrderID.UseVisualStyleBackColor = False
        '
        'chkCustForm
        '
        Me.chkCustForm.BackColor = System.Drawing.SystemColors.Control
        Me.chkCustForm.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkCustForm.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCustForm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkCustForm.Location = New System.Drawing.Point(23, 365)
        Me.chkCustForm.Name = "chkCustForm"
        Me.chkCustForm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkCustForm.Size = New System.Drawing.Size(91, 19)
        Me.chkCustForm.TabIndex = 37
        Me.chkCustForm.Text = "Custom Form"
        Me.chkCustForm.UseVisualStyleBackColor = False
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(6, 79)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(177, 19)
        Me.Label8.TabIndex = 88
        Me.Label8.Text = "Login Emp Password:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(6, 54)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(177, 19)
        Me.Label3.TabIndex = 84
        Me.Label3.Text = "Login Emp ID:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(6, 126)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(177, 19)
        Me.Label4.TabIndex = 83
        Me.Label4.Text = "Interface SERVER Term ID:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(6, 224)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(177, 19)
        Me.Label6.TabIndex = 81
        Me.Label6.Text = "Queue ID (Q/S Only):"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(6, 251)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(177, 19)
        Me.Label7.TabIndex = 80
        Me.Label7.Text = "Delivery Ticket Printer ID(s):"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(6, 276)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(177, 19)
        Me.Label9.TabIndex = 79
        Me.Label9.Text = "Message Printer ID(s):"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(6, 199)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(177, 19)
        Me.Label10.TabIndex = 78
        Me.Label10.Text = "Contact Menu Item ID:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label16.Location = New System.Drawing.Point(6, 305)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(177, 19)
        Me.Label16.TabIndex = 77
        Me.Label16.Text = "Payment Approval Timeout:"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.SystemColors.Control
        Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label19.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label19.Location = New System.Drawing.Point(6, 103)
        Me.Label19.Name = "Label19"
        Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label19.Size = New System.Drawing.Size(177, 19)
        Me.Label19.TabIndex = 76
        Me.Label19.Text = "Login Emp Job Code:"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.SystemColors.Control
        Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label20.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label20.Location = New System.Drawing.Point(324, 106)
        Me.Label20.Name = "Label20"
        Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label20.Size = New System.Drawing.Size(131, 17)
        Me.Label20.TabIndex = 75
        Me.Label20.Text = "Open Menu Item ID:"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCustFormPrinter
        '
        Me.lblCustFormPrinter.BackColor = System.Drawing.SystemColors.Control
        Me.lblCustFormPrinter.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCustFormPrinter.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCustFormPrinter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCustFormPrinter.Location = New System.Drawing.Point(128, 366)
        Me.lblCustFormPrinter.Name = "lblCustFormPrinter"
        Me.lblCustFormPrinter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCustFormPrinter.Size = New System.Drawing.Size(55, 17)
        Me.lblCustFormPrinter.TabIndex = 74
        Me.lblCustFormPrinter.Text = "Printer:"
        Me.lblCustFormPrinter.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label34
        '
        Me.Label34.BackColor = System.Drawing.SystemColors.Control
        Me.Label34.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label34.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label34.Location = New System.Drawing.Point(342, 272)
        Me.Label34.Name = "Label34"
        Me.Label34.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label34.Size = New System.Drawing.Size(177, 19)
        Me.Label34.TabIndex = 92
        Me.Label34.Text = "Default Table ID:"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label34.Visible = False
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(318, 329)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(177, 19)
        Me.Label5.TabIndex = 82
        Me.Label5.Text = "Login Manager ID:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label5.Visible = False
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label22.Location = New System.Drawing.Point(408, 303)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(113, 17)
        Me.Label22.TabIndex = 73
        Me.Label22.Text = "Void Reason ID:"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label22.Visible = False
        '
        '_SSTab1_TabPage_POSType
        '
        Me._SSTab1_TabPage_POSType.Controls.Add(Me.Panel1)
        Me._SSTab1_TabPage_POSType.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage_POSType.Name = "_SSTab1_TabPage_POSType"
        Me._SSTab1_TabPage_POSType.Padding = New System.Windows.Forms.Padding(3)
        Me._SSTab1_TabPage_POSType.Size = New System.Drawing.Size(603, 441)
        Me._SSTab1_TabPage_POSType.TabIndex = 7
        Me._SSTab1_TabPage_POSType.Text = "POS Type"
        Me._SSTab1_TabPage_POSType.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.rbM3700)
        Me.Panel1.Controls.Add(Me.rbDinerWare)
        Me.Panel1.Controls.Add(Me.rbAloha)
        Me.Panel1.Controls.Add(Me.Label43)
        Me.Panel1.Location = New System.Drawing.Point(15, 22)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(186, 128)
        Me.Panel1.TabIndex = 0
        '
        'rbM3700
        '
        Me.rbM3700.AutoSize = True
        Me.rbM3700.Location = New System.Drawing.Point(17, 63)
        Me.rbM3700.Name = "rbM3700"
        Me.rbM3700.Size = New System.Drawing.Size(84, 18)
        Me.rbM3700.TabIndex = 5
        Me.rbM3700.Text = "Micros 3700"
        Me.rbM3700.UseVisualStyleBackColor = True
        '
        'rbDinerWare
        '
        Me.rbDinerWare.AutoSize = True
        Me.rbDinerWare.Location = New System.Drawing.Point(17, 87)
        Me.rbDinerWare.Name = "rbDinerWare"
        Me.rbDinerWare.Size = New System.Drawing.Size(76, 18)
        Me.rbDinerWare.TabIndex = 4
        Me.rbDinerWare.Text = "DinerWare"
        Me.rbDinerWare.UseVisualStyleBackColor = True
        '
        'rbAloha
        '
        Me.rbAloha.AutoSize = True
        Me.rbAloha.Checked = True
        Me.rbAloha.Location = New System.Drawing.Point(17, 39)
        Me.rbAloha.Name = "rbAloha"
        Me.rbAloha.Size = New System.Drawing.Size(139, 18)
        Me.rbAloha.TabIndex = 1
        Me.rbAloha.TabStop = True
        Me.rbAloha.Text = "Aloha - COM Integration"
        Me.rbAloha.UseVisualStyleBackColor = True
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(14, 9)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(54, 14)
        Me.Label43.TabIndex = 0
        Me.Label43.Text = "POS Type"
        '
        '_ssTab1_TabPage_InStoreServices
        '
        Me._ssTab1_TabPage_InStoreServices.Controls.Add(Me.chkUseInStoreServices)
        Me._ssTab1_TabPage_InStoreServices.Controls.Add(Me.webServicesGroupbox)
        Me._ssTab1_TabPage_InStoreServices.Controls.Add(Me.GroupBox3)
        Me._ssTab1_TabPage_InStoreServices.Location = New System.Drawing.Point(4, 22)
        Me._ssTab1_TabPage_InStoreServices.Name = "_ssTab1_TabPage_InStoreServices"
        Me._ssTab1_TabPage_InStoreServices.Size = New System.Drawing.Size(603, 441)
        Me._ssTab1_TabPage_InStoreServices.TabIndex = 13
        Me._ssTab1_TabPage_InStoreServices.Text = "In Store Services"
        Me._ssTab1_TabPage_InStoreServices.UseVisualStyleBackColor = True
        '
        'chkUseInStoreServices
        '
        Me.chkUseInStoreServices.BackColor = System.Drawing.SystemColors.Control
        Me.chkUseInStoreServices.Checked = True
        Me.chkUseInStoreServices.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUseInStoreServices.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkUseInStoreServices.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseInStoreServices.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkUseInStoreServices.Location = New System.Drawing.Point(13, 15)
        Me.chkUseInStoreServices.Name = "chkUseInStoreServices"
        Me.chkUseInStoreServices.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkUseInStoreServices.Size = New System.Drawing.Size(153, 17)
        Me.chkUseInStoreServices.TabIndex = 69
        Me.chkUseInStoreServices.Text = "Use In Store Services"
        Me.chkUseInStoreServices.UseVisualStyleBackColor = False
        '
        'webServicesGroupbox
        '
        Me.webServicesGroupbox.BackColor = System.Drawing.SystemColors.Control
        Me.webServicesGroupbox.Controls.Add(Me.cbProcessUnencryptedReqs)
        Me.webServicesGroupbox.Controls.Add(Me.txtToken)
        Me.webServicesGroupbox.Controls.Add(Me.Label48)
        Me.webServicesGroupbox.Controls.Add(Me.txtInStoreServiceTcpPort)
        Me.webServicesGroupbox.Controls.Add(Me.txtInStoreServiceIpAddress)
        Me.webServicesGroupbox.Controls.Add(Me.Label82)
        Me.webServicesGroupbox.Controls.Add(Me.Label81)
        Me.webServicesGroupbox.Controls.Add(Me.Label53)
        Me.webServicesGroupbox.Controls.Add(Me.txtWSMaxResponseWait)
        Me.webServicesGroupbox.Controls.Add(Me.Label49)
        Me.webServicesGroupbox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.webServicesGroupbox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.webServicesGroupbox.Location = New System.Drawing.Point(13, 38)
        Me.webServicesGroupbox.Name = "webServicesGroupbox"
        Me.webServicesGroupbox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.webServicesGroupbox.Size = New System.Drawing.Size(577, 158)
        Me.webServicesGroupbox.TabIndex = 68
        Me.webServicesGroupbox.TabStop = False
        Me.webServicesGroupbox.Text = "Web Services Parameters"
        '
        'cbProcessUnencryptedReqs
        '
        Me.cbProcessUnencryptedReqs.AutoSize = True
        Me.cbProcessUnencryptedReqs.Location = New System.Drawing.Point(150, 133)
        Me.cbProcessUnencryptedReqs.Name = "cbProcessUnencryptedReqs"
        Me.cbProcessUnencryptedReqs.Size = New System.Drawing.Size(180, 18)
        Me.cbProcessUnencryptedReqs.TabIndex = 97
        Me.cbProcessUnencryptedReqs.Text = "Process Unencrypted Requests"
        Me.cbProcessUnencryptedReqs.UseVisualStyleBackColor = True
        '
        'txtToken
        '
        Me.txtToken.AcceptsReturn = True
        Me.txtToken.BackColor = System.Drawing.SystemColors.Window
        Me.txtToken.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtToken.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtToken.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtToken.Location = New System.Drawing.Point(150, 23)
        Me.txtToken.MaxLength = 0
        Me.txtToken.Name = "txtToken"
        Me.txtToken.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtToken.Size = New System.Drawing.Size(420, 21)
        Me.txtToken.TabIndex = 96
        Me.txtToken.Text = "1234567890"
        '
        'Label48
        '
        Me.Label48.BackColor = System.Drawing.SystemColors.Control
        Me.Label48.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label48.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label48.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label48.Location = New System.Drawing.Point(10, 25)
        Me.Label48.Name = "Label48"
        Me.Label48.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label48.Size = New System.Drawing.Size(134, 19)
        Me.Label48.TabIndex = 95
        Me.Label48.Text = "Token:"
        Me.Label48.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtInStoreServiceTcpPort
        '
        Me.txtInStoreServiceTcpPort.AcceptsReturn = True
        Me.txtInStoreServiceTcpPort.BackColor = System.Drawing.SystemColors.Window
        Me.txtInStoreServiceTcpPort.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInStoreServiceTcpPort.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtInStoreServiceTcpPort.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInStoreServiceTcpPort.Location = New System.Drawing.Point(150, 78)
        Me.txtInStoreServiceTcpPort.MaxLength = 0
        Me.txtInStoreServiceTcpPort.Name = "txtInStoreServiceTcpPort"
        Me.txtInStoreServiceTcpPort.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInStoreServiceTcpPort.Size = New System.Drawing.Size(52, 21)
        Me.txtInStoreServiceTcpPort.TabIndex = 94
        '
        'txtInStoreServiceIpAddress
        '
        Me.txtInStoreServiceIpAddress.AcceptsReturn = True
        Me.txtInStoreServiceIpAddress.BackColor = System.Drawing.SystemColors.Window
        Me.txtInStoreServiceIpAddress.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInStoreServiceIpAddress.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtInStoreServiceIpAddress.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInStoreServiceIpAddress.Location = New System.Drawing.Point(150, 51)
        Me.txtInStoreServiceIpAddress.MaxLength = 0
        Me.txtInStoreServiceIpAddress.Name = "txtInStoreServiceIpAddress"
        Me.txtInStoreServiceIpAddress.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInStoreServiceIpAddress.Size = New System.Drawing.Size(129, 21)
        Me.txtInStoreServiceIpAddress.TabIndex = 93
        '
        'Label82
        '
        Me.Label82.BackColor = System.Drawing.SystemColors.Control
        Me.Label82.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label82.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label82.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label82.Location = New System.Drawing.Point(10, 81)
        Me.Label82.Name = "Label82"
        Me.Label82.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label82.Size = New System.Drawing.Size(134, 19)
        Me.Label82.TabIndex = 92
        Me.Label82.Text = "Service Tcp Port:"
        Me.Label82.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label81
        '
        Me.Label81.BackColor = System.Drawing.SystemColors.Control
        Me.Label81.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label81.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label81.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label81.Location = New System.Drawing.Point(10, 54)
        Me.Label81.Name = "Label81"
        Me.Label81.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label81.Size = New System.Drawing.Size(134, 19)
        Me.Label81.TabIndex = 91
        Me.Label81.Text = "Service Ip Address:"
        Me.Label81.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label53
        '
        Me.Label53.BackColor = System.Drawing.SystemColors.Control
        Me.Label53.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label53.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label53.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label53.Location = New System.Drawing.Point(195, 108)
        Me.Label53.Name = "Label53"
        Me.Label53.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label53.Size = New System.Drawing.Size(84, 19)
        Me.Label53.TabIndex = 90
        Me.Label53.Text = "(seconds)"
        '
        'txtWSMaxResponseWait
        '
        Me.txtWSMaxResponseWait.AcceptsReturn = True
        Me.txtWSMaxResponseWait.BackColor = System.Drawing.SystemColors.Window
        Me.txtWSMaxResponseWait.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtWSMaxResponseWait.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWSMaxResponseWait.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtWSMaxResponseWait.Location = New System.Drawing.Point(150, 105)
        Me.txtWSMaxResponseWait.MaxLength = 0
        Me.txtWSMaxResponseWait.Name = "txtWSMaxResponseWait"
        Me.txtWSMaxResponseWait.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtWSMaxResponseWait.Size = New System.Drawing.Size(41, 21)
        Me.txtWSMaxResponseWait.TabIndex = 16
        '
        'Label49
        '
        Me.Label49.BackColor = System.Drawing.SystemColors.Control
        Me.Label49.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label49.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label49.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label49.Location = New System.Drawing.Point(10, 108)
        Me.Label49.Name = "Label49"
        Me.Label49.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label49.Size = New System.Drawing.Size(134, 19)
        Me.Label49.TabIndex = 89
        Me.Label49.Text = "Max Response Wait:"
        Me.Label49.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox3.Controls.Add(Me.txtExternalPublishingDirectory)
        Me.GroupBox3.Controls.Add(Me.Label52)
        Me.GroupBox3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox3.Location = New System.Drawing.Point(13, 213)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox3.Size = New System.Drawing.Size(577, 49)
        Me.GroupBox3.TabIndex = 66
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "External Interfaces"
        '
        'txtExternalPublishingDirectory
        '
        Me.txtExternalPublishingDirectory.AcceptsReturn = True
        Me.txtExternalPublishingDirectory.BackColor = System.Drawing.SystemColors.Window
        Me.txtExternalPublishingDirectory.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtExternalPublishingDirectory.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtExternalPublishingDirectory.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtExternalPublishingDirectory.Location = New System.Drawing.Point(144, 17)
        Me.txtExternalPublishingDirectory.MaxLength = 0
        Me.txtExternalPublishingDirectory.Name = "txtExternalPublishingDirectory"
        Me.txtExternalPublishingDirectory.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtExternalPublishingDirectory.Size = New System.Drawing.Size(420, 21)
        Me.txtExternalPublishingDirectory.TabIndex = 16
        '
        'Label52
        '
        Me.Label52.BackColor = System.Drawing.SystemColors.Control
        Me.Label52.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label52.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label52.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label52.Location = New System.Drawing.Point(4, 20)
        Me.Label52.Name = "Label52"
        Me.Label52.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label52.Size = New System.Drawing.Size(134, 19)
        Me.Label52.TabIndex = 89
        Me.Label52.Text = "Publishing Directory:"
        Me.Label52.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_SSTab1_TabPage_HTTPFILE
        '
        Me._SSTab1_TabPage_HTTPFILE.Controls.Add(Me.chkUseHTTP)
        Me._SSTab1_TabPage_HTTPFILE.Controls.Add(Me.frameHTTP)
        Me._SSTab1_TabPage_HTTPFILE.Controls.Add(Me.chkUseFile)
        Me._SSTab1_TabPage_HTTPFILE.Controls.Add(Me.frameFile)
        Me._SSTab1_TabPage_HTTPFILE.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage_HTTPFILE.Name = "_SSTab1_TabPage_HTTPFILE"
        Me._SSTab1_TabPage_HTTPFILE.Size = New System.Drawing.Size(603, 441)
        Me._SSTab1_TabPage_HTTPFILE.TabIndex = 1
        Me._SSTab1_TabPage_HTTPFILE.Text = "HTTP / FILE"
        Me._SSTab1_TabPage_HTTPFILE.UseVisualStyleBackColor = True
        '
        'chkUseHTTP
        '
        Me.chkUseHTTP.BackColor = System.Drawing.SystemColors.Control
        Me.chkUseHTTP.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkUseHTTP.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseHTTP.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkUseHTTP.Location = New System.Drawing.Point(8, 6)
        Me.chkUseHTTP.Name = "chkUseHTTP"
        Me.chkUseHTTP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkUseHTTP.Size = New System.Drawing.Size(153, 17)
        Me.chkUseHTTP.TabIndex = 7
        Me.chkUseHTTP.Text = "HTTP Interface Enabled"
        Me.chkUseHTTP.UseVisualStyleBackColor = False
        '
        'frameHTTP
        '
        Me.frameHTTP.BackColor = System.Drawing.SystemColors.Control
        Me.frameHTTP.Controls.Add(Me.txtClearResponseURL)
        Me.frameHTTP.Controls.Add(Me.txtClearRequestURL)
        Me.frameHTTP.Controls.Add(Me.chkUseHTTPPost)
        Me.frameHTTP.Controls.Add(Me.txtRequestFmt)
        Me.frameHTTP.Controls.Add(Me.txtChkFreq)
        Me.frameHTTP.Controls.Add(Me.txtRequestTimeout)
        Me.frameHTTP.Controls.Add(Me.txtSecureServiceURL)
        Me.frameHTTP.Controls.Add(Me.Label41)
        Me.frameHTTP.Controls.Add(Me.Label40)
        Me.frameHTTP.Controls.Add(Me.Label15)
        Me.frameHTTP.Controls.Add(Me.Label14)
        Me.frameHTTP.Controls.Add(Me.Label13)
        Me.frameHTTP.Controls.Add(Me.Label11)
        Me.frameHTTP.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frameHTTP.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frameHTTP.Location = New System.Drawing.Point(5, 25)
        Me.frameHTTP.Name = "frameHTTP"
        Me.frameHTTP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameHTTP.Size = New System.Drawing.Size(577, 199)
        Me.frameHTTP.TabIndex = 56
        Me.frameHTTP.TabStop = False
        Me.frameHTTP.Text = "HTTP Interface Parameters"
        '
        'txtClearResponseURL
        '
        Me.txtClearResponseURL.AcceptsReturn = True
        Me.txtClearResponseURL.BackColor = System.Drawing.SystemColors.Window
        Me.txtClearResponseURL.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtClearResponseURL.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtClearResponseURL.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtClearResponseURL.Location = New System.Drawing.Point(144, 69)
        Me.txtClearResponseURL.MaxLength = 0
        Me.txtClearResponseURL.Name = "txtClearResponseURL"
        Me.txtClearResponseURL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtClearResponseURL.Size = New System.Drawing.Size(420, 21)
        Me.txtClearResponseURL.TabIndex = 11
        '
        'txtClearRequestURL
        '
        Me.txtClearRequestURL.AcceptsReturn = True
        Me.txtClearRequestURL.BackColor = System.Drawing.SystemColors.Window
        Me.txtClearRequestURL.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtClearRequestURL.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtClearRequestURL.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtClearRequestURL.Location = New System.Drawing.Point(144, 48)
        Me.txtClearRequestURL.MaxLength = 0
        Me.txtClearRequestURL.Name = "txtClearRequestURL"
        Me.txtClearRequestURL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtClearRequestURL.Size = New System.Drawing.Size(420, 21)
        Me.txtClearRequestURL.TabIndex = 10
        '
        'chkUseHTTPPost
        '
        Me.chkUseHTTPPost.BackColor = System.Drawing.SystemColors.Control
        Me.chkUseHTTPPost.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkUseHTTPPost.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseHTTPPost.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkUseHTTPPost.Location = New System.Drawing.Point(16, 171)
        Me.chkUseHTTPPost.Name = "chkUseHTTPPost"
        Me.chkUseHTTPPost.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkUseHTTPPost.Size = New System.Drawing.Size(249, 17)
        Me.chkUseHTTPPost.TabIndex = 15
        Me.chkUseHTTPPost.Text = "Use HTTP Post instead of FTP to upload menu"
        Me.chkUseHTTPPost.UseVisualStyleBackColor = False
        '
        'txtRequestFmt
        '
        Me.txtRequestFmt.AcceptsReturn = True
        Me.txtRequestFmt.BackColor = System.Drawing.SystemColors.Window
        Me.txtRequestFmt.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRequestFmt.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRequestFmt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRequestFmt.Location = New System.Drawing.Point(144, 145)
        Me.txtRequestFmt.MaxLength = 0
        Me.txtRequestFmt.Name = "txtRequestFmt"
        Me.txtRequestFmt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRequestFmt.Size = New System.Drawing.Size(41, 21)
        Me.txtRequestFmt.TabIndex = 14
        '
        'txtChkFreq
        '
        Me.txtChkFreq.AcceptsReturn = True
        Me.txtChkFreq.BackColor = System.Drawing.SystemColors.Window
        Me.txtChkFreq.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtChkFreq.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtChkFreq.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtChkFreq.Location = New System.Drawing.Point(144, 121)
        Me.txtChkFreq.MaxLength = 0
        Me.txtChkFreq.Name = "txtChkFreq"
        Me.txtChkFreq.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtChkFreq.Size = New System.Drawing.Size(41, 21)
        Me.txtChkFreq.TabIndex = 13
        '
        'txtRequestTimeout
        '
        Me.txtRequestTimeout.AcceptsReturn = True
        Me.txtRequestTimeout.BackColor = System.Drawing.SystemColors.Window
        Me.txtRequestTimeout.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRequestTimeout.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRequestTimeout.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRequestTimeout.Location = New System.Drawing.Point(144, 97)
        Me.txtRequestTimeout.MaxLength = 0
        Me.txtRequestTimeout.Name = "txtRequestTimeout"
        Me.txtRequestTimeout.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRequestTimeout.Size = New System.Drawing.Size(41, 21)
        Me.txtRequestTimeout.TabIndex = 12
        '
        'txtSecureServiceURL
        '
        Me.txtSecureServiceURL.AcceptsReturn = True
        Me.txtSecureServiceURL.BackColor = System.Drawing.SystemColors.Window
        Me.txtSecureServiceURL.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSecureServiceURL.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSecureServiceURL.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSecureServiceURL.Location = New System.Drawing.Point(144, 21)
        Me.txtSecureServiceURL.MaxLength = 0
        Me.txtSecureServiceURL.Name = "txtSecureServiceURL"
        Me.txtSecureServiceURL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSecureServiceURL.Size = New System.Drawing.Size(420, 21)
        Me.txtSecureServiceURL.TabIndex = 9
        '
        'Label41
        '
        Me.Label41.BackColor = System.Drawing.SystemColors.Control
        Me.Label41.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label41.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label41.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label41.Location = New System.Drawing.Point(4, 72)
        Me.Label41.Name = "Label41"
        Me.Label41.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label41.Size = New System.Drawing.Size(134, 19)
        Me.Label41.TabIndex = 103
        Me.Label41.Text = "Clear Response URL:"
        Me.Label41.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label40
        '
        Me.Label40.BackColor = System.Drawing.SystemColors.Control
        Me.Label40.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label40.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label40.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label40.Location = New System.Drawing.Point(4, 52)
        Me.Label40.Name = "Label40"
        Me.Label40.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label40.Size = New System.Drawing.Size(134, 19)
        Me.Label40.TabIndex = 102
        Me.Label40.Text = "Clear Request URL:"
        Me.Label40.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label15.Location = New System.Drawing.Point(4, 148)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(134, 19)
        Me.Label15.TabIndex = 60
        Me.Label15.Text = "Request Format:"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(4, 124)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(134, 19)
        Me.Label14.TabIndex = 59
        Me.Label14.Text = "Check Frequency:"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Location = New System.Drawing.Point(4, 100)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(134, 19)
        Me.Label13.TabIndex = 58
        Me.Label13.Text = "Request Timeout:"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(4, 24)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(134, 19)
        Me.Label11.TabIndex = 57
        Me.Label11.Text = "Secure Service URL:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkUseFile
        '
        Me.chkUseFile.BackColor = System.Drawing.SystemColors.Control
        Me.chkUseFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkUseFile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkUseFile.Location = New System.Drawing.Point(164, 6)
        Me.chkUseFile.Name = "chkUseFile"
        Me.chkUseFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkUseFile.Size = New System.Drawing.Size(153, 17)
        Me.chkUseFile.TabIndex = 8
        Me.chkUseFile.Text = "File Interface Enabled"
        Me.chkUseFile.UseVisualStyleBackColor = False
        '
        'frameFile
        '
        Me.frameFile.BackColor = System.Drawing.SystemColors.Control
        Me.frameFile.Controls.Add(Me.txtResponseDirectory)
        Me.frameFile.Controls.Add(Me.txtNewTicketDirectory)
        Me.frameFile.Controls.Add(Me.txtFileChkFreq)
        Me.frameFile.Controls.Add(Me.Label32)
        Me.frameFile.Controls.Add(Me.Label12)
        Me.frameFile.Controls.Add(Me.Label21)
        Me.frameFile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frameFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frameFile.Location = New System.Drawing.Point(5, 229)
        Me.frameFile.Name = "frameFile"
        Me.frameFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameFile.Size = New System.Drawing.Size(577, 97)
        Me.frameFile.TabIndex = 64
        Me.frameFile.TabStop = False
        Me.frameFile.Text = "File Interface Parameters"
        '
        'txtResponseDirectory
        '
        Me.txtResponseDirectory.AcceptsReturn = True
        Me.txtResponseDirectory.BackColor = System.Drawing.SystemColors.Window
        Me.txtResponseDirectory.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtResponseDirectory.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResponseDirectory.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResponseDirectory.Location = New System.Drawing.Point(144, 43)
        Me.txtResponseDirectory.MaxLength = 0
        Me.txtResponseDirectory.Name = "txtResponseDirectory"
        Me.txtResponseDirectory.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResponseDirectory.Size = New System.Drawing.Size(420, 21)
        Me.txtResponseDirectory.TabIndex = 17
        '
        'txtNewTicketDirectory
        '
        Me.txtNewTicketDirectory.AcceptsReturn = True
        Me.txtNewTicketDirectory.BackColor = System.Drawing.SystemColors.Window
        Me.txtNewTicketDirectory.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNewTicketDirectory.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNewTicketDirectory.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtNewTicketDirectory.Location = New System.Drawing.Point(144, 17)
        Me.txtNewTicketDirectory.MaxLength = 0
        Me.txtNewTicketDirectory.Name = "txtNewTicketDirectory"
        Me.txtNewTicketDirectory.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtNewTicketDirectory.Size = New System.Drawing.Size(420, 21)
        Me.txtNewTicketDirectory.TabIndex = 16
        '
        'txtFileChkFreq
        '
        Me.txtFileChkFreq.AcceptsReturn = True
        Me.txtFileChkFreq.BackColor = System.Drawing.SystemColors.Window
        Me.txtFileChkFreq.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFileChkFreq.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFileChkFreq.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFileChkFreq.Location = New System.Drawing.Point(144, 69)
        Me.txtFileChkFreq.MaxLength = 0
        Me.txtFileChkFreq.Name = "txtFileChkFreq"
        Me.txtFileChkFreq.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFileChkFreq.Size = New System.Drawing.Size(41, 21)
        Me.txtFileChkFreq.TabIndex = 18
        '
        'Label32
        '
        Me.Label32.BackColor = System.Drawing.SystemColors.Control
        Me.Label32.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label32.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label32.Location = New System.Drawing.Point(4, 46)
        Me.Label32.Name = "Label32"
        Me.Label32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label32.Size = New System.Drawing.Size(134, 19)
        Me.Label32.TabIndex = 90
        Me.Label32.Text = "Response Directory:"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(4, 20)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(134, 19)
        Me.Label12.TabIndex = 89
        Me.Label12.Text = "New Ticket Directory:"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.SystemColors.Control
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label21.Location = New System.Drawing.Point(4, 72)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(134, 19)
        Me.Label21.TabIndex = 65
        Me.Label21.Text = "Check Frequency:"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_SSTab1_TabPage_General
        '
        Me._SSTab1_TabPage_General.Controls.Add(Me.Label1)
        Me._SSTab1_TabPage_General.Controls.Add(Me.Label31)
        Me._SSTab1_TabPage_General.Controls.Add(Me.Label33)
        Me._SSTab1_TabPage_General.Controls.Add(Me.txtSiteID)
        Me._SSTab1_TabPage_General.Controls.Add(Me.txtAltLicURL)
        Me._SSTab1_TabPage_General.Controls.Add(Me.txtDebugLevel)
        Me._SSTab1_TabPage_General.Controls.Add(Me.chkMinimize)
        Me._SSTab1_TabPage_General.Controls.Add(Me.cmdChangePassword)
        Me._SSTab1_TabPage_General.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage_General.Name = "_SSTab1_TabPage_General"
        Me._SSTab1_TabPage_General.Size = New System.Drawing.Size(603, 441)
        Me._SSTab1_TabPage_General.TabIndex = 0
        Me._SSTab1_TabPage_General.Text = "General"
        Me._SSTab1_TabPage_General.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(73, 35)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(65, 17)
        Me.Label1.TabIndex = 85
        Me.Label1.Text = "Site ID:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label31
        '
        Me.Label31.BackColor = System.Drawing.SystemColors.Control
        Me.Label31.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label31.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label31.Location = New System.Drawing.Point(1, 59)
        Me.Label31.Name = "Label31"
        Me.Label31.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label31.Size = New System.Drawing.Size(137, 17)
        Me.Label31.TabIndex = 87
        Me.Label31.Text = "Alt. LTT. License URL:"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label33
        '
        Me.Label33.BackColor = System.Drawing.SystemColors.Control
        Me.Label33.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label33.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label33.Location = New System.Drawing.Point(1, 82)
        Me.Label33.Name = "Label33"
        Me.Label33.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label33.Size = New System.Drawing.Size(137, 17)
        Me.Label33.TabIndex = 91
        Me.Label33.Text = "Diagnostic Msg Level:"
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtSiteID
        '
        Me.txtSiteID.AcceptsReturn = True
        Me.txtSiteID.BackColor = System.Drawing.SystemColors.Window
        Me.txtSiteID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSiteID.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSiteID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSiteID.Location = New System.Drawing.Point(144, 32)
        Me.txtSiteID.MaxLength = 0
        Me.txtSiteID.Name = "txtSiteID"
        Me.txtSiteID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSiteID.Size = New System.Drawing.Size(129, 21)
        Me.txtSiteID.TabIndex = 2
        '
        'txtAltLicURL
        '
        Me.txtAltLicURL.AcceptsReturn = True
        Me.txtAltLicURL.BackColor = System.Drawing.SystemColors.Window
        Me.txtAltLicURL.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtAltLicURL.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAltLicURL.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtAltLicURL.Location = New System.Drawing.Point(144, 56)
        Me.txtAltLicURL.MaxLength = 0
        Me.txtAltLicURL.Name = "txtAltLicURL"
        Me.txtAltLicURL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtAltLicURL.Size = New System.Drawing.Size(435, 21)
        Me.txtAltLicURL.TabIndex = 3
        '
        'txtDebugLevel
        '
        Me.txtDebugLevel.AcceptsReturn = True
        Me.txtDebugLevel.BackColor = System.Drawing.SystemColors.Window
        Me.txtDebugLevel.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDebugLevel.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDebugLevel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDebugLevel.Location = New System.Drawing.Point(144, 79)
        Me.txtDebugLevel.MaxLength = 0
        Me.txtDebugLevel.Name = "txtDebugLevel"
        Me.txtDebugLevel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDebugLevel.Size = New System.Drawing.Size(46, 21)
        Me.txtDebugLevel.TabIndex = 4
        '
        'chkMinimize
        '
        Me.chkMinimize.BackColor = System.Drawing.SystemColors.Control
        Me.chkMinimize.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMinimize.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMinimize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMinimize.Location = New System.Drawing.Point(144, 104)
        Me.chkMinimize.Name = "chkMinimize"
        Me.chkMinimize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMinimize.Size = New System.Drawing.Size(233, 22)
        Me.chkMinimize.TabIndex = 5
        Me.chkMinimize.Text = "Minimize Console on Startup"
        Me.chkMinimize.UseVisualStyleBackColor = False
        '
        'cmdChangePassword
        '
        Me.cmdChangePassword.BackColor = System.Drawing.SystemColors.Control
        Me.cmdChangePassword.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdChangePassword.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdChangePassword.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdChangePassword.Location = New System.Drawing.Point(8, 154)
        Me.cmdChangePassword.Name = "cmdChangePassword"
        Me.cmdChangePassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdChangePassword.Size = New System.Drawing.Size(130, 33)
        Me.cmdChangePassword.TabIndex = 6
        Me.cmdChangePassword.Text = "Change Password"
        Me.cmdChangePassword.UseVisualStyleBackColor = False
        '
        'SSTab1
        '
        Me.SSTab1.CausesValidation = False
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage_General)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage_HTTPFILE)
        Me.SSTab1.Controls.Add(Me._ssTab1_TabPage_InStoreServices)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage_POSType)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage_Aloha)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage_Micros)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage_Dinerware)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage_PaymentRetrieval)
        Me.SSTab1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTab1.Location = New System.Drawing.Point(2, 3)
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 0
        Me.SSTab1.Size = New System.Drawing.Size(611, 467)
        Me.SSTab1.TabIndex = 1
        Me.SSTab1.Visible = False
        '
        '_SSTab1_TabPage_Micros
        '
        Me._SSTab1_TabPage_Micros.Controls.Add(Me.Label56)
        Me._SSTab1_TabPage_Micros.Controls.Add(Me.tbRes5Item)
        Me._SSTab1_TabPage_Micros.Controls.Add(Me.rbMicrosDB5)
        Me._SSTab1_TabPage_Micros.Controls.Add(Me.rbMicrosDB4)
        Me._SSTab1_TabPage_Micros.Controls.Add(Me.tbM3700DBPassword)
        Me._SSTab1_TabPage_Micros.Controls.Add(Me.btnTestMicrosDBConn)
        Me._SSTab1_TabPage_Micros.Controls.Add(Me.tbM3700DBUser)
        Me._SSTab1_TabPage_Micros.Controls.Add(Me.tbM3700DBName)
        Me._SSTab1_TabPage_Micros.Controls.Add(Me.tbM3700ServiceTotal)
        Me._SSTab1_TabPage_Micros.Controls.Add(Me.tbM3700RevCenter)
        Me._SSTab1_TabPage_Micros.Controls.Add(Me.tbM3700ApiEmployee)
        Me._SSTab1_TabPage_Micros.Controls.Add(Me.tbM3700TableNumber)
        Me._SSTab1_TabPage_Micros.Controls.Add(Me.Label42)
        Me._SSTab1_TabPage_Micros.Controls.Add(Me.Label30)
        Me._SSTab1_TabPage_Micros.Controls.Add(Me.Label29)
        Me._SSTab1_TabPage_Micros.Controls.Add(Me.Label28)
        Me._SSTab1_TabPage_Micros.Controls.Add(Me.Label27)
        Me._SSTab1_TabPage_Micros.Controls.Add(Me.Label26)
        Me._SSTab1_TabPage_Micros.Controls.Add(Me.Label25)
        Me._SSTab1_TabPage_Micros.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage_Micros.Name = "_SSTab1_TabPage_Micros"
        Me._SSTab1_TabPage_Micros.Padding = New System.Windows.Forms.Padding(3)
        Me._SSTab1_TabPage_Micros.Size = New System.Drawing.Size(603, 441)
        Me._SSTab1_TabPage_Micros.TabIndex = 15
        Me._SSTab1_TabPage_Micros.Text = "Micros 3700"
        Me._SSTab1_TabPage_Micros.UseVisualStyleBackColor = True
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Location = New System.Drawing.Point(208, 195)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(112, 14)
        Me.Label56.TabIndex = 19
        Me.Label56.Text = "Res 5 Payment Item Id"
        '
        'tbRes5Item
        '
        Me.tbRes5Item.Location = New System.Drawing.Point(332, 192)
        Me.tbRes5Item.Name = "tbRes5Item"
        Me.tbRes5Item.Size = New System.Drawing.Size(100, 20)
        Me.tbRes5Item.TabIndex = 18
        '
        'rbMicrosDB5
        '
        Me.rbMicrosDB5.AutoSize = True
        Me.rbMicrosDB5.Location = New System.Drawing.Point(344, 155)
        Me.rbMicrosDB5.Name = "rbMicrosDB5"
        Me.rbMicrosDB5.Size = New System.Drawing.Size(88, 18)
        Me.rbMicrosDB5.TabIndex = 15
        Me.rbMicrosDB5.TabStop = True
        Me.rbMicrosDB5.Text = "RES 5 Series"
        Me.rbMicrosDB5.UseVisualStyleBackColor = True
        '
        'rbMicrosDB4
        '
        Me.rbMicrosDB4.AutoSize = True
        Me.rbMicrosDB4.Location = New System.Drawing.Point(238, 155)
        Me.rbMicrosDB4.Name = "rbMicrosDB4"
        Me.rbMicrosDB4.Size = New System.Drawing.Size(88, 18)
        Me.rbMicrosDB4.TabIndex = 14
        Me.rbMicrosDB4.TabStop = True
        Me.rbMicrosDB4.Text = "RES 4 Series"
        Me.rbMicrosDB4.UseVisualStyleBackColor = True
        '
        'tbM3700DBPassword
        '
        Me.tbM3700DBPassword.Location = New System.Drawing.Point(332, 282)
        Me.tbM3700DBPassword.Name = "tbM3700DBPassword"
        Me.tbM3700DBPassword.Size = New System.Drawing.Size(100, 20)
        Me.tbM3700DBPassword.TabIndex = 13
        '
        'btnTestMicrosDBConn
        '
        Me.btnTestMicrosDBConn.Location = New System.Drawing.Point(238, 318)
        Me.btnTestMicrosDBConn.Name = "btnTestMicrosDBConn"
        Me.btnTestMicrosDBConn.Size = New System.Drawing.Size(130, 33)
        Me.btnTestMicrosDBConn.TabIndex = 17
        Me.btnTestMicrosDBConn.Text = "Test DB Connection"
        Me.btnTestMicrosDBConn.UseVisualStyleBackColor = True
        '
        'tbM3700DBUser
        '
        Me.tbM3700DBUser.Location = New System.Drawing.Point(332, 256)
        Me.tbM3700DBUser.Name = "tbM3700DBUser"
        Me.tbM3700DBUser.Size = New System.Drawing.Size(100, 20)
        Me.tbM3700DBUser.TabIndex = 12
        '
        'tbM3700DBName
        '
        Me.tbM3700DBName.Location = New System.Drawing.Point(332, 230)
        Me.tbM3700DBName.Name = "tbM3700DBName"
        Me.tbM3700DBName.Size = New System.Drawing.Size(100, 20)
        Me.tbM3700DBName.TabIndex = 11
        '
        'tbM3700ServiceTotal
        '
        Me.tbM3700ServiceTotal.Location = New System.Drawing.Point(332, 114)
        Me.tbM3700ServiceTotal.Name = "tbM3700ServiceTotal"
        Me.tbM3700ServiceTotal.Size = New System.Drawing.Size(100, 20)
        Me.tbM3700ServiceTotal.TabIndex = 10
        '
        'tbM3700RevCenter
        '
        Me.tbM3700RevCenter.Location = New System.Drawing.Point(332, 86)
        Me.tbM3700RevCenter.Name = "tbM3700RevCenter"
        Me.tbM3700RevCenter.Size = New System.Drawing.Size(100, 20)
        Me.tbM3700RevCenter.TabIndex = 9
        '
        'tbM3700ApiEmployee
        '
        Me.tbM3700ApiEmployee.Location = New System.Drawing.Point(332, 60)
        Me.tbM3700ApiEmployee.Name = "tbM3700ApiEmployee"
        Me.tbM3700ApiEmployee.Size = New System.Drawing.Size(100, 20)
        Me.tbM3700ApiEmployee.TabIndex = 8
        '
        'tbM3700TableNumber
        '
        Me.tbM3700TableNumber.Location = New System.Drawing.Point(332, 34)
        Me.tbM3700TableNumber.Name = "tbM3700TableNumber"
        Me.tbM3700TableNumber.Size = New System.Drawing.Size(100, 20)
        Me.tbM3700TableNumber.TabIndex = 7
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(220, 281)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(106, 14)
        Me.Label42.TabIndex = 6
        Me.Label42.Text = "Database Password"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(247, 253)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(79, 14)
        Me.Label30.TabIndex = 5
        Me.Label30.Text = "Database User"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(243, 230)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(83, 14)
        Me.Label29.TabIndex = 4
        Me.Label29.Text = "Database Name"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(208, 114)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(116, 14)
        Me.Label28.TabIndex = 3
        Me.Label28.Text = "Service Total Tender Id"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(193, 85)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(133, 14)
        Me.Label27.TabIndex = 2
        Me.Label27.Text = "Default Revenue Center Id"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(214, 61)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(112, 14)
        Me.Label26.TabIndex = 1
        Me.Label26.Text = "API Employee Number"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(216, 37)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(109, 14)
        Me.Label25.TabIndex = 0
        Me.Label25.Text = "Default Table Number"
        '
        '_SSTab1_TabPage_PaymentRetrieval
        '
        Me._SSTab1_TabPage_PaymentRetrieval.Controls.Add(Me.prHostPwd)
        Me._SSTab1_TabPage_PaymentRetrieval.Controls.Add(Me.Label24)
        Me._SSTab1_TabPage_PaymentRetrieval.Controls.Add(Me.prHostId)
        Me._SSTab1_TabPage_PaymentRetrieval.Controls.Add(Me.Label23)
        Me._SSTab1_TabPage_PaymentRetrieval.Controls.Add(Me.prClientCertificatePassword)
        Me._SSTab1_TabPage_PaymentRetrieval.Controls.Add(Me.Label18)
        Me._SSTab1_TabPage_PaymentRetrieval.Controls.Add(Me.prClientCertificateFilename)
        Me._SSTab1_TabPage_PaymentRetrieval.Controls.Add(Me.Label17)
        Me._SSTab1_TabPage_PaymentRetrieval.Controls.Add(Me.prWebserviceEndpoint)
        Me._SSTab1_TabPage_PaymentRetrieval.Controls.Add(Me.Label2)
        Me._SSTab1_TabPage_PaymentRetrieval.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage_PaymentRetrieval.Name = "_SSTab1_TabPage_PaymentRetrieval"
        Me._SSTab1_TabPage_PaymentRetrieval.Size = New System.Drawing.Size(603, 441)
        Me._SSTab1_TabPage_PaymentRetrieval.TabIndex = 14
        Me._SSTab1_TabPage_PaymentRetrieval.Text = "Payment Retrieval"
        Me._SSTab1_TabPage_PaymentRetrieval.UseVisualStyleBackColor = True
        '
        'prHostPwd
        '
        Me.prHostPwd.AcceptsReturn = True
        Me.prHostPwd.BackColor = System.Drawing.SystemColors.Window
        Me.prHostPwd.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.prHostPwd.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.prHostPwd.ForeColor = System.Drawing.SystemColors.WindowText
        Me.prHostPwd.Location = New System.Drawing.Point(200, 134)
        Me.prHostPwd.MaxLength = 0
        Me.prHostPwd.Name = "prHostPwd"
        Me.prHostPwd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.prHostPwd.Size = New System.Drawing.Size(115, 21)
        Me.prHostPwd.TabIndex = 93
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.Color.Transparent
        Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label24.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label24.Location = New System.Drawing.Point(17, 137)
        Me.Label24.Name = "Label24"
        Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label24.Size = New System.Drawing.Size(177, 19)
        Me.Label24.TabIndex = 94
        Me.Label24.Text = "Host Password:"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'prHostId
        '
        Me.prHostId.AcceptsReturn = True
        Me.prHostId.BackColor = System.Drawing.SystemColors.Window
        Me.prHostId.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.prHostId.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.prHostId.ForeColor = System.Drawing.SystemColors.WindowText
        Me.prHostId.Location = New System.Drawing.Point(200, 107)
        Me.prHostId.MaxLength = 0
        Me.prHostId.Name = "prHostId"
        Me.prHostId.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.prHostId.Size = New System.Drawing.Size(115, 21)
        Me.prHostId.TabIndex = 91
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.Color.Transparent
        Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label23.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label23.Location = New System.Drawing.Point(17, 110)
        Me.Label23.Name = "Label23"
        Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label23.Size = New System.Drawing.Size(177, 19)
        Me.Label23.TabIndex = 92
        Me.Label23.Text = "Host Id:"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'prClientCertificatePassword
        '
        Me.prClientCertificatePassword.AcceptsReturn = True
        Me.prClientCertificatePassword.BackColor = System.Drawing.SystemColors.Window
        Me.prClientCertificatePassword.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.prClientCertificatePassword.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.prClientCertificatePassword.ForeColor = System.Drawing.SystemColors.WindowText
        Me.prClientCertificatePassword.Location = New System.Drawing.Point(200, 80)
        Me.prClientCertificatePassword.MaxLength = 0
        Me.prClientCertificatePassword.Name = "prClientCertificatePassword"
        Me.prClientCertificatePassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.prClientCertificatePassword.Size = New System.Drawing.Size(115, 21)
        Me.prClientCertificatePassword.TabIndex = 89
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.Color.Transparent
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label18.Location = New System.Drawing.Point(17, 83)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(177, 19)
        Me.Label18.TabIndex = 90
        Me.Label18.Text = "Client Certificate Password:"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'prClientCertificateFilename
        '
        Me.prClientCertificateFilename.AcceptsReturn = True
        Me.prClientCertificateFilename.BackColor = System.Drawing.SystemColors.Window
        Me.prClientCertificateFilename.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.prClientCertificateFilename.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.prClientCertificateFilename.ForeColor = System.Drawing.SystemColors.WindowText
        Me.prClientCertificateFilename.Location = New System.Drawing.Point(200, 53)
        Me.prClientCertificateFilename.MaxLength = 0
        Me.prClientCertificateFilename.Name = "prClientCertificateFilename"
        Me.prClientCertificateFilename.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.prClientCertificateFilename.Size = New System.Drawing.Size(115, 21)
        Me.prClientCertificateFilename.TabIndex = 87
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label17.Location = New System.Drawing.Point(17, 56)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(177, 19)
        Me.Label17.TabIndex = 88
        Me.Label17.Text = "Client Certificate Filename:"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'prWebserviceEndpoint
        '
        Me.prWebserviceEndpoint.AcceptsReturn = True
        Me.prWebserviceEndpoint.BackColor = System.Drawing.SystemColors.Window
        Me.prWebserviceEndpoint.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.prWebserviceEndpoint.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.prWebserviceEndpoint.ForeColor = System.Drawing.SystemColors.WindowText
        Me.prWebserviceEndpoint.Location = New System.Drawing.Point(200, 26)
        Me.prWebserviceEndpoint.MaxLength = 0
        Me.prWebserviceEndpoint.Name = "prWebserviceEndpoint"
        Me.prWebserviceEndpoint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.prWebserviceEndpoint.Size = New System.Drawing.Size(321, 21)
        Me.prWebserviceEndpoint.TabIndex = 85
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(17, 29)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(177, 19)
        Me.Label2.TabIndex = 86
        Me.Label2.Text = "Webservice Endpoint:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(632, 521)
        Me.Controls.Add(Me.SSTab1)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.lblVersion)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 29)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "SimplicityPOS CLIENT CONFIGURATION"
        Me._SSTab1_TabPage_Dinerware.ResumeLayout(False)
        Me._SSTab1_TabPage_Dinerware.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me._SSTab1_TabPage_Aloha.ResumeLayout(False)
        Me._SSTab1_TabPage_Aloha.PerformLayout()
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me._SSTab1_TabPage_POSType.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me._ssTab1_TabPage_InStoreServices.ResumeLayout(False)
        Me.webServicesGroupbox.ResumeLayout(False)
        Me.webServicesGroupbox.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me._SSTab1_TabPage_HTTPFILE.ResumeLayout(False)
        Me.frameHTTP.ResumeLayout(False)
        Me.frameHTTP.PerformLayout()
        Me.frameFile.ResumeLayout(False)
        Me.frameFile.PerformLayout()
        Me._SSTab1_TabPage_General.ResumeLayout(False)
        Me._SSTab1_TabPage_General.PerformLayout()
        Me.SSTab1.ResumeLayout(False)
        Me._SSTab1_TabPage_Micros.ResumeLayout(False)
        Me._SSTab1_TabPage_Micros.PerformLayout()
        Me._SSTab1_TabPage_PaymentRetrieval.ResumeLayout(False)
        Me._SSTab1_TabPage_PaymentRetrieval.PerformLayout()
        Me.ResumeLayout(False)

End Sub
End Class
