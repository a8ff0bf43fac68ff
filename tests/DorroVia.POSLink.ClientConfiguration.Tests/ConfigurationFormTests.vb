Imports System.Data.Odbc
Imports System.IO
Imports DorroVia.POSLink.SecureConfiguration
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' The configuration program's jobs through frmMain's own handlers, on a display. The store is the
''' file beside the store's dll in this test's output folder; the tests run one after another.
''' </summary>
Public Class ConfigurationFormTests

    ' The program names its files as this base directory plus a name; under the test runner the base
    ' lacks the final separator, so the files it reads are named the same way, where it looks.
    Private Shared ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory

    ''' <summary>
    ''' unixODBC reads its drivers and DSNs from this folder: the SQLite ODBC driver under the name
    ''' "SQL Server" (the Dinerware stand-in) and a DSN "Micros" on it; Mono keeps its registry here.
    ''' </summary>
    Shared Sub New()
        ' unixODBC then looks for odbcinst.ini and odbc.ini in the output folder, and Mono keeps
        ' Registry writes there; the shared constructor runs before any test in the class, so
        ' every test sees these.
        Environment.SetEnvironmentVariable("ODBCSYSINI", Folder)
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Folder, "registry"))
        ' The SQLite driver library registered under the name "SQL Server", so a connection string
        ' with Driver={SQL Server} opens a SQLite database file, as the Dinerware test does.
        File.WriteAllText(Path.Combine(Folder, "odbcinst.ini"), "[SQL Server]" & vbLf & "Driver=libsqlite3odbc.so" & vbLf)
        File.WriteAllText(Path.Combine(Folder, "odbc.ini"), "[Micros]" & vbLf & "Driver=SQL Server" & vbLf)
    End Sub

    ''' <summary>
    ''' A new store with password "secret" and the given "SECTION/KEY=value" entries.
    ''' </summary>
    Private Shared Sub NewStore(ByVal ParamArray entries() As String)
        ' InitializeNew followed by Save replaces whatever store an earlier test left; if saving
        ' fails, the Assert shows LastErrorMessage.
        Dim settings As AppSettings = AppSettings.InitializeNew()
        settings.Password = "secret"
        For Each entry As String In entries
            ' Splitting on both '/' and '=' turns "GENERAL/SUBMENUFILTER=3,5" into GENERAL,
            ' SUBMENUFILTER and "3,5"; commas pass through untouched.
            Dim parts() As String = entry.Split("/"c, "="c)
            settings.SetValue(parts(0), parts(1), parts(2))
        Next
        Assert.True(settings.Save(), settings.LastErrorMessage)
    End Sub

    ''' <summary>
    ''' Starts the program on a new store and logs in with its password.
    ''' </summary>
    Private Shared Function LogIn(ByVal ParamArray entries() As String) As MainForm
        NewStore(entries)
        Dim main As New MainForm
        ' Click drives tmrStart_Tick directly and answers the login dialog through cmdOK with
        ' "secret"; SSTab1 becoming visible shows the login went through.
        main.Form.Show()
        main.Click("tmrStart_Tick", MainForm.Typing("cmdOK", "secret"))
        Assert.True(main("SSTab1").Visible)
        Return main
    End Function

    ''' <summary>
    ''' libc readlink copies a link's target into the buffer without a terminator and returns its
    ''' byte length.
    ''' </summary>
    Private Declare Function readlink Lib "libc" (ByVal path As String, ByVal target As Byte(), ByVal size As Integer) As Integer

    ''' <summary>
    ''' How many of this process's open files are the given file: SQLite holds one for each open
    ''' connection to its database.
    ''' </summary>
    Private Shared Function OpenHandles(ByVal file As String) As Integer
        Dim target(4095) As Byte
        ' Each /proc/self/fd entry links to an open file; a match needs the returned length to
        ' equal the path's length and the bytes to spell the path, so a longer path sharing the
        ' prefix is not counted.
        Return Directory.GetFiles("/proc/self/fd").Count(Function(fd) readlink(fd, target, target.Length) = file.Length AndAlso Text.Encoding.UTF8.GetString(target, 0, file.Length) = file)
    End Function

    <Fact>
    Public Sub FirstRunRefusesABlankPasswordIgnoresDifferingOnesAndSetsTheRepeatedOne()
        MainForm.OnUiThread(
            Sub()
                ' With the store file gone, the program starts as a first run and asks for a new
                ' password instead of a login.
                File.Delete(AppSettings.SecureConfigurationPath())
                Dim main As New MainForm
                main.Form.Show()
                ' Click runs tmrStart_Tick and answers each dialog shown, in turn, with the next
                ' handler: two blanks, the warning dismissed by its first button, two differing
                ' passwords, then a matching pair.
                Dim shown = main.Click("tmrStart_Tick", MainForm.Typing("cmdAccept", " ", " "), Sub(blank) blank.Controls.OfType(Of Button)().First().PerformClick(),
                                       MainForm.Typing("cmdAccept", "secret", "Secret"), MainForm.Typing("cmdAccept", "secret", "secret"))
                ' One entry per dialog shown: the differing pair only brings the set-password
                ' dialog back with no message in between, and the matching pair closes it.
                Assert.Equal({"Set Config Password: ", "Change Password: Blank Password Is Disallowed!", "Set Config Password: ", "Set Config Password: "}, shown)
                ' Opening with "secret" proves the matching pair became the store password.
                Assert.True(AppSettings.Open("secret").IsValid)
                Assert.True(main("SSTab1").Visible)
                Assert.True(main.Form.Enabled)
                main.Form.Dispose()
            End Sub)
    End Sub

    <Fact>
    Public Sub LoginAsksAgainAfterAWrongPasswordAndCancelEndsTheProgram()
        MainForm.OnUiThread(
            Sub()
                NewStore()
                Dim main As New MainForm
                main.Form.Show()
                Dim warned As Boolean = False
                main.Click("tmrStart_Tick", MainForm.Typing("cmdOK", "guess"),
                           Sub(again)
                               ' A visible Picture1 on the repeated login dialog is taken as the
                               ' wrong-password warning, and that same dialog is then answered
                               ' with the right password.
                               warned = again.Controls("Picture1").Visible
                               MainForm.Typing("cmdOK", "secret")(again)
                           End Sub)
                Assert.True(warned)
                ' After the second try, m_password holds the accepted password.
                Assert.Equal("secret", main("m_password"))
                Assert.True(main("SSTab1").Visible)
                main.Form.Dispose()

                main = New MainForm
                main.Form.Show()
                ' Cancel on the login dialog ends the program: the tabs never appear and the form
                ' is hidden.
                main.Click("tmrStart_Tick", MainForm.Typing("cmdCancel"))
                Assert.False(main("SSTab1").Visible)
                Assert.False(main.Form.Visible)
            End Sub)
    End Sub

    <Fact>
    Public Sub SettingsLoadIntoTheTabsTrimmedByThePos()
        MainForm.OnUiThread(
            Sub()
                Dim main As MainForm = LogIn("GENERAL/POS=AlohaInt", "GENERAL/SITEID=1042", "GENERAL/USEHTTP=FALSE", "GENERAL/USEFILE=TRUE",
                                             "ALOHAINT/TERMID=7", "ALOHAINT/ALOHATYPE=QUICK", "CUSTOMFORM/CUSTFORM=TRUE", "CUSTOMFORM/CUSTFORMPRINTER=Kitchen")
                ' Only the Aloha page joins the shared pages here; the POS value "AlohaInt" and
                ' the "ALOHAINT" of the batch-file test both select Aloha.
                Assert.Equal({"General", "HTTP / FILE", "In Store Services", "Aloha TS/QS"},
                             CType(main("SSTab1"), TabControl).TabPages.Cast(Of TabPage)().Select(Function(p) p.Text))
                Assert.EndsWith(" - Aloha (COM)", main.Form.Text)
                Assert.Equal("1042", main("txtSiteID").Text)
                Assert.Equal("7", main("txtTermID").Text)
                ' No key for this field was stored, so 60 is the program's own default.
                Assert.Equal("60", main("txtChkFreq").Text)
                Assert.True(main("rbAlohaQS").Checked)
                ' USEHTTP FALSE and USEFILE TRUE leave only the file frame enabled.
                Assert.False(main("frameHTTP").Enabled)
                Assert.True(main("frameFile").Enabled)
                ' Index 3 is the fourth page, "Aloha TS/QS", where the custom form printer sits;
                ' unchecking chkCustForm hides its text box.
                main("SSTab1").SelectedIndex = 3
                Assert.Equal("Kitchen", main("txtCustFormPrinter").Text)
                Assert.True(main("txtCustFormPrinter").Visible)
                main("chkCustForm").CheckState = CheckState.Unchecked
                Assert.False(main("txtCustFormPrinter").Visible)
                main.Form.Dispose()
            End Sub)
    End Sub

    <Fact>
    Public Sub SaveRefusesHttpWithFileAndWritesEveryKeyKeepingOthers()
        MainForm.OnUiThread(
            Sub()
                Dim main As MainForm = LogIn("GENERAL/POS=MICROS3700", "GENERAL/SITEID=1042", "GENERAL/SUBMENUFILTER=3,5", "LTT/P1=kept", "MICROS3700/DBSERVER=res")
                main("txtSiteID").Text = "2001"
                main("chkUseFile").Checked = True
                ' With both interfaces checked, Save shows a single error and writes nothing, as
                ' the unchanged SITEID 1042 in the store confirms.
                Assert.EndsWith(": Http And File Interfaces Are Mutually Exclusive", main.Click("cmdSave_Click").Single())
                Assert.Equal("1042", AppSettings.Open("secret").GetValue("GENERAL", "SITEID"))

                main("chkUseHTTP").Checked = False
                ' After HTTP is cleared, Save succeeds and names the store path; the reads below
                ' check the changed keys, loaded keys written back, a key written with the form's
                ' value "False", and the LTT key kept untouched.
                Assert.Equal("CHANGES SAVED: Changes saved to " & AppSettings.SecureConfigurationPath(), main.Click("cmdSave_Click").Single())
                Dim saved As AppSettings = AppSettings.Open("secret")
                Assert.Equal("2001", saved.GetValue("GENERAL", "SITEID"))
                Assert.Equal("FALSE", saved.GetValue("GENERAL", "USEHTTP"))
                Assert.Equal("TRUE", saved.GetValue("GENERAL", "USEFILE"))
                Assert.Equal("MICROS3700", saved.GetValue("GENERAL", "POS"))
                Assert.Equal("res", saved.GetValue("MICROS3700", "DBSERVER"))
                Assert.Equal("False", saved.GetValue("INSTORESERVICES", "INSTORESERVICESENABLED"))
                Assert.Equal("kept", saved.GetValue("LTT", "P1"))
                Assert.Equal("3,5", saved.GetValue("GENERAL", "SUBMENUFILTER"))
                main.Form.Dispose()
            End Sub)
    End Sub

    <Fact>
    Public Sub ChangePasswordReplacesTheStoredOne()
        MainForm.OnUiThread(
            Sub()
                Dim main As MainForm = LogIn()
                ' The change-password dialog gets the same new password twice; its last message
                ' confirms the save.
                Dim shown = main.Click("cmdChangePassword_Click", MainForm.Typing("cmdAccept", "newer", "newer"))
                Assert.EndsWith(": New Password Saved", shown.Last())
                ' Afterwards only the new password opens the store.
                Assert.True(AppSettings.Open("newer").IsValid)
                Assert.False(AppSettings.Open("secret").IsValid)
                ' the dialog ended, the main form takes input again
                Assert.True(main.Form.Enabled)
                main.Form.Dispose()
            End Sub)
    End Sub

    <Fact>
    Public Sub TerminateAlohaSaysWhenNoFrontOfHouseRuns()
        MainForm.OnUiThread(
            Sub()
                Dim main As New MainForm
                ' With no IBER or IBERQS process running, the handler shows exactly this one
                ' message.
                Assert.Equal({"Cannot find Aloha!: Cannot find an instance of IBER / IBERQS running on this computer!"}, main.Click("btnKillAloha_Click"))
                main.Form.Dispose()
            End Sub)
    End Sub

    <Fact>
    Public Sub AlohaSaveRewritesTheBatchFileAndPointsTheWatchdogAtIt()
        MainForm.OnUiThread(
            Sub()
                Dim batch As String = Folder & "AlohaOrderOnline.bat"
                ' The batch file starts with terminal 1 and IBER.EXE; saving with TERMID 7 and
                ' ALOHATYPE QUICK must rewrite those lines and leave the REM line alone.
                File.WriteAllText(batch, "SET TERM=1" & vbCrLf & "START /WAIT %LOCALDIR%\BIN\IBER.EXE" & vbCrLf & "REM end" & vbCrLf)
                Dim main As MainForm = LogIn("GENERAL/POS=ALOHAINT", "ALOHAINT/TERMID=7", "ALOHAINT/ALOHATYPE=QUICK")
                Assert.EndsWith(": Changes saved to " & AppSettings.SecureConfigurationPath(), main.Click("cmdSave_Click").Single())
                ' SET TERM takes TERMID, and for QUICK the START line switches to IBERQS.EXE and
                ' gains the two debug switches.
                Assert.Equal({"SET TERM=7", "START /WAIT %LOCALDIR%\BIN\IBERQS.EXE /DEBUG_COM /DEBUG_COM_DEV", "REM end"}, File.ReadAllLines(batch))
                ' WATCHDOG.INI is written in the same folder with one section whose command is the
                ' batch file's full path.
                Assert.Equal({"[WATCHDOG]", "SYRERIOCMD=" & batch}, File.ReadAllLines(Path.Combine(Folder, "WATCHDOG.INI")))
                Assert.Equal("QUICK", AppSettings.Open("secret").GetValue("ALOHAINT", "ALOHATYPE"))
                File.Delete(batch)
                main.Form.Dispose()
            End Sub)
    End Sub

    <Fact>
    Public Sub DinerwareListsFillFromItsDatabaseAndAConfirmedChoiceCopiesTheId()
        MainForm.OnUiThread(
            Sub()
                Dim db As String = Path.Combine(Folder, "dinerware.db")
                File.Delete(db)
                ' Builds the Dinerware database through the "SQL Server" driver name from the
                ' shared constructor, running dinerware.sql one statement at a time, split on ';'
                ' with blank pieces skipped.
                Using connection As New OdbcConnection("Driver={SQL Server};Database=" & db)
                    connection.Open()
                    For Each statement As String In File.ReadAllText(Path.Combine(Folder, "dinerware.sql")).Split(";"c).Where(Function(s) s.Trim() <> "")
                        Call New OdbcCommand(statement, connection).ExecuteNonQuery()
                    Next
                End Using
                ' This key, kept under MONO_REGISTRY_PATH, gives the program the server name, the
                ' database file and trusted authentication 1.
                Using brain As RegistryKey = Registry.LocalMachine.CreateSubKey("SOFTWARE\Dinerware\Dinerware 2.8\Brain")
                    brain.SetValue("Server Name", "(local)")
                    brain.SetValue("Database", db)
                    brain.SetValue("Use Trusted Authentication", 1)
                End Using
                Dim webConfig As String = Folder & "DinerwareService/Web.Config"
                Directory.CreateDirectory(Path.GetDirectoryName(webConfig))
                ' Web.Config starts with an empty Dinerware connection string, which the check
                ' below expects to be filled from the registry values.
                File.WriteAllText(webConfig, "<configuration><connectionStrings><add name=""Dinerware"" connectionString="""" /></connectionStrings></configuration>")

                Dim main As MainForm = LogIn("GENERAL/POS=DINERWARE", "DINERWARE/MENU_EXTRACTION_SCREEN_CATEGORIES=5")
                ' Only the login dialog was shown, so filling the lists raised no message.
                Assert.Equal({"Config Password: "}, main.Shown)
                Assert.EndsWith(" - Dinerware", main.Form.Text)
                Assert.Equal({"Internet Orders, # 7", "Manager, # 1"}, CType(main("cbDinerwareUsers"), ComboBox).Items.Cast(Of Object)().Select(Function(i) CStr(i.DisplayName)))
                Assert.Equal(2, main("cbDinerwareCashTender").Items.Count)
                Dim categories As CheckedListBox = main("clbDinerwareScreenCats")
                Assert.Equal({"Burgers ; ACTIVE, # 3", "Specials ; NOT ACTIVE, # 5"}, categories.Items.Cast(Of Object)().Select(Function(i) CStr(i.DisplayName)))
                ' Category 5 is checked because MENU_EXTRACTION_SCREEN_CATEGORIES is stored as 5,
                ' and it is the second item.
                Assert.Equal({1}, categories.CheckedIndices.Cast(Of Integer)())
                ' the lists' connections to the database are closed once they are filled
                Assert.Equal(0, OpenHandles(db))
                ' The connection string is assembled from Server Name, Database and trusted
                ' authentication, in that order.
                Assert.Contains("connectionString=""Server=(local);Database=" & db & ";Trusted_Connection=Yes;""", File.ReadAllText(webConfig))

                ' Choosing a user asks for confirmation, the single message Run reports; once it
                ' is confirmed, user number 7 is copied into txtDinerwareSysUser.
                Assert.Equal({"Change Value?: Are you sure you want to change this value?"}, main.Run(Sub() main("cbDinerwareUsers").SelectedIndex = 0))
                Assert.Equal("7", main("txtDinerwareSysUser").Text)
                main.Form.Dispose()
            End Sub)
    End Sub

    <Fact>
    Public Sub MicrosTestShowsTheDriversMessageOrSuccess()
        MainForm.OnUiThread(
            Sub()
                Dim main As New MainForm
                ' The same database path is tested under both version choices: the first reports
                ' failure carrying the driver's text, the second reports success.
                main("tbM3700DBName").Text = Path.Combine(Folder, "micros.db")
                main("rbMicrosDB4").Checked = True
                Dim failed As String = main.Click("btnTestMicrosDBConn_Click").Single()
                Assert.StartsWith("Connection Test Failed!: ", failed)
                Assert.Contains("Adaptive Server Anywhere 9.0", failed)

                main("rbMicrosDB5").Checked = True
                Assert.EndsWith(": RES 5 Connection Succeeded!", main.Click("btnTestMicrosDBConn_Click").Single())
                main.Form.Dispose()
            End Sub)
    End Sub

End Class
