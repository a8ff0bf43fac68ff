' Loads the saved configuration into the main form's controls and supplies the helpers that
' loading depends on. Initialize opens AppSettings with m_password, reads each section into text
' boxes, check boxes and radio buttons, and then uses the GENERAL POS value to title the form and
' drop the tab pages of the other point-of-sale types. For the DINERWARE type it reads database
' settings from the registry through RegValue, builds gloDinerwareDBConnectionString, rewrites a
' Web.Config connection string, and only then fills the pull-down lists from that string. The
' combo handlers copy a chosen item's ID into its text box after a confirmation prompt. The button
' handlers end running IBER/IBERQS processes or test a database connection built by getResConnStr.
Option Strict Off
Option Explicit On

Imports DorroVia.POSLink
Imports DorroVia.POSLink.SecureConfiguration
Imports DorroVia.Common.InfrastructureServices
Imports ADODB
Imports Microsoft.Win32
Imports System.Xml


Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when every read and control assignment finishes. Any exception shows the
    ''' full exception text and returns False, with the controls filled up to the failing step.
    ''' Order matters in one place: the DINERWARE branch must build gloDinerwareDBConnectionString
    ''' before the pull-down lists are filled from it.
    ''' </summary>
    Private Function Initialize() As Boolean

        Dim OK As Boolean = False
        Dim oAppSettings As AppSettings

        Try

            OK = False
            ' Every later read in this method goes through this one AppSettings object. Its typed
            ' getters take a fallback value as their third argument.
            oAppSettings = AppSettings.Open(m_password)
            ' These two values go into form fields rather than onto any control in this method.
            m_subMenuFilter = Trim(oAppSettings.GetValue("GENERAL", "SUBMENUFILTER"))
            m_filterType = Trim(oAppSettings.GetValue("GENERAL", "FILTERTYPE"))
            ' Each Boolean setting is turned into an explicit Checked or Unchecked state, so the
            ' stored value decides the box rather than the designer default.
            Dim bMinimize As Boolean = oAppSettings.GetBoolValue("GENERAL", "MINIMIZE", False)
            Select Case bMinimize
                Case True
                    chkMinimize.CheckState = System.Windows.Forms.CheckState.Checked
                Case Else
                    chkMinimize.CheckState = System.Windows.Forms.CheckState.Unchecked
            End Select
            txtAltLicURL.Text = Trim(oAppSettings.GetValue("GENERAL", "ALTLICURL"))

            'Aloha Configuration Data Gets loaded here
            txtSiteID.Text = Trim(oAppSettings.GetValue("GENERAL", "SITEID"))
            ' Integer settings are converted back to text for display. For example, VOIDREASONID
            ' is read with a fallback of 1 and PAYAPPROVETIMEOUT with 60.
            txtDebugLevel.Text = oAppSettings.GetInt32("GENERAL", "DEBUGLEVEL", 0).ToString()
            txtEmpID.Text = oAppSettings.GetInt32("ALOHAINT", "COMEMPID", 0).ToString()
            txtAlohaLoginPassword.Text = Trim(oAppSettings.GetValue("ALOHAINT", "COMEMPPW"))
            txtJobCode.Text = oAppSettings.GetInt32("ALOHAINT", "COMEMPJC", 0).ToString()
            txtTermID.Text = oAppSettings.GetInt32("ALOHAINT", "TERMID", 0).ToString()
            txtIntTermID.Text = oAppSettings.GetInt32("ALOHAINT", "INTTERMID", 0).ToString()
            txtMgrID.Text = oAppSettings.GetInt32("ALOHAINT", "COMMANAGERID", 0).ToString()
            txtQueueID.Text = oAppSettings.GetInt32("ALOHAINT", "QUEUEID", 0).ToString()
            txtDefaultTableID.Text = oAppSettings.GetInt32("ALOHAINT", "DEFAULTTBLID", 0).ToString()
            ' The two printer IDs are read as raw strings, neither trimmed nor parsed, unlike the
            ' integer settings around them.
            txtDelPtrID.Text = oAppSettings.GetValue("ALOHAINT", "DELTICKETPRINTERID")
            txtMsgPtrID.Text = oAppSettings.GetValue("ALOHAINT", "MSGPRINTERID")
            txtContactMenuItemID.Text = oAppSettings.GetInt32("ALOHAINT", "CONTACTMENUITEMID", 0).ToString()
            txtOpenMenuItemID.Text = oAppSettings.GetInt32("ALOHAINT", "OPENITEMID", 0).ToString()
            txtPayApproveTimeout.Text = oAppSettings.GetInt32("ALOHAINT", "PAYAPPROVETIMEOUT", 60).ToString()
            txtVoidReasonID.Text = oAppSettings.GetInt32("ALOHAINT", "VOIDREASONID", 1).ToString()
            Dim bExtOrderID As Boolean = oAppSettings.GetBoolValue("ALOHAINT", "ADDEXTORDERID", False)
            Select Case bExtOrderID
                Case True
                    chkAddExtOrderID.CheckState = System.Windows.Forms.CheckState.Checked
                Case Else
                    chkAddExtOrderID.CheckState = System.Windows.Forms.CheckState.Unchecked
            End Select
            Dim bAddContactLast As Boolean = oAppSettings.GetBoolValue("ALOHAINT", "ADDCONTACTLAST", False)
            Select Case bAddContactLast
                Case True
                    chkAddContactLast.CheckState = System.Windows.Forms.CheckState.Checked
                Case Else
                    chkAddContactLast.CheckState = System.Windows.Forms.CheckState.Unchecked
            End Select
            Dim bEFreqEnabled As Boolean = oAppSettings.GetBoolValue("ALOHAINT", "EFREQENABLED", False)
            Select Case bEFreqEnabled
                Case True
                    chkEFreqEnabled.CheckState = System.Windows.Forms.CheckState.Checked
                Case Else
                    chkEFreqEnabled.CheckState = System.Windows.Forms.CheckState.Unchecked
            End Select
            Dim bPrintChkOnOrder As Boolean = oAppSettings.GetBoolValue("ALOHAINT", "PRINTCHECK", False)
            Select Case bPrintChkOnOrder
                Case True
                    chkAlohaPrintChkOnOrder.CheckState = System.Windows.Forms.CheckState.Checked
                Case Else
                    chkAlohaPrintChkOnOrder.CheckState = System.Windows.Forms.CheckState.Unchecked
            End Select
            Dim bUsePivotSeat As Boolean = oAppSettings.GetBoolValue("ALOHAINT", "PIVOTSEAT", False)
            Select Case bUsePivotSeat
                Case True
                    chkAlohaUsePivotSeat.CheckState = System.Windows.Forms.CheckState.Checked
                Case Else
                    chkAlohaUsePivotSeat.CheckState = System.Windows.Forms.CheckState.Unchecked
            End Select
            Dim bPizzaMode As Boolean = oAppSettings.GetBoolValue("ALOHAINT", "PIZZAMODE", False)
            Select Case bPizzaMode
                Case True
                    chkAlohaPizzaMode.CheckState = System.Windows.Forms.CheckState.Checked
                Case Else
                    chkAlohaPizzaMode.CheckState = System.Windows.Forms.CheckState.Unchecked
            End Select
            Dim bAddDelData As Boolean = oAppSettings.GetBoolValue("ALOHAINT", "ADDDELDATATOCHK", False)
            Select Case bAddDelData
                Case True
                    chkAlohaAddDelDataToCheck.CheckState = System.Windows.Forms.CheckState.Checked
                Case Else
                    chkAlohaAddDelDataToCheck.CheckState = System.Windows.Forms.CheckState.Unchecked
            End Select
            Dim bReadDebout As Boolean = oAppSettings.GetBoolValue("ALOHAINT", "READDEBOUT", False)
            Select Case bReadDebout
                Case True
                    chkReadDebout.CheckState = System.Windows.Forms.CheckState.Checked
                Case Else
                    chkReadDebout.CheckState = System.Windows.Forms.CheckState.Unchecked
            End Select
            ' The match is case-sensitive after trimming. Any other value, empty included, sets
            ' neither radio button, so both keep their designer state.
            Dim sAloha As String = Trim(oAppSettings.GetValue("ALOHAINT", "ALOHATYPE"))
            If sAloha = "QUICK" Then rbAlohaQS.Checked = True
            If sAloha = "TABLE" Then rbAlohaTS.Checked = True
            txtExtOrderIDPrefix.Text = Trim(oAppSettings.GetValue("ALOHAINT", "EXTORDERIDPREFIX"))
            txtExtOrderItemID.Text = Trim(oAppSettings.GetValue("ALOHAINT", "EXTORDERITEMID"))
            txtCustomChit.Text = Trim(oAppSettings.GetValue("POSORDERBRIDGE", "CUSTOMCHIT"))
            txtCustomChitPrinterList.Text = Trim(oAppSettings.GetValue("POSORDERBRIDGE", "CUSTOMCHITPRINTERLIST"))
            txtMaxAgeDays.Text = Trim(oAppSettings.GetValue("POSORDERBRIDGE", "MAXAGEDAYS"))

            'HTTP FILE and POST Setup
            Dim bUseHttp As Boolean = oAppSettings.GetBoolValue("GENERAL", "USEHTTP", True)
            Select Case bUseHttp
                Case True
                    chkUseHTTP.CheckState = System.Windows.Forms.CheckState.Checked
                    frameHTTP.Enabled = True
                Case Else
                    chkUseHTTP.CheckState = System.Windows.Forms.CheckState.Unchecked
                    frameHTTP.Enabled = False
            End Select
            ' The file frame follows the same rule as the HTTP frame. FILECHECKINT, NEWTICKETDIR
            ' and RESPONSEDIR are still loaded into it even when it is disabled.
            Dim bUseFile As Boolean = oAppSettings.GetBoolValue("GENERAL", "USEFILE", False)
            Select Case bUseFile
                Case True
                    chkUseFile.CheckState = System.Windows.Forms.CheckState.Checked
                    frameFile.Enabled = True
                Case Else
                    chkUseFile.CheckState = System.Windows.Forms.CheckState.Unchecked
                    frameFile.Enabled = False
            End Select
            ' USEPOST only sets its check box; it has no frame of its own to enable.
            Dim bUsePost As Boolean = oAppSettings.GetBoolValue("GENERAL", "USEPOST", False)
            Select Case bUsePost
                Case True
                    chkUseHTTPPost.CheckState = System.Windows.Forms.CheckState.Checked
                Case Else
                    chkUseHTTPPost.CheckState = System.Windows.Forms.CheckState.Unchecked
            End Select
            txtFileChkFreq.Text = oAppSettings.GetInt32("FILE", "FILECHECKINT", 15).ToString()
            txtNewTicketDirectory.Text = Trim(oAppSettings.GetValue("FILE", "NEWTICKETDIR"))
            txtResponseDirectory.Text = Trim(oAppSettings.GetValue("FILE", "RESPONSEDIR"))

            'In-Store Services Setup
            chkUseInStoreServices.Checked = oAppSettings.GetBoolValue("INSTORESERVICES", "INSTORESERVICESENABLED", False)
            txtInStoreServiceIpAddress.Text = oAppSettings.GetValue("INSTORESERVICES", "SERVICEIPADDRESS")
            ' 8047 is passed as the fallback for the service port, and the token and IP address
            ' are shown untrimmed.
            txtInStoreServiceTcpPort.Text = oAppSettings.GetInt32("INSTORESERVICES", "SERVICETCPPORT", 8047).ToString()
            txtToken.Text = oAppSettings.GetValue("INSTORESERVICES", "TOKEN")
            txtWSMaxResponseWait.Text = Trim(oAppSettings.GetValue("INSTORESERVICES", "MAXWAITSECONDS"))
            txtExternalPublishingDirectory.Text = Trim(oAppSettings.GetValue("INSTORESERVICES", "PUBDIR"))
            cbProcessUnencryptedReqs.Checked = oAppSettings.GetBoolValue("INSTORESERVICES", "PROCESSUNENCRYPTEDREQUESTS", False)

            'HTTPComm Direct to Server setup
            txtSecureServiceURL.Text = oAppSettings.GetValue("HTTP", "SECURESERVICEURL")
            txtClearRequestURL.Text = oAppSettings.GetValue("HTTP", "CLEARREQUESTURL")
            txtClearResponseURL.Text = oAppSettings.GetValue("HTTP", "CLEARRESPONSEURL")
            txtRequestTimeout.Text = oAppSettings.GetInt32("HTTP", "REQUESTTIMEOUT", 60).ToString()
            txtChkFreq.Text = oAppSettings.GetInt32("HTTP", "HTTPCHECKINT", 60).ToString()
            txtRequestFmt.Text = oAppSettings.GetInt32("HTTP", "REQUESTFMT", 1).ToString()

            'Customer Information Form Setup Data
            Dim bCustForm As Boolean = oAppSettings.GetBoolValue("CUSTOMFORM", "CUSTFORM", False)
            Select Case bCustForm
                Case True
                    chkCustForm.CheckState = System.Windows.Forms.CheckState.Checked
                Case Else
                    chkCustForm.CheckState = System.Windows.Forms.CheckState.Unchecked
            End Select

            ' The printer label and box are shown, and CUSTFORMPRINTER is read, only when CUSTFORM
            ' is true. When it is false, the hidden box keeps whatever text it already had.
            Select Case bCustForm
                Case True
                    lblCustFormPrinter.Visible = True
                    txtCustFormPrinter.Visible = True
                    txtCustFormPrinter.Text = Trim(oAppSettings.GetValue("CUSTOMFORM", "CUSTFORMPRINTER"))
                Case Else
                    lblCustFormPrinter.Visible = False
                    txtCustFormPrinter.Visible = False
            End Select

            'DINERWARE Configuration Data Gets loaded here
            txtDinerwareSysUser.Text = oAppSettings.GetValue("DINERWARE", "INTERNET_EMPLOYEE_ID").Trim()
            txtDinerwareMessageMenuItemID.Text = oAppSettings.GetValue("DINERWARE", "MESSAGE_MENU_ITEM_ID").Trim()
            txtDinerwareExternalPaymentTenderID.Text = oAppSettings.GetValue("DINERWARE", "EXTERNAL_PAYMENT_TENDER_ID").Trim()
            txtDinerwareCashTenderID.Text = oAppSettings.GetValue("DINERWARE", "CASH_TENDER_ID").Trim()
            ' This goes into a field rather than a control; the screen category list checks the
            ' saved ids from it when it is filled.
            gloDinerwareScreenCats = oAppSettings.GetValue("DINERWARE", "MENU_EXTRACTION_SCREEN_CATEGORIES").Trim()

            ' Micros Configuration Information 
            tbM3700DBName.Text = oAppSettings.GetValue("MICROS3700", "DBSERVER").Trim()
            tbM3700DBUser.Text = oAppSettings.GetValue("MICROS3700", "DBUSER").Trim()
            tbM3700DBPassword.Text = oAppSettings.GetValue("MICROS3700", "DBPASSWORD").Trim()
            tbM3700RevCenter.Text = oAppSettings.GetValue("MICROS3700", "REVENUECENTERID").Trim()
            tbM3700ApiEmployee.Text = oAppSettings.GetValue("MICROS3700", "SERVERNUMBER").Trim()
            tbM3700TableNumber.Text = oAppSettings.GetValue("MICROS3700", "TABLENUMBER").Trim()
            tbM3700ServiceTotal.Text = oAppSettings.GetValue("MICROS3700", "SVCTOTTMEDID").Trim()
            ' Only an exact "RES4" or "RES5" picks a radio button. Anything else, empty or lower
            ' case included, leaves both as the designer set them.
            Dim ResVersion As String = oAppSettings.GetValue("MICROS3700", "RESVERSION")
            Select Case ResVersion
                Case "RES4"
                    rbMicrosDB4.Checked = True
                    rbMicrosDB5.Checked = False
                Case "RES5"
                    rbMicrosDB4.Checked = False
                    rbMicrosDB5.Checked = True
            End Select
            ' The checked button is written back into oAppSettings under RESVERSION. An absent or
            ' unrecognised value is therefore replaced, in that object, by the designer's choice.
            ' If neither button is checked, nothing is written.
            If rbMicrosDB4.Checked Then oAppSettings.SetValue("MICROS3700", "RESVERSION", "RES4")
            If rbMicrosDB5.Checked Then oAppSettings.SetValue("MICROS3700", "RESVERSION", "RES5")
            tbRes5Item.Text = oAppSettings.GetValue("MICROS3700", "RES5ITEM")

            ' Payment Retrieval Setup Data
            prWebserviceEndpoint.Text = oAppSettings.GetValue("PAYMENTRETRIEVAL", "WEBSERVICE_ENDPOINT").Trim()
            prClientCertificateFilename.Text = oAppSettings.GetValue("PAYMENTRETRIEVAL", "CLIENTCERT_FILENAME").Trim()
            prClientCertificatePassword.Text = oAppSettings.GetValue("PAYMENTRETRIEVAL", "CLIENTCERT_PASSWORD").Trim()
            prHostId.Text = oAppSettings.GetValue("PAYMENTRETRIEVAL", "WEBSERVICE_HOSTID").Trim()
            prHostPwd.Text = oAppSettings.GetValue("PAYMENTRETRIEVAL", "WEBSERVICE_HOSTPWD").Trim()

            ' Handle the POS radio button
            Dim sPos As String = oAppSettings.GetValue("GENERAL", "POS").Trim.ToUpper
            Log.Debug("POS Type = " & sPos)
            Select Case sPos
                Case "ALOHAINT"
                    rbAloha.Checked = True
                    ' The POS name is appended to the existing title rather than replacing it. The
                    ' POS type tab is removed together with the other systems' tabs, so the type
                    ' stays fixed by the stored setting.
                    Me.Text = Me.Text & " - Aloha (COM)"
                    SSTab1.TabPages.Remove(_SSTab1_TabPage_POSType)
                    SSTab1.TabPages.Remove(_SSTab1_TabPage_Dinerware)
                    SSTab1.TabPages.Remove(_SSTab1_TabPage_Micros)
                    SSTab1.TabPages.Remove(_SSTab1_TabPage_PaymentRetrieval)

                Case "DINERWARE"
                    rbDinerWare.Checked = True
                    Me.Text = Me.Text & " - Dinerware"
                    SSTab1.TabPages.Remove(_SSTab1_TabPage_POSType)
                    SSTab1.TabPages.Remove(_SSTab1_TabPage_Aloha)
                    SSTab1.TabPages.Remove(_SSTab1_TabPage_Micros)
                    SSTab1.TabPages.Remove(_SSTab1_TabPage_PaymentRetrieval)

                    'Set up DB connection string
                    Call setDinerwareDBConnectionStrings(gloDinerwareDBConnectionString)
                    ' The call just before this fills gloDinerwareDBConnectionString by reference
                    ' and also rewrites the service Web.Config, so every load with this POS type
                    ' writes that file. The lists are filled only once the string exists.
                    configureDinerwarePullDownLists(gloDinerwareDBConnectionString)

                ' All three recognised POS types remove the payment retrieval tab, even though its
                ' fields were loaded above.
                Case "MICROS3700"
                    rbM3700.Checked = True
                    Me.Text = Me.Text & " - Micros 3700"
                    SSTab1.TabPages.Remove(_SSTab1_TabPage_POSType)
                    SSTab1.TabPages.Remove(_SSTab1_TabPage_Dinerware)
                    SSTab1.TabPages.Remove(_SSTab1_TabPage_Aloha)
                    SSTab1.TabPages.Remove(_SSTab1_TabPage_PaymentRetrieval)

            End Select


            OK = True

        Catch ex As Exception
            ' On failure the method falls through to return OK, which is still False.
            MsgBox("Caught Execption: " & ex.ToString, MsgBoxStyle.Critical, "SYSTEM ERROR")
        End Try

        Return OK

    End Function

    ''' <summary>
    ''' Maps the hive enum to the matching Registry root, opens the key read-only and reads one
    ''' value. OpenSubKey gives Nothing for a missing key, which leaves the result empty. An empty
    ''' value and a missing one are reported alike through ErrInfo.
    ''' </summary>
    Public Overloads Function RegValue(ByVal Hive As RegistryHive, ByVal Key As String, ByVal ValueName As String, Optional ByRef ErrInfo As String = "") As String
        ' Purpose      : Read a value from a key in the registry.
        ' Parameters   : Hive - which registry hive to get the key from.
        '              : Path - the full path of the key entry.
        '              : ValueName - the name of the value.
        ' Returns      : Value as a string, "" if unsuccessful.

        Dim kHiveKey As RegistryKey = Nothing
        Dim kKey As RegistryKey = Nothing
        Dim sValue As String = ""

        Select Case Hive
            Case RegistryHive.ClassesRoot : kHiveKey = Registry.ClassesRoot
            Case RegistryHive.CurrentConfig : kHiveKey = Registry.CurrentConfig
            Case RegistryHive.CurrentUser : kHiveKey = Registry.CurrentUser
            Case RegistryHive.DynData : kHiveKey = Registry.DynData
            Case RegistryHive.LocalMachine : kHiveKey = Registry.LocalMachine
            Case RegistryHive.PerformanceData : kHiveKey = Registry.PerformanceData
            Case RegistryHive.Users : kHiveKey = Registry.Users
        End Select

        Try
            kKey = kHiveKey.OpenSubKey(Key)
            If Not kKey Is Nothing Then
                ' Under Option Strict Off, the Object returned is converted to String late, so a
                ' DWORD of 1 comes back as "1". A missing value gives Nothing, which the =
                ' comparison below treats as equal to "".
                sValue = kKey.GetValue(ValueName)
            End If
        Catch exc As Exception
            ErrInfo = exc.Message
        Finally
            ' ErrInfo is overwritten only while still empty. An exception message set in the Catch
            ' is kept, and so is a non-empty ErrInfo supplied by the caller.
            If ErrInfo = "" And sValue = "" Then
                ErrInfo = "No value found for requested registry key"
            End If
            ' Only the opened subkey is closed; the hive root is a shared static key and stays
            ' open.
            If Not kKey Is Nothing Then kKey.Close()
        End Try

        Return sValue

    End Function

    ''' <summary>
    ''' Rewrites the connection string of the entry named DINERWARE in DinerwareService\Web.Config
    ''' under the application base directory. Returns True after the first successful save. Returns
    ''' False when the file cannot be loaded, no entry matches, or the save fails; load and save
    ''' failures also show a message box.
    ''' </summary>
    Public Function setVirtualClientConnectionString(ByRef DBConnectionString As String) As Boolean
        ' Load the Aloha Virtual Client webconfig file, walk through the xml to find the Connection Strings
        Dim doc As New XmlDocument
        Dim ConnectionStringName As String
        Dim XMLpath As String
        Dim MyNodeList As XmlNodeList
        Dim myNode As XmlElement
        Dim SubNode As XmlElement

        ' With no resolver, loading does not fetch external DTDs or entities that the file refers
        ' to.
        doc.XmlResolver = Nothing
        XMLpath = System.AppDomain.CurrentDomain.BaseDirectory & "DinerwareService\Web.Config"
        Try
            doc.Load(XMLpath)
        Catch ex As Exception
            MsgBox("System Error: setVirtualClientConnectionString: Cannot Load:" & XMLpath, MsgBoxStyle.Critical, "SYSTEM ERROR")
            Return False
        End Try

        ' GetElementsByTagName searches the whole tree, so every connectionStrings element is
        ' visited. Only the first child of each is checked, so a matching entry placed after
        ' another one in the same element is not found.
        MyNodeList = doc.DocumentElement.GetElementsByTagName("connectionStrings")
        For Each myNode In MyNodeList
            SubNode = myNode.FirstChild
            ConnectionStringName = SubNode.GetAttribute("name")
            ' UCase makes the name match case-insensitive; for example, "Dinerware" matches.
            If UCase(ConnectionStringName) = "DINERWARE" Then
                SubNode.SetAttribute("connectionString", DBConnectionString)
                Try
                    ' If the save fails the loop keeps going, and the method returns False unless
                    ' a later element matches and saves.
                    doc.Save(XMLpath)
                    Return True
                Catch ex As Exception
                    MsgBox("System Error: setVirtualClientConnectionString: Cannot Save:" & XMLpath, MsgBoxStyle.Critical, "SYSTEM ERROR")
                End Try
            End If
        Next
        Return False

    End Function

    ''' <summary>
    ''' Reads the database settings from HKLM under sRegPath and builds two strings. The ODBC form
    ''' is returned through the ByRef parameter. A driverless form is written into the Web.Config by
    ''' setVirtualClientConnectionString, whose result is ignored. The method returns True whatever
    ''' happens.
    ''' </summary>
    Public Function setDinerwareDBConnectionStrings(ByRef DBConnectionString As String) As Boolean
        Dim DB As String = ""
        Dim pwd As String = ""
        Dim server As String = ""
        Dim userid As String = ""
        Dim sRegPath As String = ""
        Dim bTrustedDB As Boolean = False

        ' Obtain registry settings
        sRegPath = "SOFTWARE\Dinerware\Dinerware 2.8\Brain"
        Try
            DB = RegValue(RegistryHive.LocalMachine, sRegPath, "Database")
            pwd = RegValue(RegistryHive.LocalMachine, sRegPath, "Password")
            userid = RegValue(RegistryHive.LocalMachine, sRegPath, "User Name")
            server = RegValue(RegistryHive.LocalMachine, sRegPath, "Server Name")
            ' RegValue catches its own read errors and returns an empty result, so this Try in
            ' practice guards CBool. A stored 1 converts to True and 0 to False. An empty or
            ' non-Boolean flag throws, bTrustedDB stays False, and the user and password form is
            ' built from the four values already read.
            bTrustedDB = CBool(RegValue(RegistryHive.LocalMachine, sRegPath, "Use Trusted Authentication"))
        Catch E As Exception
            ' Nothing appropriate to do on error
        End Try

        ' ex: "Driver={SQL Server};Server=MYSERVER\SQLEXPRESS;Database=Dinerware220;Trusted_Connection=Yes;"
        ' https://www.connectionstrings.com/sql-server/
        If bTrustedDB Then
            ' With server S and database D, the caller gets "Driver={SQL
            ' Server};Server=S;Database=D;Trusted_Connection=Yes;". The Web.Config gets the same
            ' text without its Driver part.
            DBConnectionString = "Driver={SQL Server};Server=" & server & ";Database=" & _
                DB & ";Trusted_Connection=Yes;"
            setVirtualClientConnectionString("Server=" & server & ";Database=" & _
                DB & ";Trusted_Connection=Yes;")
        Else
            ' The registry user name and password are inserted as Uid and Pwd exactly as read,
            ' without quoting or escaping.
            DBConnectionString = "Driver={SQL Server};Server=" & server & ";Database=" & _
                DB & ";Uid=" & userid & ";Pwd=" & pwd & ";"
            setVirtualClientConnectionString("Server=" & server & ";Database=" & _
                DB & ";Uid=" & userid & ";Pwd=" & pwd & ";")
        End If

        Return True
    End Function

    ''' <summary>
    ''' Asks for confirmation, then copies the ItemID of the chosen cDisplayItem into the box that
    ''' Initialize filled from INTERNET_EMPLOYEE_ID.
    ''' </summary>
    Private Sub cbDinerwareUsers_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbDinerwareUsers.SelectedIndexChanged
        Dim tChk As MsgBoxResult
        Dim cb As ComboBox
        Dim item As cDisplayItem

        ' Declining leaves the combo on the new choice while the text box keeps the previous ID.
        tChk = MsgBox("Are you sure you want to change this value?", MsgBoxStyle.YesNo, "Change Value?")
        If tChk = MsgBoxResult.No Then Exit Sub

        cb = CType(sender, System.Windows.Forms.ComboBox)
        ' The sender's selected index picks the entry, and the cast requires the list to hold
        ' cDisplayItem objects.
        item = CType(cb.Items(cb.SelectedIndex), cDisplayItem)
        txtDinerwareSysUser.Text = item.ItemID

    End Sub

    ''' <summary>
    ''' Same confirm-then-copy pattern as the users combo, targeting the box loaded from
    ''' MESSAGE_MENU_ITEM_ID.
    ''' </summary>
    Private Sub cbDinerwareMenuItem_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbDinerwareMenuItem.SelectedIndexChanged
        Dim tChk As MsgBoxResult
        Dim cb As ComboBox
        Dim item As cDisplayItem

        tChk = MsgBox("Are you sure you want to change this value?", MsgBoxStyle.YesNo, "Change Value?")
        If tChk = MsgBoxResult.No Then Exit Sub

        cb = CType(sender, System.Windows.Forms.ComboBox)
        item = CType(cb.Items(cb.SelectedIndex), cDisplayItem)
        txtDinerwareMessageMenuItemID.Text = item.ItemID

    End Sub

    ''' <summary>
    ''' Same confirm-then-copy pattern, targeting the box loaded from EXTERNAL_PAYMENT_TENDER_ID.
    ''' </summary>
    Private Sub cbDinerwareOnlineTender_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbDinerwareOnlineTender.SelectedIndexChanged
        Dim tChk As MsgBoxResult
        Dim cb As ComboBox
        Dim item As cDisplayItem

        tChk = MsgBox("Are you sure you want to change this value?", MsgBoxStyle.YesNo, "Change Value?")
        If tChk = MsgBoxResult.No Then Exit Sub

        cb = CType(sender, System.Windows.Forms.ComboBox)
        item = CType(cb.Items(cb.SelectedIndex), cDisplayItem)
        txtDinerwareExternalPaymentTenderID.Text = item.ItemID

    End Sub

    ''' <summary>
    ''' Same confirm-then-copy pattern, targeting the box loaded from CASH_TENDER_ID.
    ''' </summary>
    Private Sub cbDinerwareCashTender_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbDinerwareCashTender.SelectedIndexChanged
        Dim tChk As MsgBoxResult
        Dim cb As ComboBox
        Dim item As cDisplayItem

        tChk = MsgBox("Are you sure you want to change this value?", MsgBoxStyle.YesNo, "Change Value?")
        If tChk = MsgBoxResult.No Then Exit Sub

        cb = CType(sender, System.Windows.Forms.ComboBox)
        item = CType(cb.Items(cb.SelectedIndex), cDisplayItem)
        txtDinerwareCashTenderID.Text = item.ItemID

    End Sub

    ''' <summary>
    ''' Scans every running process for the names IBER or IBERQS, compared after trimming and
    ''' upper-casing. It asks for confirmation separately for each match, so two running instances
    ''' mean two prompts. Kill is requested without waiting for the process to exit.
    ''' </summary>
    Private Sub btnKillAloha_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKillAloha.Click

        Dim bAlohaFound As Boolean = False

        Try
            For Each myProc As System.Diagnostics.Process In System.Diagnostics.Process.GetProcesses
                If String.Equals(myProc.ProcessName.Trim.ToUpper(), "IBER") Or _
                   String.Equals(myProc.ProcessName.Trim.ToUpper(), "IBERQS") Then
                    bAlohaFound = True
                    Dim tChk = MsgBox("You are requesting to terminate all instances of Aloha FOH " & _
                                      "(QS and/or TS) on this computer.  This should only be done to " & _
                                      "correct a problem.  Are you sure you want to do this?", MsgBoxStyle.YesNo, _
                                      "CONFIRM ALOHA TERMINATE REQUEST")
                    If tChk = MsgBoxResult.Yes Then
                        myProc.Kill()
                    End If
                End If
            Next
            ' The not-found message depends only on whether a match was seen, not on whether
            ' anything was killed, so declining every prompt shows nothing.
            If Not bAlohaFound Then
                MsgBox("Cannot find an instance of IBER / IBERQS running " & _
                                "on this computer!", vbExclamation, "Cannot find Aloha!")
            End If
        Catch exc As Exception
            ' An exception from Kill, such as access denied, ends the scan, so later matching
            ' processes are never offered.
            MsgBox("Terminate Aloha:" & exc.Message, MsgBoxStyle.Critical, _
                        "ERROR WHILE PROCESSING ALOHA TERMINATE REQUEST")
        End Try
    End Sub


    ''' <summary>
    ''' Builds a connection string from the three Micros text boxes and the template for whichever
    ''' RES radio button is checked, opens it with ADODB and closes it at once. With neither button
    ''' checked, nothing is tried and no message appears.
    ''' </summary>
    Private Sub btnTestMicrosDBConn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTestMicrosDBConn.Click

        ' Attempts a test connect to Micros RES 4 or 5
        ' Returns an appropriate message box

        Dim dbConn As ADODB.Connection = New ADODB.Connection
        Dim connStr As String

        Try
            If rbMicrosDB4.Checked Then
                ' With database db1, user u and password p, this template yields
                ' "...;Database=db1;UID=u;PWD=p", with the values trimmed first.
                connStr = getResConnStr(tbM3700DBName.Text.Trim, tbM3700DBUser.Text.Trim, tbM3700DBPassword.Text.Trim, "Driver=Adaptive Server Anywhere 9.0;Server=micros;Database=%1;UID=%2;PWD=%3")
                dbConn.Open(connStr)
                dbConn.Close()
                MsgBox("RES 4 Connection Succeeded!")
            End If

            If rbMicrosDB5.Checked Then
                ' The RES 5 template connects through an ODBC DSN named Micros instead of naming a
                ' driver.
                connStr = getResConnStr(tbM3700DBName.Text.Trim, tbM3700DBUser.Text.Trim, tbM3700DBPassword.Text.Trim, "DSN=Micros;Server=Micros;Database=%1;UID=%2;PWD=%3")
                dbConn.Open(connStr)
                dbConn.Close()
                MsgBox("RES 5 Connection Succeeded!")
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Connection Test Failed!")
        End Try

    End Sub


    ''' <summary>
    ''' Replaces %1, %2 and %3 in the template with the database, user and password, in that order.
    ''' A placeholder absent from the template is simply not filled, and the arguments themselves
    ''' are left unchanged.
    ''' </summary>
    Private Function getResConnStr(ByRef sourceDB As String, ByRef DBUser As String, ByRef DBPassword As String, ByVal connTemplate As String) As String

        Dim connStr As String
        connStr = connTemplate
        connStr = Replace(connStr, "%1", sourceDB)
        connStr = Replace(connStr, "%2", DBUser)
        connStr = Replace(connStr, "%3", DBPassword)
        Return connStr

    End Function

End Class
