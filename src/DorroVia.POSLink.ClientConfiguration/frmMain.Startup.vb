' Handles the configuration form's startup and several of its helpers. On load, a timer defers the
' password step: the first run creates secure settings with a new password, and later runs loop on
' the password dialog until the settings open validly or the user cancels. Only valid settings
' reveal the tabs, Save button and version label and lead to OnConfigurationLoaded; otherwise the
' application exits. m_password keeps the password that opened the settings, and
' cmdChangePassword_Click reuses it. Other helpers fill lists from ODBC queries, read submenus
' through OLE DB from the IBERDIR data folder, and rewrite a batch file and a watchdog INI beside
' the executable.
Imports ADODB

Imports DorroVia.Common.InfrastructureServices.Log4Net

Imports DorroVia.POSLink.SecureConfiguration

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Assigned in frmMain_Load before the start timer is enabled, so the handlers that log
    ''' failures can use it.
    ''' </summary>
    Private Property Log As SyreRio.Common.Log4Net.ILog

    ''' <summary>
    ''' Expects rows of (integer id, text, boolean active). A row (7, "Drinks", True) becomes ItemID
    ''' "7" with ItemName "Drinks ; ACTIVE". It is checked when "7" appears in the comma list
    ''' gloDinerwareScreenCats, for example "3,7".
    ''' </summary>
    Private Sub configureDinerwareScreenCats(ByVal DBConnString As String, ByVal sql As String, ByVal currListBox As System.Windows.Forms.CheckedListBox)
        Dim dtrReader As Odbc.OdbcDataReader = Nothing

        Dim objConn As Odbc.OdbcConnection = Nothing
        Dim objCmd As Odbc.OdbcCommand = Nothing
        currListBox.Items.Clear()
        currListBox.DisplayMember = "DisplayName"
        currListBox.CheckOnClick = True
        ' Entries are compared to ItemID as exact strings with no trimming, so the stored list
        ' must hold bare ids such as "3,7" rather than "3, 7".
        Dim selectedItems() As String = Split(gloDinerwareScreenCats, ",")

        Try
            'Create and open a connection to the DB
            objConn = New Odbc.OdbcConnection(DBConnString)
            objConn.Open()

            'Create the command object
            objCmd = New Odbc.OdbcCommand(sql, objConn)
            dtrReader = objCmd.ExecuteReader()

            Dim id As Int32

            While dtrReader.Read()
                'Read each row
                id = dtrReader.GetInt32(0)
                Dim Text As String = dtrReader.GetString(1)
                Dim active As Boolean = dtrReader.GetBoolean(2)

                Dim strTemp As String = Text + " "
                If active Then
                    strTemp = strTemp + "; ACTIVE"
                Else
                    strTemp = strTemp + "; NOT ACTIVE"
                End If

                Dim cItem As cDisplayItem = New cDisplayItem()
                cItem.ItemID = id.ToString
                cItem.ItemName = strTemp

                ' Add returns the new item's position, which SetItemChecked needs to tick that
                ' same entry.
                Dim index As Integer = currListBox.Items.Add(cItem)

                ' The first matching id is enough to check the item, so the scan stops there.
                For Each item As String In selectedItems
                    If item = cItem.ItemID Then
                        currListBox.SetItemChecked(index, True)
                        Exit For
                    End If
                Next
            End While

        Catch ex As Exception
            MsgBox("configureDinerwareScreenCats:" & ex.Message() & "; SQL:" & sql, MsgBoxStyle.Critical, "SYSTEM ERROR")

        Finally
            ' The reader is closed before the command and connection are released. Each step is
            ' guarded because a failure in Open or ExecuteReader leaves the later objects as
            ' Nothing.
            If Not IsNothing(dtrReader) Then dtrReader.Close()
            If Not IsNothing(objCmd) Then objCmd.Dispose()
            If Not IsNothing(objConn) Then objConn.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Same pattern as configureDinerwareScreenCats but without check state: each row (integer id,
    ''' text) becomes a cDisplayItem whose ItemID is the id as a string and whose ItemName is the
    ''' text.
    ''' </summary>
    Private Sub configureSelectedPullDown(ByVal DBConnString As String, ByVal sql As String, ByVal currComboBox As System.Windows.Forms.ComboBox)
        Dim dtrReader As Odbc.OdbcDataReader = Nothing
        Dim objConn As Odbc.OdbcConnection = Nothing
        Dim objCmd As Odbc.OdbcCommand = Nothing
        currComboBox.Items.Clear()
        Try
            'Create and open a connection to the DB
            objConn = New Odbc.OdbcConnection(DBConnString)
            objConn.Open()

            'Create the command object
            objCmd = New Odbc.OdbcCommand(sql, objConn)
            dtrReader = objCmd.ExecuteReader()

            Dim id As Int32

            While dtrReader.Read()
                'Read each row
                id = dtrReader.GetInt32(0)
                Dim Text As String = dtrReader.GetString(1)
                Dim cItem As cDisplayItem = New cDisplayItem()
                cItem.ItemID = id.ToString
                cItem.ItemName = Text
                currComboBox.Items.Add(cItem)
            End While

        Catch ex As Exception
            MsgBox("configureSelectedPullDown:" & ex.Message() & "; SQL:" & sql, MsgBoxStyle.Critical, "SYSTEM ERROR")

        Finally
            If Not IsNothing(dtrReader) Then dtrReader.Close()
            If Not IsNothing(objCmd) Then objCmd.Dispose()
            If Not IsNothing(objConn) Then objConn.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Each call opens and closes its own connection, so a failing query shows its own message and
    ''' the remaining lists are still filled. The cash and online tender boxes run the same query
    ''' and get identical item lists.
    ''' </summary>
    Private Sub configureDinerwarePullDownLists(ByVal DBConnString As String)
        ' Users
        configureSelectedPullDown(DBConnString, "Select i_employee_id, s_name from employees order by s_name", cbDinerwareUsers)
        ' Menu Items
        configureSelectedPullDown(DBConnString, "Select i_menu_item_id, s_long_name from menuitem order by s_long_name", cbDinerwareMenuItem)
        ' Cash tender for Delivery
        configureSelectedPullDown(DBConnString, "Select i_tender_type_id, s_tender_type_name from tendertypes order by s_tender_type_name", cbDinerwareCashTender)
        ' Online tender for Delivery
        configureSelectedPullDown(DBConnString, "Select i_tender_type_id, s_tender_type_name from tendertypes order by s_tender_type_name", cbDinerwareOnlineTender)
        ' Screen Categories
        configureDinerwareScreenCats(DBConnString, "Select i_screen_category_id, s_button_name, b_active from screencategory order by s_button_name", clbDinerwareScreenCats)
    End Sub

    Private Sub frmMain_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Log = LocalLogger.Get(Nothing)
        ' The password dialogs run in the timer tick rather than here, so they open only after
        ' Load has returned.
        tmrStart.Enabled = True
    End Sub

    Private Sub tmrStart_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrStart.Tick
        ' Disabled first so the tick runs once; the modal dialogs below pump messages and could
        ' otherwise let the timer fire again.
        tmrStart.Enabled = False

        Dim isCancel As Boolean
        Dim settings As AppSettings
        Dim password As frmPassword = Nothing
        Dim changePassword As frmChangePassword = Nothing

        settings = Nothing

        Try
            ' First run: if the user leaves the new-password dialog without changing the password,
            ' settings stays Nothing and the check below exits the application.
            If Not AppSettings.SecureConfigurationExists Then
                changePassword = New frmChangePassword
                changePassword.SetNewPasswordMode()
                changePassword.ShowDialog()
                If changePassword.PasswordChanged Then
                    m_password = changePassword.NewPassword
                    settings = AppSettings.InitializeNew
                    settings.Password = m_password
                    settings.Save()
                End If
                changePassword.Close()
            Else
                isCancel = False
                password = New frmPassword
                ' An empty password just reopens the dialog. A wrong one makes Picture1 visible on
                ' the dialog before it is shown again. Cancelling after a wrong attempt leaves the
                ' invalid settings in place, so the program still exits below.
                While (Not isCancel)
                    password.ShowDialog()
                    isCancel = password.Cancel
                    If ((Not (isCancel)) AndAlso (password.Password.Length > 0)) Then
                        settings = AppSettings.Open(password.Password)
                        If settings.IsValid Then
                            m_password = password.Password
                            Exit While
                        Else
                            password.Picture1.Visible = True
                        End If
                    End If
                End While

                ' Setting password to Nothing here keeps the Finally block from closing it a
                ' second time; the Finally block covers the exception path.
                password.Close()
                password.Dispose()
                password = Nothing
            End If
            ' Both outcomes that end here without valid settings, no password set on first run or
            ' a cancelled prompt, close the application.
            If (settings Is Nothing OrElse Not settings.IsValid) Then
                System.Windows.Forms.Application.Exit()
            Else
                Me.BackColor = System.Drawing.SystemColors.Control
                SSTab1.Visible = True
                cmdSave.Visible = True
                lblVersion.Visible = True

                OnConfigurationLoaded()
            End If
        Catch ex As Exception
            Log.Fatal(ex)
            ' The tabs and Save button are still hidden, so the user is told and the program ends.
            MsgBox("Caught Exception: " & ex.Message, MsgBoxStyle.Critical, "SYSTEM ERROR")
            System.Windows.Forms.Application.Exit()
        Finally
            If Not (password Is Nothing) Then
                Call password.Close()
                Call password.Dispose()
                password = Nothing
            End If
        End Try

    End Sub

    Private Sub OnConfigurationLoaded()

        ' The application exits before the tab or version label is touched when Initialize reports
        ' failure.
        If Not Initialize() Then
            System.Windows.Forms.Application.Exit()
            Exit Sub
        End If

        SSTab1.SelectedIndex = 0

        lblVersion.Text = "VER " + System.Windows.Forms.Application.ProductVersion

    End Sub

    ''' <summary>
    ''' Builds the data source from IBERDIR. For IBERDIR = C:\POS, the connection string reads "Data
    ''' Source=C:\POS\DATA\". Each call replaces m_subMenuMap with a new Hashtable keyed by submenu
    ''' Id.
    ''' </summary>
    Private Function LoadSubMenus() As Boolean

        Dim success As Boolean = True

        Dim sIberdir As String = Environ("IBERDIR")
        Dim sConnString As String = String.Format("Provider=VFPOLEDB;Data Source={0}\;Collating Sequence=general", System.IO.Path.Combine(sIberdir, "DATA"))

        Dim oConn As OleDb.OleDbConnection = Nothing
        Dim oComm As OleDb.OleDbCommand = Nothing
        Dim oReader As OleDb.OleDbDataReader = Nothing

        Try

            oConn = New OleDb.OleDbConnection(sConnString)
            oConn.Open()
            oComm = oConn.CreateCommand()
            oComm.CommandType = System.Data.CommandType.Text
            oComm.CommandText = "SELECT Id, Longname FROM SUB"
            oReader = oComm.ExecuteReader()
            If Not IsNothing(oReader) Then
                m_subMenuMap = New Collections.Hashtable
                While oReader.Read
                    ' CInt converts whatever numeric type the Id column returns. A repeated Id
                    ' makes Hashtable.Add throw, which ends the read, is logged, and returns False
                    ' with only the earlier rows in the map.
                    Dim m As AlohaSubMenu = New AlohaSubMenu(CInt(oReader.GetValue(0)), oReader.GetString(1))
                    m_subMenuMap.Add(m.Id, m)
                End While
            End If

        Catch ex As Exception
            Log.Fatal(ex)
            success = False
        Finally
            If Not IsNothing(oReader) Then
                oReader.Close()
                oReader = Nothing
            End If
            If Not IsNothing(oComm) Then
                oComm.Dispose()
                oComm = Nothing
            End If
            If Not IsNothing(oConn) Then
                oConn.Close()
                oConn = Nothing
            End If
        End Try

        ' True also when the SUB table has no rows; False only when an exception was caught.
        Return success

    End Function

    Private Function IsPOSAloha() As Boolean
        Dim sIberdir As String = Environ("IBERDIR")
        ' True only when IBERDIR is set and names a directory that currently exists.
        Return Not IsNothing(sIberdir) AndAlso System.IO.Directory.Exists(sIberdir)
    End Function

    Private Sub chkCustForm_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCustForm.CheckStateChanged
        ' Only the Checked state shows the printer fields; Unchecked or Indeterminate hides them.
        txtCustFormPrinter.Visible = (chkCustForm.CheckState = System.Windows.Forms.CheckState.Checked)
        lblCustFormPrinter.Visible = (chkCustForm.CheckState = System.Windows.Forms.CheckState.Checked)
    End Sub

    Private Sub chkUseFile_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkUseFile.CheckStateChanged
        frameFile.Enabled = chkUseFile.CheckState = System.Windows.Forms.CheckState.Checked
    End Sub

    Private Sub chkUseHTTP_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkUseHTTP.CheckStateChanged
        frameHTTP.Enabled = chkUseHTTP.CheckState = System.Windows.Forms.CheckState.Checked
    End Sub

    ''' <summary>
    ''' Reopens the settings with m_password. m_password is updated only after a successful save, so
    ''' the next open uses whichever password is actually stored. If the reopened settings are not
    ''' valid, nothing is saved and no message is shown.
    ''' </summary>
    Private Sub cmdChangePassword_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChangePassword.Click

        Dim changePassword As frmChangePassword = New frmChangePassword
        changePassword.ShowDialog()
        If changePassword.PasswordChanged Then
            Try
                Dim settings As AppSettings = AppSettings.Open(m_password)
                If settings.IsValid Then
                    settings.Password = changePassword.NewPassword
                    If Not settings.Save Then
                        MsgBox("Error Saving New Password: " & vbCrLf + settings.LastErrorMessage, MsgBoxStyle.Critical, Me.Text)
                    Else
                        MsgBox("New Password Saved", MsgBoxStyle.Exclamation, Me.Text)
                        m_password = changePassword.NewPassword
                    End If
                End If
            Catch ex As Exception
                Log.Fatal(ex)
                MsgBox("Error Saving New Password: " & vbCrLf + ex.Message, MsgBoxStyle.Critical, Me.Text)
            End Try
        End If
        changePassword.Close()
        changePassword.Dispose()
        changePassword = Nothing

    End Sub
    ''' <summary>
    ''' Writes a two-line file such as "[WATCHDOG]" followed by "SYRERIOCMD=&lt;batch path&gt;",
    ''' replacing any earlier file.
    ''' </summary>
    Function UpdateWatchDogIniFile(ByVal SyreRioBatchFileName As String) As Boolean

        Dim strFileName As String = "\WATCHDOG.INI"
        Dim filePath As String = ""

        Dim sText As String = ""

        Try
            ' BaseDirectory normally ends with a separator, so the leading backslash in
            ' strFileName gives a doubled separator, which Windows paths accept. File.CreateText
            ' replaces any existing file.
            filePath = System.AppDomain.CurrentDomain.BaseDirectory() + strFileName

            sText = "[WATCHDOG]" + vbCrLf
            sText = sText & "SYRERIOCMD=" & SyreRioBatchFileName + vbCrLf

            ' open the file
            Dim sw As System.IO.StreamWriter = System.IO.File.CreateText(filePath)

            ' write the file
            sw.Write(sText)

            ' close it
            sw.Close()

        Catch ex As Exception

            MsgBox("UpdateWatchDogIniFile:" & ex.Message() & "; " & filePath, MsgBoxStyle.Critical, "Error Saving Watch Dog Ini file!")

        End Try

    End Function
    Public Sub UpdateAlohaBatchFile()

        Dim batchFileContents As String = ""
        Dim filePath As String = ""
        Dim rLine As String

        Try

            ' When both batch files exist, the second check wins, so AlohaOrderOnline.bat takes
            ' precedence over OrderOnline.bat.
            If System.IO.File.Exists(System.AppDomain.CurrentDomain.BaseDirectory() + "OrderOnline.bat") Then
                filePath = System.AppDomain.CurrentDomain.BaseDirectory() + "OrderOnline.bat"
            End If
            If System.IO.File.Exists(System.AppDomain.CurrentDomain.BaseDirectory() + "AlohaOrderOnline.bat") Then
                filePath = System.AppDomain.CurrentDomain.BaseDirectory() + "AlohaOrderOnline.bat"
            End If

            ' With neither file present, nothing is written and no message is shown.
            If filePath.Length > 0 Then

                ' let's tell the Watch Dog app to execute SyreRio and restart
                ' the POS whenever it dies
                UpdateWatchDogIniFile(filePath)

                ' read the aloha batch file
                Dim file As System.IO.StreamReader

                file = System.IO.File.OpenText(filePath)
                While file.EndOfStream = False

                    ' read the line from the file
                    rLine = file.ReadLine()
                    ' The prefix test is case-insensitive and needs more than the 9 characters of
                    ' "SET TERM=". For example, "set term=3" with terminal ID "12" becomes "SET
                    ' TERM=12", while a bare "SET TERM=" is left as it is. A line with leading
                    ' spaces does not match.
                    If rLine.Length > 9 Then
                        If UCase(Trim(rLine.Substring(0, 9))) = "SET TERM=" Then
                            rLine = "SET TERM=" & Trim(txtTermID.Text)
                        End If
                    End If

                    ' 31 is the length of "START /WAIT %LOCALDIR%\BIN\IBER". A matching line is
                    ' rewritten to the IBERQS or IBER executable according to the radio buttons,
                    ' and stays unchanged if neither is checked.
                    If rLine.Length > 31 Then
                        If (UCase(Trim(rLine.Substring(0, 31))) = "START /WAIT %LOCALDIR%\BIN\IBER") Then
                            If rbAlohaQS.Checked Then
                                rLine = "START /WAIT %LOCALDIR%\BIN\IBERQS.EXE /DEBUG_COM /DEBUG_COM_DEV"
                            End If
                            If rbAlohaTS.Checked Then
                                rLine = "START /WAIT %LOCALDIR%\BIN\IBER.EXE /DEBUG_COM /DEBUG_COM_DEV"
                            End If
                        End If
                    End If

                    ' Every line, the last included, is written back with a CRLF, so the rewritten
                    ' file ends with a line break.
                    batchFileContents = batchFileContents & rLine & vbCrLf

                End While

                ' The reader must release the file before CreateText reopens the same path for
                ' writing.
                file.Close()

                ' An empty batch file produces no contents and is left untouched rather than
                ' truncated.
                If batchFileContents.Length > 0 Then
                    ' open the file
                    Dim sw As System.IO.StreamWriter = System.IO.File.CreateText(filePath)

                    ' write the file
                    sw.Write(batchFileContents)

                    ' close it
                    sw.Close()
                End If

            End If
        Catch ex As Exception
            MsgBox("UpdateAlohaBatchFile:" & ex.Message() & "; " & filePath, MsgBoxStyle.Critical, "Error Saving Aloha Batch file!")
        End Try

    End Sub

End Class
