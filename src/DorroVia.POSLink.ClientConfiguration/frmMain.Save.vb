' Handles the Save button by copying the form's settings into a secure configuration store. It
' opens the store with the form's password, writes each control's value as a string under a
' section and key (GENERAL, ALOHAINT, HTTP, FILE, DINERWARE, MICROS3700 and others), and then
' calls Save and reports the result. Two checks run partway through the writes: HTTP and file
' interfaces may not both be on, and an Aloha type must be chosen when Aloha is the POS. If either
' check fails, the handler exits before Save is reached. The Aloha batch file is updated before
' Save runs.
#Region "Imports"
Imports System.Text
Imports DorroVia.POSLink.SecureConfiguration
#End Region

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Private Members"
#End Region

#Region "Controls"
#End Region

#Region "Event Handlers"

    ''' <summary>
    ''' The order of steps matters. Values are written one by one, and either check can stop the
    ''' handler after many SetValue calls, so only a run that gets past every check reaches
    ''' settings.Save.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSave.Click
        ' The submenu filter read at load is kept; no control of the form changes it.
        Dim sb As New StringBuilder(m_subMenuFilter)
        ' If the store cannot be opened with m_password, IsValid is false. The handler then shows
        ' LastErrorMessage and stops before setting any value.
        Dim settings As AppSettings = AppSettings.Open(m_password)
        If Not settings.IsValid Then
            MsgBox("Save Failed: " & settings.LastErrorMessage, MsgBoxStyle.Critical, "CHANGES NOT SAVED")
            Exit Sub
        End If

        ' Every checkbox flag is written as the string "TRUE" or "FALSE". Only CheckState.Checked
        ' counts as true, so an Indeterminate box is saved as "FALSE".
        If chkMinimize.CheckState = System.Windows.Forms.CheckState.Checked Then
            settings.SetValue("GENERAL", "MINIMIZE", "TRUE")
        Else
            settings.SetValue("GENERAL", "MINIMIZE", "FALSE")
        End If

        settings.SetValue("GENERAL", "ALTLICURL", Trim(txtAltLicURL.Text))
        settings.SetValue("GENERAL", "SUBMENUFILTER", sb.ToString)
        ' m_filterType comes from form state rather than from a control, and is written unchanged.
        settings.SetValue("GENERAL", "FILTERTYPE", m_filterType)
        settings.SetValue("GENERAL", "SITEID", Trim(txtSiteID.Text))
        ' Non-numeric text, such as "abc" or an empty box, is replaced with "0" in the textbox
        ' itself, so the user sees the reset. IsNumeric also accepts values such as "1.5", which
        ' are stored as typed.
        If Not IsNumeric(txtDebugLevel.Text) Then txtDebugLevel.Text = "0"
        settings.SetValue("GENERAL", "DEBUGLEVEL", txtDebugLevel.Text)

        ' The ALOHAINT values are written whatever POS radio button is selected, so the stored
        ' Aloha settings persist after switching to another POS.
        settings.SetValue("ALOHAINT", "COMEMPID", Trim(txtEmpID.Text))
        settings.SetValue("ALOHAINT", "COMEMPPW", Trim(txtAlohaLoginPassword.Text))
        settings.SetValue("ALOHAINT", "COMEMPJC", Trim(txtJobCode.Text))
        settings.SetValue("ALOHAINT", "TERMID", Trim(txtTermID.Text))
        settings.SetValue("ALOHAINT", "INTTERMID", Trim(txtIntTermID.Text))
        settings.SetValue("ALOHAINT", "COMMANAGERID", Trim(txtMgrID.Text))

        settings.SetValue("ALOHAINT", "QUEUEID", Trim(txtQueueID.Text))
        settings.SetValue("ALOHAINT", "DEFAULTTBLID", Trim(txtDefaultTableID.Text))
        settings.SetValue("ALOHAINT", "DELTICKETPRINTERID", Trim(txtDelPtrID.Text))
        settings.SetValue("ALOHAINT", "MSGPRINTERID", Trim(txtMsgPtrID.Text))
        settings.SetValue("ALOHAINT", "CONTACTMENUITEMID", Trim(txtContactMenuItemID.Text))
        settings.SetValue("ALOHAINT", "OPENITEMID", Trim(txtOpenMenuItemID.Text))
        ' Unlike the debug level, this timeout is only trimmed and is stored without a numeric
        ' check.
        settings.SetValue("ALOHAINT", "PAYAPPROVETIMEOUT", Trim(txtPayApproveTimeout.Text))
        settings.SetValue("ALOHAINT", "VOIDREASONID", Trim(txtVoidReasonID.Text))

        If chkAddExtOrderID.CheckState = System.Windows.Forms.CheckState.Checked Then
            settings.SetValue("ALOHAINT", "ADDEXTORDERID", "TRUE")
        Else
            settings.SetValue("ALOHAINT", "ADDEXTORDERID", "FALSE")
        End If

        If chkAddContactLast.CheckState = System.Windows.Forms.CheckState.Checked Then
            settings.SetValue("ALOHAINT", "ADDCONTACTLAST", "TRUE")
        Else
            settings.SetValue("ALOHAINT", "ADDCONTACTLAST", "FALSE")
        End If

        If chkEFreqEnabled.CheckState = System.Windows.Forms.CheckState.Checked Then
            settings.SetValue("ALOHAINT", "EFREQENABLED", "TRUE")
        Else
            settings.SetValue("ALOHAINT", "EFREQENABLED", "FALSE")
        End If

        If chkAlohaPrintChkOnOrder.CheckState = System.Windows.Forms.CheckState.Checked Then
            settings.SetValue("ALOHAINT", "PRINTCHECK", "TRUE")
        Else
            settings.SetValue("ALOHAINT", "PRINTCHECK", "FALSE")
        End If

        If chkAlohaUsePivotSeat.CheckState = System.Windows.Forms.CheckState.Checked Then
            settings.SetValue("ALOHAINT", "PIVOTSEAT", "TRUE")
        Else
            settings.SetValue("ALOHAINT", "PIVOTSEAT", "FALSE")
        End If

        If chkAlohaPizzaMode.CheckState = System.Windows.Forms.CheckState.Checked Then
            settings.SetValue("ALOHAINT", "PIZZAMODE", "TRUE")
        Else
            settings.SetValue("ALOHAINT", "PIZZAMODE", "FALSE")
        End If

        If chkAlohaAddDelDataToCheck.CheckState = System.Windows.Forms.CheckState.Checked Then
            settings.SetValue("ALOHAINT", "ADDDELDATATOCHK", "TRUE")
        Else
            settings.SetValue("ALOHAINT", "ADDDELDATATOCHK", "FALSE")
        End If
        If chkReadDebout.CheckState = System.Windows.Forms.CheckState.Checked Then
            settings.SetValue("ALOHAINT", "READDEBOUT", "TRUE")
        Else
            settings.SetValue("ALOHAINT", "READDEBOUT", "FALSE")
        End If

        settings.SetValue("ALOHAINT", "EXTORDERIDPREFIX", Trim(txtExtOrderIDPrefix.Text))
        settings.SetValue("ALOHAINT", "EXTORDERITEMID", Trim(txtExtOrderItemID.Text))

        settings.SetValue("POSORDERBRIDGE", "CUSTOMCHIT", Trim(txtCustomChit.Text))
        settings.SetValue("POSORDERBRIDGE", "CUSTOMCHITPRINTERLIST", Trim(txtCustomChitPrinterList.Text))
        settings.SetValue("POSORDERBRIDGE", "MAXAGEDAYS", Trim(txtMaxAgeDays.Text))

        ' USEHTTP is set before the exclusivity check below, so it has already been assigned when
        ' that check aborts the save.
        If chkUseHTTP.CheckState = System.Windows.Forms.CheckState.Checked Then
            settings.SetValue("GENERAL", "USEHTTP", "TRUE")
        Else
            settings.SetValue("GENERAL", "USEHTTP", "FALSE")
        End If

        ' Turning on both the file and HTTP interfaces shows an error and exits, so Save is never
        ' called on this click. If only USEFILE is checked, it is saved as "TRUE".
        If chkUseFile.CheckState = System.Windows.Forms.CheckState.Checked Then
            If chkUseHTTP.CheckState = System.Windows.Forms.CheckState.Checked Then
                MessageBox.Show("Http And File Interfaces Are Mutually Exclusive", MyBase.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            settings.SetValue("GENERAL", "USEFILE", "TRUE")
        Else
            settings.SetValue("GENERAL", "USEFILE", "FALSE")
        End If

        ' USEPOST is written on its own, with no link to the USEHTTP setting.
        If chkUseHTTPPost.CheckState = System.Windows.Forms.CheckState.Checked Then
            settings.SetValue("GENERAL", "USEPOST", "TRUE")
        Else
            settings.SetValue("GENERAL", "USEPOST", "FALSE")
        End If

        settings.SetValue("HTTP", "SECURESERVICEURL", Trim(txtSecureServiceURL.Text))
        settings.SetValue("HTTP", "CLEARREQUESTURL", Trim(txtClearRequestURL.Text))
        settings.SetValue("HTTP", "CLEARRESPONSEURL", Trim(txtClearResponseURL.Text))
        settings.SetValue("HTTP", "REQUESTTIMEOUT", Trim(txtRequestTimeout.Text))
        settings.SetValue("HTTP", "HTTPCHECKINT", Trim(txtChkFreq.Text))
        settings.SetValue("HTTP", "REQUESTFMT", Trim(txtRequestFmt.Text))

        settings.SetValue("CUSTOMFORM", "CUSTFORMPRINTER", Trim(txtCustFormPrinter.Text))
        If chkCustForm.CheckState = System.Windows.Forms.CheckState.Checked Then
            settings.SetValue("CUSTOMFORM", "CUSTFORM", "TRUE")
        Else
            settings.SetValue("CUSTOMFORM", "CUSTFORM", "FALSE")
        End If

        settings.SetValue("FILE", "FILECHECKINT", Trim(txtFileChkFreq.Text))
        settings.SetValue("FILE", "NEWTICKETDIR", Trim(txtNewTicketDirectory.Text))
        settings.SetValue("FILE", "RESPONSEDIR", Trim(txtResponseDirectory.Text))

        ' Boolean.ToString gives "True" or "False". This casing differs from the "TRUE"/"FALSE"
        ' strings used for the other flags.
        settings.SetValue("INSTORESERVICES", "INSTORESERVICESENABLED", chkUseInStoreServices.Checked.ToString)
        ' These three in-store values are stored exactly as typed, without trimming.
        settings.SetValue("INSTORESERVICES", "SERVICEIPADDRESS", txtInStoreServiceIpAddress.Text)
        settings.SetValue("INSTORESERVICES", "SERVICETCPPORT", txtInStoreServiceTcpPort.Text)
        settings.SetValue("INSTORESERVICES", "TOKEN", txtToken.Text)
        settings.SetValue("INSTORESERVICES", "MAXWAITSECONDS", Trim(txtWSMaxResponseWait.Text))
        settings.SetValue("INSTORESERVICES", "PUBDIR", Trim(txtExternalPublishingDirectory.Text))

        If cbProcessUnencryptedReqs.Checked Then
            settings.SetValue("INSTORESERVICES", "PROCESSUNENCRYPTEDREQUESTS", "TRUE")
        Else
            settings.SetValue("INSTORESERVICES", "PROCESSUNENCRYPTEDREQUESTS", "FALSE")
        End If

        settings.SetValue("DINERWARE", "INTERNET_EMPLOYEE_ID", txtDinerwareSysUser.Text.Trim)
        settings.SetValue("DINERWARE", "MESSAGE_MENU_ITEM_ID", txtDinerwareMessageMenuItemID.Text.Trim)
        settings.SetValue("DINERWARE", "EXTERNAL_PAYMENT_TENDER_ID", txtDinerwareExternalPaymentTenderID.Text.Trim)
        settings.SetValue("DINERWARE", "CASH_TENDER_ID", txtDinerwareCashTenderID.Text.Trim)

        Dim i As Integer
        Dim screenList As String = String.Empty
        ' Builds a comma-separated list of the ItemID of each checked category, in list order. For
        ' example, if the items with IDs 3 and 7 are checked, the result is "3,7". If none are
        ' checked, the stored value is an empty string. Every item is cast to cDisplayItem.
        For i = 0 To clbDinerwareScreenCats.Items.Count - 1
            If clbDinerwareScreenCats.GetItemCheckState(i) = System.Windows.Forms.CheckState.Checked Then
                Dim screenCategory As cDisplayItem = CType(clbDinerwareScreenCats.Items.Item(i), cDisplayItem)
                If Not screenList.Length > 0 Then
                    screenList = screenCategory.ItemID
                Else
                    screenList = screenList & "," & screenCategory.ItemID
                End If
            End If
        Next

        settings.SetValue("DINERWARE", "MENU_EXTRACTION_SCREEN_CATEGORIES", screenList)

        settings.SetValue("MICROS3700", "DBSERVER", tbM3700DBName.Text.Trim)
        settings.SetValue("MICROS3700", "DBUSER", tbM3700DBUser.Text.Trim)
        settings.SetValue("MICROS3700", "DBPASSWORD", tbM3700DBPassword.Text.Trim)
        settings.SetValue("MICROS3700", "REVENUECENTERID", tbM3700RevCenter.Text.Trim)
        settings.SetValue("MICROS3700", "SERVERNUMBER", tbM3700ApiEmployee.Text.Trim)
        settings.SetValue("MICROS3700", "TABLENUMBER", tbM3700TableNumber.Text.Trim)
        settings.SetValue("MICROS3700", "SVCTOTTMEDID", tbM3700ServiceTotal.Text.Trim)
        ' RESVERSION is written only when one of the two radio buttons is checked. If neither is
        ' checked, the key is not set on this save.
        If rbMicrosDB4.Checked Then settings.SetValue("MICROS3700", "RESVERSION", "RES4")
        If rbMicrosDB5.Checked Then settings.SetValue("MICROS3700", "RESVERSION", "RES5")
        settings.SetValue("MICROS3700", "RES5ITEM", tbRes5Item.Text.Trim)

        ' The payment retrieval values, including the certificate password, are written untrimmed.
        settings.SetValue("PAYMENTRETRIEVAL", "WEBSERVICE_ENDPOINT", prWebserviceEndpoint.Text)
        settings.SetValue("PAYMENTRETRIEVAL", "CLIENTCERT_FILENAME", prClientCertificateFilename.Text)
        settings.SetValue("PAYMENTRETRIEVAL", "CLIENTCERT_PASSWORD", prClientCertificatePassword.Text)
        settings.SetValue("PAYMENTRETRIEVAL", "WEBSERVICE_HOSTID", prHostId.Text)
        settings.SetValue("PAYMENTRETRIEVAL", "WEBSERVICE_HOSTPWD", prHostPwd.Text)

        ' POS is set from whichever radio button is checked. If none is checked, POS is not
        ' written on this save.
        If rbAloha.Checked Then settings.SetValue("GENERAL", "POS", "ALOHAINT")
        If rbDinerWare.Checked Then settings.SetValue("GENERAL", "POS", "DINERWARE")
        If rbM3700.Checked Then settings.SetValue("GENERAL", "POS", "MICROS3700")
        ' With Aloha as the POS, either QS or TS must be selected, or the handler exits before
        ' Save. The batch file is updated here, before Save, so it changes even if the later Save
        ' fails.
        If rbAloha.Checked Then
            If rbAlohaQS.Checked Then
                settings.SetValue("ALOHAINT", "ALOHATYPE", "QUICK")
                UpdateAlohaBatchFile()
            ElseIf rbAlohaTS.Checked Then
                settings.SetValue("ALOHAINT", "ALOHATYPE", "TABLE")
                UpdateAlohaBatchFile()
            Else
                MsgBox("Please select the version of Aloha Software in use on the Aloha TS/QS Tab!", MsgBoxStyle.Critical, "Set Aloha Version - Changes Not Saved!")
                Exit Sub
            End If
        End If

        ' Save returns a Boolean. On success the message shows SecureConfigurationPath, and on
        ' failure it shows LastErrorMessage.
        If settings.Save Then
            MsgBox("Changes saved to " & AppSettings.SecureConfigurationPath, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "CHANGES SAVED")
        Else
            MsgBox("Save Failed: " & settings.LastErrorMessage, MsgBoxStyle.Critical, "CHANGES NOT SAVED")
        End If
    End Sub
#End Region

End Class
