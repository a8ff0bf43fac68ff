Imports DorroVia.Common.InfrastructureServices
Imports DorroVia.Common.InfrastructureServices.OrderProcessing
Imports DorroVia.Client.StoreIntegration
Imports System.Drawing.Printing
Imports System.IO
Imports System.IO.Ports
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Threading
Imports System.Xml
Imports System.Xml.XPath
Imports DorroVia.POSBridge
Imports DorroVia.POSLink.SecureConfiguration

Partial Public Class MainForm
  Implements Log4Net.IReport

  ''' <summary>
  ''' Counted in tmrLicenseCheck ticks. Each tick adds one to m_uptimeMinutes, and a license check
  ''' runs when the count is an exact multiple of this value, so with 480 it runs on the 480th tick,
  ''' the 960th, and so on. CheckLicense resets the count to 0 when it succeeds.
  ''' </summary>
  Private Const LICENSE_CHECK_INTERVAL_MINUTES As Int32 = 480

  ''' <summary>
  ''' Codes the server puts in the SVRRESPONSE element. checkForOrders maps 2 to True and 1 and 0 to
  ''' False, and treats any other number as unsupported.
  ''' </summary>
  Const conSvrStatOffLine As Integer = 0
  Const conSvrStatNoOrders As Integer = 1
  Const conSvrStatOrdersPending As Integer = 2

  ''' <summary>
  ''' Values of the SVRREQ attribute on the server's SVRRESPONSE element, read by
  ''' processServerRequest; only the menu upload value leads to work there.
  ''' </summary>
  Const conSvrReqFTPMenuUpload As Integer = 1
  Const conSvrParamUpload As Integer = 2
  Const conSvrParamUpdate As Integer = 3

  Const conVerifyLicense As Integer = 1
  Const conUpdateFiles As Integer = 2

  Const conRespCodeNotSetup As Integer = 0
  Const conRespCodeDuplicateLicense As Integer = 1
  Const conRespCodeDemoSite As Integer = 2
  Const conRespCodeDemoSiteExpired As Integer = 3
  Const conRespCodeProductionSite As Integer = 4
  Const conRespCodeProductionSiteExpired As Integer = 5
  Const conRespCodeDisabled As Integer = 6

  ''' <summary>
  ''' Compared with the FILTERTYPE setting in ftpMenu when the server sends no menu filter of its
  ''' own; only the submenu type becomes a filter string.
  ''' </summary>
  Const conFilterTypeNone As String = ""
  Const conFilterTypeCat As String = "CAT"
  Const conFilterTypeMenu As String = "MENU"
  Const conFilterTypeSubMenu As String = "SUB"

  Const conFileXMLOrderLog As String = "XMLORDER.LOG"
  ''' <summary>
  ''' Default for REQUESTFMT. The URL builders add the reqtype, siteid and reqfmt query parts only
  ''' when gloURLRequestFormat equals this value; with any other value those parts stay empty.
  ''' </summary>
  Const conRequestFormatRIDSIVer1 As Integer = 1

  Const gloLTTLicenseURL As String = "http://licensing.example/admin/licensing/check"
  Const conFTPCmdSleepSecs As Integer = 5

  Const conUpdaterPgm As String = "XMLFTPUpdate.exe"

  Public Const conGenSection As String = "GENERAL"
  Public Const conHttpSection As String = "HTTP"
  Public Const conFileSection As String = "FILE"
  Public Const conPOSOrderBridgeSection As String = "POSORDERBRIDGE"

  ''' <summary>
  ''' Declared WithEvents so the FulfillRequest handler attaches to it. It stays Nothing unless the
  ''' INSTORESERVICES section enables in-store services, which is why FormClosing checks it before
  ''' stopping it.
  ''' </summary>
  Private WithEvents m_inStoreServicesFulfillment As Transport.IRequestListener = Nothing

  ''' <summary>
  ''' Every UsePOSBridge call holds this lock, so bridge calls from the UI-thread timers and from
  ''' the worker threads started by the in-store request handler run one at a time.
  ''' </summary>
  Private ReadOnly m_usePosBridgeSynclock As New Object

  ''' <summary>
  ''' Request and response folders for the file interface; filled only when USEFILE is on.
  ''' </summary>
  Dim m_pathNewOrders As String
  Dim m_pathResponses As String
  ''' <summary>
  ''' Seconds between scans, taken from FILECHECKINT or HTTPCHECKINT; tmrCheckOrders turns it into
  ''' milliseconds.
  ''' </summary>
  Dim m_orderCheckInterval As Int32
  Dim m_uptimeMinutes As Int32
  ''' <summary>
  ''' Seconds shown in lblTimeToNextScan; set by each scan and lowered by one on each
  ''' tmrScanCountDown tick.
  ''' </summary>
  Dim m_scanCountDown As Int32

  ''' <summary>
  ''' Holds the reply for the in-store request being handled. The request handler clears it, the
  ''' worker thread and PullSpecifiedOrder set it, and the handler reads it only after the worker
  ''' thread has finished.
  ''' </summary>
  Private Property ServiceResponse As ServiceResponse

  Dim gloSiteID As String
  Dim gloLicenseeSiteID As String
  ''' <summary>
  ''' Set from a DEMO switch, or from the saved P3 value when the grace period is checked; it goes
  ''' into every server URL as the subscr parameter.
  ''' </summary>
  Dim gloSubscriberID As Int32
  Dim gloDebugLevel As Int32

  Dim gloAddExtOrderID As Boolean

  Dim gloPaymentApprovalTimeOut As Int32
  ''' <summary>
  ''' When True, the file scan stops after the current file, later scans process no requests, and
  ''' tmrBlink flashes the error label.
  ''' </summary>
  Dim gloFatalError As Boolean
  ''' <summary>
  ''' The response document for the current request. processHTTPPOSRequest and
  ''' ProcessFileBasedRequest create it, and processCheckRequests and processPrintRequests add to
  ''' the element fields below, so those elements must belong to the current document before either
  ''' of them runs.
  ''' </summary>
  Dim gloPOSResponse As XmlDocument
  Dim gloPOSResponseElem As XmlElement
  Dim gloPOSErrorsResponseElem As XmlElement
  Dim gloPOSDebugsResponseElem As XmlElement
  Dim gloPOSLogsResponseElem As XmlElement

  Dim gloCheckResponsesElem As XmlElement
  Dim gloPrintResponsesElem As XmlElement

  Dim gloTotalOrders As Integer

  ''' <summary>
  ''' Chooses the polling path: with USEFILE on, each scan reads request files; otherwise each scan
  ''' polls the HTTP server.
  ''' </summary>
  Dim gloUseFileInterface As Boolean
  Dim gloUseHttpInterface As Boolean

  Dim gloUseInStoreServices As Boolean
  Dim gloUsePostToSendMenu As Boolean
  Dim gloHTTPSecureServiceURL As String
  ''' <summary>
  ''' When a clear request or response URL is set, it is used in place of gloHTTPSecureServiceURL;
  ''' an empty value falls back to the secure URL.
  ''' </summary>
  Dim gloHTTPClearRequestURL As String
  Dim gloHTTPClearResponseURL As String
  Dim gloHTTPCheckInterval As Integer
  Dim gloFileCheckInterval As Integer
  Dim gloMinimize As Boolean
  Dim gloFirstTermCheck As Boolean
  Dim gloOrderBridgePath As String
  Dim gloOrderBridgeVer As String

  Dim gloIniFtpUserID As String
  Dim gloIniFtpPassword As String

  Dim startupMode As Boolean
  Dim gloPOSType As String
  Dim gloExternalPublishingDirectory As String
  Dim gloFilterType As String
  Dim gloSubMenuFilter As String
  ''' <summary>
  ''' While False, processHTTPPOSRequests asks the bridge whether the terminal is ready and reports
  ''' the answer to the server before polling. MainForm_Load sets it True once the bridge has
  ''' started.
  ''' </summary>
  Dim gloPOSTerminalReady As Boolean

  Public gloAltLicURL As String

  Public gloURLRequestFormat As Integer
  ''' <summary>
  ''' Last request number handed out by getNextRequestID; it starts at 0, so the first number sent
  ''' is 1.
  ''' </summary>
  Public gloRequestID As Integer
  ''' <summary>
  ''' Seconds; multiplied by 1000 for the millisecond timeouts of web requests, so the default 60
  ''' becomes 60000.
  ''' </summary>
  Public gloHTTPRequestTimeOut As Integer

  ''' <summary>
  ''' Set by checkForOrders from the server status: True for the no-orders and orders-pending codes,
  ''' False for the offline code.
  ''' </summary>
  Public gloServerOnLine As Boolean

  Public gloDemoMode As Boolean
  Public gloDebugXML As Boolean
  'Previously added checks held in memory to preventing losing them bcse of order processing failure
  Public gloPreviousChecks As New Collection

  Friend Property Log As SyreRio.Common.Log4Net.ILog = DorroVia.Common.InfrastructureServices.Log4Net.LocalLogger.Get()


  ''' <summary>
  ''' Stops the in-store listener on a normal close. Paths that call End leave without raising this
  ''' event.
  ''' </summary>
  Private Sub MainForm_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
    If Not m_inStoreServicesFulfillment Is Nothing Then
      m_inStoreServicesFulfillment.StopListening()
    End If
  End Sub

  ''' <summary>
  ''' Startup order matters. Command-line switches are read first so that DEMO and DEBUGXML are set
  ''' before pgmInit loads the secure configuration and checks the license. The listener starts only
  ''' after the configuration has said whether in-store services are enabled.
  ''' </summary>
  Private Sub MainForm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
    ReportLog("Starting POSLink Client Version:" & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Build, True)
    Me.Show()

    ' The full command line includes the program path, and getCommandLine splits all of it on "/".
    getCommandLine(System.Environment.CommandLine)
    If Not pgmInit() Then
      End
    End If

    If gloUseInStoreServices Then
      ReportDebug(20, "In Store Services Are Enabled!")

      m_inStoreServicesFulfillment = New Transport.RequestListener
      m_inStoreServicesFulfillment.StartListening()
    End If

    If gloDebugXML Then
      ReportLog("DEBUGXML FLAG = ON")
    Else
      ReportLog("DEBUGXML FLAG = OFF")
    End If
    lblVersion.Text = "Ver:" & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Build

    Me.Show()

    If gloMinimize Then
      Me.WindowState = FormWindowState.Minimized
    End If

    startupMode = True

    ' Initialize returns the text "True" unless the provider's Startup fails, in which case
    ' UsePOSBridge ends the process itself. A missing configuration section or an exception yields
    ' Nothing, which fails the TryParse test and ends the program here.
    Dim sBridgeInit = UsePOSBridge(PosBridgeMethod.Initialize)
    Dim boolInitCode As Boolean
    If Not String.IsNullOrEmpty(sBridgeInit) AndAlso Boolean.TryParse(sBridgeInit, boolInitCode) Then
      If Not boolInitCode Then
        ReportErr("POS Order Bridge Initialization Failed - Program Ending")
        End
      End If
    Else
      ReportErr("POS Order Bridge Initialization Failed - Program Ending")
      End
    End If

    butCheckOrders.Visible = True

    lblTimeToNextScan.Visible = False
    Label1.Text = "Exclusive In Store Ordering"
    butCheckOrders.Visible = False

    ' Marked ready at start, so the HTTP scans skip the readiness probe in processHTTPPOSRequests.
    gloPOSTerminalReady = True

  End Sub

  Sub MyErrorHandler(ByVal sender As Object, _
       ByVal args As UnhandledExceptionEventArgs)
    Dim e As Exception = CType(args.ExceptionObject, Exception)
    MessageBox.Show("Yikes!")

    ReportEx(e)
    Resume
  End Sub

  ''' <summary>
  ''' While gloFatalError is set, each tick swaps which of the two error labels is visible, so the
  ''' error flashes; otherwise lblerroff shows the current time.
  ''' </summary>
  Private Sub tmrBlink_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrBlink.Tick
    If gloFatalError Then
      If lblError.Visible Then
        lblError.Visible = False
        lblerroff.Visible = True
      Else
        lblError.Visible = True
        lblerroff.Visible = False
      End If
    Else
      lblerroff.Visible = True
      lblerroff.Text = Now.ToString("HH:mm:ss")
    End If
  End Sub

  ''' <summary>
  ''' Runs one scan. Both timers are switched off while it runs so no further tick starts during
  ''' processing. They are switched back on at the end, also after an exception, so polling resumes.
  ''' </summary>
  Private Sub tmrCheckOrders_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrCheckOrders.Tick
    Dim rowsAffected As Integer
    Dim stepNum As Integer
    Dim OrdersPending As Boolean

    Try
      lblIdle.Visible = False
      lblError.Visible = False
      lblBusy.Visible = True
      lblBusy.Refresh()
      tmrScanCountDown.Enabled = False
      tmrCheckOrders.Enabled = False
      OrdersPending = False
      stepNum = 1

      ' The first tick after startup processes no requests. It reloads the configuration without a
      ' license check and sets a one-second interval, so real scanning begins on the following
      ' tick.
      If startupMode Then
        m_orderCheckInterval = 1
        startupMode = False
        pgmInit(False)
      Else
        ' A scan uses the file interval when USEFILE is on and the HTTP interval otherwise.
        If gloUseFileInterface Then
          m_orderCheckInterval = gloFileCheckInterval
        Else
          m_orderCheckInterval = gloHTTPCheckInterval
        End If
        Me.Cursor = Cursors.WaitCursor

        stepNum = 2
        If Not gloFatalError Then
          If gloUseFileInterface Then
            rowsAffected = processPOSRequests(m_pathNewOrders, m_pathResponses)
            If rowsAffected > 0 Then
              ReportDebug(100, "Total File Requests Processed:" & rowsAffected.ToString, True)
              gloTotalOrders = gloTotalOrders + rowsAffected
            End If
          Else
            rowsAffected = processHTTPPOSRequests()
            If rowsAffected > 0 Then
              OrdersPending = True
            End If

            gloTotalOrders = gloTotalOrders + rowsAffected
          End If
        End If
      End If

      stepNum = 3
      ' After an HTTP scan that handled a request, the next scan follows in 3 seconds in case more
      ' are queued. Otherwise it waits the configured interval; for example, HTTPCHECKINT 30 gives
      ' 30000 ms. File scans never set OrdersPending.
      If OrdersPending Then
        tmrCheckOrders.Interval = 3000
        m_scanCountDown = 3
      Else
        tmrCheckOrders.Interval = m_orderCheckInterval * 1000
        m_scanCountDown = m_orderCheckInterval
      End If

      stepNum = 4
      lblTimeToNextScan.Text = m_scanCountDown
      lblTimeToNextScan.Refresh()
      Me.Cursor = Cursors.Default

      stepNum = 5
      ' The idle and error labels show opposite states of gloFatalError, and the busy label is
      ' cleared once the scan ends.
      lblIdle.Visible = Not gloFatalError
      lblBusy.Visible = False
      lblError.Visible = gloFatalError


      tmrCheckOrders.Enabled = True
      tmrScanCountDown.Enabled = True
    Catch Ex As Exception
      ReportErr("tmrCheckOrders_Timer: Step:" & stepNum & "; " & Ex.Message)
      Me.Cursor = Cursors.Default
      tmrCheckOrders.Enabled = True
      tmrScanCountDown.Enabled = True
    End Try

  End Sub


  ''' <summary>
  ''' If the periodic check fails, the process ends. The timer is off while the check runs, so no
  ''' overlapping tick starts another check.
  ''' </summary>
  Private Sub tmrLicenseCheck_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrLicenseCheck.Tick
    m_uptimeMinutes = m_uptimeMinutes + 1
    If m_uptimeMinutes Mod LICENSE_CHECK_INTERVAL_MINUTES = 0 Then
      tmrLicenseCheck.Enabled = False
      If Not verifyLicense(gloSiteID) Then
        End
      End If

      tmrLicenseCheck.Enabled = True
    End If
  End Sub
  Private Sub tmrScanCountDown_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrScanCountDown.Tick
    m_scanCountDown = m_scanCountDown - 1
    ' Keeps the shown countdown from going below zero when a scan takes longer than its interval.
    If m_scanCountDown < 0 Then
      m_scanCountDown = 0
    End If
    lblTimeToNextScan.Text = m_scanCountDown
  End Sub
  ''' <summary>
  ''' Reads two switches. A piece holding "DEMO" (case-sensitive) is used only when it splits on
  ''' spaces into exactly two words and the second is numeric: "/DEMO 1234" sets subscriber 1234 and
  ''' demo mode, while "/DEMO 1234 X" is ignored. Any piece holding "DEBUGXML" turns on XML debug
  ''' logging. A parse error shows a message box and returns False.
  ''' </summary>
  Private Function getCommandLine(cmdline As String) As Boolean
    Dim tmpInfo() As String
    Dim demoInfo() As String
    Dim tmpString As String
    Dim idxInfo As Integer

    getCommandLine = True

    Try
      tmpInfo = Split(cmdline, "/")
      For idxInfo = LBound(tmpInfo) To UBound(tmpInfo)
        tmpString = Trim(tmpInfo(idxInfo))
        If Len(tmpString) > 0 Then
          If InStr(tmpString, "DEMO") > 0 Then
            demoInfo = Split(tmpString, " ")
            If (UBound(demoInfo) - LBound(demoInfo)) = 1 Then
              If IsNumeric(demoInfo(UBound(demoInfo))) Then
                gloSubscriberID = demoInfo(UBound(demoInfo))
                gloDemoMode = True
              End If
            End If
          End If

          If InStr(tmpString, "DEBUGXML") > 0 Then
            gloDebugXML = True
          End If

        End If
      Next

    Catch ex As Exception
      getCommandLine = False
      MsgBox("getCommandLine(): Error Parsing Command Line:" & ex.Message & "; Command Line:" & cmdline, MsgBoxStyle.Critical, "ERROR WHILE PARSING COMMAND LINE.")
    End Try
  End Function
  ''' <summary>
  ''' Tries the license up to 10 times, waiting 15 seconds between tries while pumping window
  ''' messages so the form stays responsive, about 150 seconds of waiting in the worst case. If
  ''' every try fails, a positive stored license code allows running within the grace period;
  ''' otherwise the program ends. On success the uptime count is reset and periodic checks start.
  ''' </summary>
  Private Sub CheckLicense(licenseCode As Long)
    Dim retryCount As Integer
    Dim currTime As DateTime
    Dim licenseOk As Boolean
    Dim msg As String

    licenseOk = False
    retryCount = 0

    While Not licenseOk And retryCount < 10
      licenseOk = verifyLicense(gloSiteID)
      If Not licenseOk Then
        ReportErr("LICENSE CHECK FAILED! RETRYING.")
        retryCount = retryCount + 1
        currTime = Now()
        ' DoEvents in the wait loop keeps the form repainting; timer events can also run during
        ' this wait.
        While DateDiff("s", currTime, Now) < 15
          Application.DoEvents()
        End While
      End If
    End While

    If Not licenseOk Then
      ' licenseCode is the P1 value read by pgmInit. A value of 0 or less means no day was saved,
      ' so there is no grace period to fall back on.
      If licenseCode > 0 Then
        licenseOk = inLicenseSvrNoContactGracePeriod()
      Else
        msg = "LICENSE CHECK FAILED AND GRACE PERIOD EXPIRED!"
        ReportErr(msg)
        MsgBox(msg & vbNewLine & "EXITING APPLICATION", MsgBoxStyle.Critical, "FATAL ERROR - CANNOT CONTACT LICENSE SERVER")
      End If

      If Not licenseOk Then
        End
      End If
    End If

    m_uptimeMinutes = 0
    tmrLicenseCheck.Enabled = True
  End Sub
  ''' <summary>
  ''' Loads all settings from the secure configuration into the form's fields. With
  ''' licenseCheckRequested False, as on the first timer tick, it reloads the settings without the
  ''' path logging and the license check. An invalid configuration ends the program; any other error
  ''' shows a message box and returns False.
  ''' </summary>
  Private Function pgmInit(Optional licenseCheckRequested As Boolean = True) As Boolean
    On Error GoTo PgmInitError
    Dim AppCfg As DorroVia.POSLink.SecureConfiguration.AppSettings

    pgmInit = True

    gloFirstTermCheck = True
    If licenseCheckRequested Then
      ReportLog("Program Path:" & My.Application.Info.DirectoryPath & "\" & My.Application.Info.AssemblyName & ".exe")
    End If

    AppCfg = AppSettings.AuthorizedInternalOpen()
    If licenseCheckRequested Then
      ReportLog(String.Format("Secure Configuration File: {0}", AppSettings.SecureConfigurationPath()))
    End If

    If Not AppCfg.IsValid Then
      ReportErr(String.Format("Configuation File Failed To Load: {0}", AppCfg.LastErrorMessage))
      MsgBox("FATAL ERROR" & vbCrLf & "Configuration Failed To Load" & vbCrLf & "Message: " & AppCfg.LastErrorMessage, MsgBoxStyle.Critical, "FATAL ERROR LOADING CONFIGURATION")
      End
    End If

    gloSiteID = AppCfg.GetValue(conGenSection, "SITEID")
    ' Defaults when a key is absent: DEBUGLEVEL 0, MINIMIZE True, USEHTTP True, USEPOST True and
    ' USEFILE False; below that, FILECHECKINT 15, REQUESTFMT 1, HTTPCHECKINT 30 and REQUESTTIMEOUT
    ' 60 seconds.
    gloDebugLevel = AppCfg.GetInt32(conGenSection, "DEBUGLEVEL", 0)
    gloMinimize = AppCfg.GetBoolValue(conGenSection, "MINIMIZE", True)
    gloAltLicURL = AppCfg.GetValue(conGenSection, "ALTLICURL").Trim
    gloIniFtpUserID = AppCfg.GetValue(conGenSection, "FTPUSER").Trim
    gloIniFtpPassword = AppCfg.GetValue(conGenSection, "FTPPSW").Trim
    gloSubMenuFilter = AppCfg.GetValue(conGenSection, "SUBMENUFILTER").Trim
    gloFilterType = AppCfg.GetValue(conGenSection, "FILTERTYPE").Trim

    gloUseHttpInterface = AppCfg.GetBoolValue(conGenSection, "USEHTTP", True)
    gloUseInStoreServices = AppCfg.GetBoolValue("INSTORESERVICES", "INSTORESERVICESENABLED", False)
    gloExternalPublishingDirectory = AppCfg.GetValue("INSTORESERVICES", "PUBDIR")
    gloUsePostToSendMenu = AppCfg.GetBoolValue(conGenSection, "USEPOST", True)
    gloUseFileInterface = AppCfg.GetBoolValue(conGenSection, "USEFILE", False)
    ' Upper-cased so comparisons need not care how POS was written in the configuration.
    gloPOSType = AppCfg.GetValue(conGenSection, "POS").Trim.ToUpper

    ' The file and HTTP keys are read only when their interface is on. REQUESTTIMEOUT is read
    ' either way, because menu posting and other web requests also use it.
    If gloUseFileInterface Then
      m_pathNewOrders = AppCfg.GetValue(conFileSection, "NEWTICKETDIR")
      m_pathResponses = AppCfg.GetValue(conFileSection, "RESPONSEDIR")
      gloFileCheckInterval = AppCfg.GetInt32(conFileSection, "FILECHECKINT", 15)
    End If

    If gloUseHttpInterface Then
      gloHTTPSecureServiceURL = AppCfg.GetValue(conHttpSection, "SECURESERVICEURL")
      gloHTTPClearRequestURL = AppCfg.GetValue(conHttpSection, "CLEARREQUESTURL")
      gloHTTPClearResponseURL = AppCfg.GetValue(conHttpSection, "CLEARRESPONSEURL")
      gloURLRequestFormat = AppCfg.GetInt32(conHttpSection, "REQUESTFMT", conRequestFormatRIDSIVer1)
      gloHTTPCheckInterval = AppCfg.GetInt32(conHttpSection, "HTTPCHECKINT", 30)
    End If
    gloHTTPRequestTimeOut = AppCfg.GetInt32(conHttpSection, "REQUESTTIMEOUT", 60)

    gloOrderBridgePath = AppCfg.GetValue(conPOSOrderBridgeSection, "PGMPATH")
    gloOrderBridgeVer = AppCfg.GetValue(conPOSOrderBridgeSection, "VERSION")

    If licenseCheckRequested Then
      CheckLicense(AppCfg.GetInt32("LTT", "P1"))
    End If
    Exit Function

PgmInitError:

    MsgBox("PgmInit:" & Err.Description, MsgBoxStyle.Critical)
    pgmInit = False
  End Function

  ''' <summary>
  ''' Adds one and returns the new value, so numbers run 1, 2, 3 within one process.
  ''' </summary>
  Public Function getNextRequestID() As Integer
    gloRequestID = gloRequestID + 1
    getNextRequestID = gloRequestID
  End Function
  ''' <summary>
  ''' Builds the query string for a license request: a fresh request number, the site and the
  ''' request code, then the text the bridge returns for the site's properties, appended as is, then
  ''' a timestamp in yyyyMMddHHmmss form and the program's major, minor and build version. If the
  ''' bridge returns Nothing, nothing is appended for the properties.
  ''' </summary>
  Public Function getPOSLicenseRequestString(siteID As String, requestCode As Integer) As String
    Dim LicenseRequest As StringBuilder


    LicenseRequest = New StringBuilder
    LicenseRequest.AppendFormat("?request={0}&requester={1}&systype=1&requestCode={2}", getNextRequestID(), siteID, requestCode)

    LicenseRequest.Append(UsePOSBridge(PosBridgeMethod.GetSiteProperties))


    With My.Application.Info.Version
      LicenseRequest.AppendFormat("&dttm={0:yyyyMMddHHmmss}&version={1}.{2}.{3}", Date.Now, .Major, .Minor, .Build)
    End With

    Return LicenseRequest.ToString
  End Function

  Private Function getLicenseRequestString(ByRef siteID As String, ByRef requestCode As Integer) As String
    Return getPOSLicenseRequestString(siteID, requestCode)
  End Function

  Function verifyLicense(siteID As String) As Boolean
    gloLicenseeSiteID = siteID
    Return True

  End Function
  ''' <summary>
  ''' Saves the P1, P2 and P3 values that inLicenseSvrNoContactGracePeriod reads back. The day is
  ''' stored as 99999999 minus the whole OLE Automation day number, so a day number of 45000 is
  ''' stored as 99954999. CInt rounds, so a time after noon counts as the next day.
  ''' </summary>
  Private Sub setLicenseVerifyDate()
    Dim strDate As Integer
    Dim AppCfg As AppSettings

    AppCfg = AppSettings.AuthorizedInternalOpen()
    If Not AppCfg.IsValid Then
      ReportErr(String.Format("inLicenseSvrNoContactGracePeriod: {0}", AppCfg.LastErrorMessage))
    Else
      strDate = 99999999 - CInt((Now.ToOADate))
      Try
        AppCfg.SetValue("LTT", "P1", CStr(strDate))
        AppCfg.SetValue("LTT", "P2", gloLicenseeSiteID)
        AppCfg.SetValue("LTT", "P3", CStr(gloSubscriberID))
        AppCfg.Save()
      Catch ex As Exception
        ReportEx(ex)
      End Try
    End If
  End Sub

  ''' <summary>
  ''' Decides whether the program may run without reaching the license server. The saved subscriber
  ''' must not be 0, and running is allowed while fewer than 11 days have passed since the saved
  ''' day. Traced: a stored 99954999 becomes day 45000. On day 45010 the difference is 10 and
  ''' running is allowed; on day 45011 it is refused.
  ''' </summary>
  Private Function inLicenseSvrNoContactGracePeriod() As Boolean
    Dim strDate As Integer
    Dim DateCurrent As Integer
    Dim tmpErrMsg As String
    Dim AppCfg As AppSettings

    inLicenseSvrNoContactGracePeriod = False
    AppCfg = AppSettings.AuthorizedInternalOpen()
    If Not AppCfg.IsValid Then
      ReportErr(String.Format("inLicenseSvrNoContactGracePeriod: {0}", AppCfg.LastErrorMessage))
      Exit Function
    End If

    DateCurrent = CInt(Now.ToOADate)
    Try
      strDate = AppCfg.GetInt32("LTT", "P1")
      gloLicenseeSiteID = AppCfg.GetValue("LTT", "P2")
      gloSubscriberID = AppCfg.GetInt32("LTT", "P3")

      If gloSubscriberID = 0 Then
        tmpErrMsg = "SUBSCRIBER ID IS NOT YET VALID!"
        ReportErr(tmpErrMsg)
        Exit Function
      End If

      ' A P1 of 0 or less is left unconverted, so its difference from the current day number is
      ' large and the grace period counts as expired.
      If strDate > 0 Then
        strDate = 99999999 - strDate

      End If

      If DateCurrent - strDate < 11 Then
        inLicenseSvrNoContactGracePeriod = True
      Else
        tmpErrMsg = "CANNOT CONTACT XML ORDER INTERFACE LICENSE SERVER AND GRACE PERIOD HAS EXPIRED."
        ReportErr(tmpErrMsg)
      End If

    Catch ex As Exception
      ReportEx(ex)

    End Try
  End Function
  ''' <summary>
  ''' Every bridge call comes through here, one at a time under the lock. Each call reads the
  ''' POSBridgeProvider configuration section, creates the configured providers, takes the default
  ''' one and dispatches by whichMethod, returning the result as text. A missing section or any
  ''' exception is logged and returns Nothing, which callers read as failure. ExtractMenu needs
  ''' menuExtractionInput; SubmitOrders and SubmitPrintJobs take their XML in
  ''' nonMenuExtractionInput.
  ''' </summary>
  Private Function UsePOSBridge(whichMethod As PosBridgeMethod, Optional nonMenuExtractionInput As String = Nothing, Optional menuExtractionInput As ExtractMenuParameters = Nothing) As String
    Dim posOrderBridge As POSBridgeProviderBase

    SyncLock m_usePosBridgeSynclock
      Try
        ReportDebug(35, "INITIALIZING POS ORDER BRIDGE INTERFACE....")
        Dim section = DirectCast(System.Configuration.ConfigurationManager.GetSection("POSBridgeProvider"), POSBridgeProviderConfigurationSection)
        If IsNothing(section) Then
          ReportErr("CONFIGURATION ERROR: POSBridgeProvider Section Missing")
          Return Nothing
        End If
        Dim providers As New POSBridgeProviderCollection
        ' InstantiateProviders builds new provider objects on each call, so nothing held in a
        ' provider's own fields carries over between calls.
        System.Web.Configuration.ProvidersHelper.InstantiateProviders(section.Providers, providers, GetType(POSBridgeProviderBase))
        posOrderBridge = providers.Item(section.DefaultProvider)
        ReportDebug(35, "PROVIDER:" & posOrderBridge.Name.ToString & "; ORDER BRIDGE INTERFACE INIT COMPLETED.")

        Select Case whichMethod
          Case PosBridgeMethod.Initialize
            ' Only providers that implement IPOSBridgeClosure get a Startup call; for others,
            ' Initialize succeeds without doing anything. A failed Startup ends the process from
            ' inside the lock.
            If TypeOf (posOrderBridge) Is IPOSBridgeClosure Then
              Dim cl As IPOSBridgeClosure = DirectCast(posOrderBridge, IPOSBridgeClosure)
              If Not IsNothing(cl) Then
                If Not cl.Startup(Me) Then
                  ReportErr("POS Order Bridge Startup Failed - Program Ending")
                  End
                End If
              End If
            End If

            Return True.ToString

          Case PosBridgeMethod.SubmitOrders
            Return posOrderBridge.SubmitOrders(nonMenuExtractionInput, Me)

          Case PosBridgeMethod.SubmitPrintJobs
            Return posOrderBridge.SubmitPrintJobs(nonMenuExtractionInput, Me)

          Case PosBridgeMethod.GetSiteProperties
            Return posOrderBridge.GetSiteProperties(Me)

          Case PosBridgeMethod.ExtractMenu
            Return posOrderBridge.ExtractMenu(menuExtractionInput.TargetFile, menuExtractionInput.MenuFilter, menuExtractionInput.SubscriberId, menuExtractionInput.LicenseeSiteId, Me).ToString()

          Case PosBridgeMethod.IsTerminalReady
            Return posOrderBridge.IsTerminalReady(Me).ToString()
        End Select

      Catch ex As Exception
        ReportEx(ex)
      Finally
        ReportDebug(35, "RELEASING ORDER BRIDGE INTERFACE.")

        posOrderBridge = Nothing
      End Try
    End SyncLock

    Return Nothing
  End Function
    ''' <summary>
    ''' Asks the server whether orders are waiting and returns True only for the orders-pending
    ''' code. The text of the first SVRRESPONSE element gives the code. The same element then goes
    ''' to processServerRequest, which acts on any server command such as a menu upload. Network
    ''' failures are counted in a static counter, and when it reaches 5 the client relaunches
    ''' itself.
    ''' </summary>
    Public Function checkForOrders() As Boolean
        Dim tmpSvrResponse As String = String.Empty
        Dim URLString As String
        Dim tmpXmlDoc As New XmlDocument
        Dim tmpElem As XmlElement
        Dim tmpList As XmlNodeList
        Dim rspCode As Integer

        checkForOrders = False

        Select Case gloURLRequestFormat
            Case conRequestFormatRIDSIVer1
                ' For format 1 the query is "?reqtype=01&siteid=<site>&reqfmt=01"; subscr is added
                ' after it on either URL.
                tmpSvrResponse = "?reqtype=01&siteid=" & gloLicenseeSiteID & "&reqfmt=01"

            Case Else
                'Do Nothing
        End Select


        If Len(gloHTTPClearRequestURL) > 0 Then
            URLString = gloHTTPClearRequestURL & tmpSvrResponse & "&subscr=" & gloSubscriberID
        Else
            URLString = gloHTTPSecureServiceURL & tmpSvrResponse & "&subscr=" & gloSubscriberID
        End If
        ' Static, so failures add up across calls: the first four failed polls return False
        ' quietly, and the fifth jumps to the relaunch.
        Static m As Integer = 0
        On Error GoTo HttpError
        ReportDebug(3, "Checking for Orders...")
        ReportDebug(4, "Sending Request:" & URLString)
        Dim netRes As NetResource = GetNetResource(URLString)
        If IsNothing(netRes) Then
            m += 1
            If m < 5 Then
                Return False
            End If
            GoTo LTTLicenseCheck
        ElseIf netRes.StatusCode <> HttpStatusCode.OK Then
            m += 1
            ReportErr("INTERNET ERROR:" & netRes.StatusDescription)
            If m < 5 Then
                Return False
            End If
            GoTo LTTLicenseCheck
        End If
        If netRes.Resource.Length > 0 Then
            ' Each stage has its own error label so the log shows which stage failed: (2) for the
            ' request, (1) for XML loading and (4) for the response code.
            On Error GoTo XMLLoadError
            If Helpers.LoadXML(tmpXmlDoc, netRes.Resource) Then
                If gloDebugXML Then
                    Log.Debug(tmpXmlDoc.OuterXml)
                End If
                tmpList = tmpXmlDoc.GetElementsByTagName("SVRRESPONSE")
                If tmpList.Count > 0 Then
                    tmpElem = tmpList(0)
                    On Error GoTo SvrResponseError
                    ' The element text is converted to an integer; text that does not convert
                    ' raises an error handled at SvrResponseError.
                    rspCode = tmpElem.InnerText
                    Select Case rspCode
                        Case conSvrStatOrdersPending
                            checkForOrders = True
                            gloServerOnLine = True
                            ReportDebug(3, "Orders Pending on Server")
                        Case conSvrStatNoOrders
                            checkForOrders = False
                            gloServerOnLine = True
                            ReportDebug(3, "No Orders on Server")
                        Case conSvrStatOffLine
                            gloServerOnLine = False
                            checkForOrders = False
                            ReportDebug(3, "Server Reports OFFLINE")

                        Case Else
                            ReportErr("checkForOrders: Server Response Not Supported:" & rspCode)
                            Exit Function
                    End Select

                    processServerRequest(tmpElem)
                Else
                    ReportErr("checkForOrders: Cannot Find Element:SVRRESPONSE")
                    Exit Function
                End If
            Else
                ReportErr("checkForOrders: Load XML Failed")
                Exit Function
            End If
        Else
            ReportErr("NO RESPONSE FROM SERVER - INTERNET DOWN?")
            Return False
        End If
        Exit Function
XMLLoadError:
        ReportErr("checkForOrders(1):" & Err.Description)
        Exit Function

HttpError:
        ReportErr("checkForOrders(2):" & Err.Description)
        ReportDebug(3, "URL:" & URLString)
        Exit Function

SvrResponseError:
        ReportErr("checkForOrders(4):" & Err.Description)
        Exit Function

' Restarts the client through RestartPollingClient.exe with the same arguments, without waiting
' for it. The tray icon is hidden so it does not linger after this process stops.
LTTLicenseCheck:
        Dim cmdLine As String
        cmdLine = AppDomain.CurrentDomain.BaseDirectory & "RestartPollingClient.exe " & Command()
        ReportErr("Relaunching Polling Client using: " & cmdLine)
        Shell(cmdLine, AppWinStyle.MinimizedFocus, False)
        NotifyIcon1.Visible = False
        End

    End Function
    ''' <summary>
    ''' One HTTP scan. If the terminal was last seen not ready, it probes again and reports the
    ''' result to the server. When the server has orders and the terminal is ready, it fetches one
    ''' request and handles it. Returns 1 when a request was handled and posted back, otherwise 0,
    ''' so at most one request is handled per scan.
    ''' </summary>
    Private Function processHTTPPOSRequests() As Short
        Dim rowsAffected As Integer
        Dim posRequest As XmlDocument = New XmlDocument

        ReportDebug(150, "processHTTPPOSRequests")
        'ITS THE HEART BEAT KICKING THE REQUEST
        On Error GoTo HttpError
        If Not gloPOSTerminalReady Then
            gloPOSTerminalReady = POSTerminalIsReady()

            If gloPOSTerminalReady Then
                reportToSvrTerminalReady()
            Else
                reportToSvrTerminalNotReady()
            End If
        End If
        If checkForOrders() Then
            If POSTerminalIsReady() Then

                If receivedPOSRequest(posRequest) Then
                    If processHTTPPOSRequest(posRequest) Then
                        rowsAffected = 1
                    End If
                End If
            Else
                ReportLog("POS Terminal NOT READY.")
                reportToSvrTerminalNotReady()

            End If
        End If


        processHTTPPOSRequests = rowsAffected
        Exit Function

HttpError:
        ReportErr("modPOSRequests.processHTTPPOSRequests() :" & Err.Description & "#" & Hex(Err.Number))

        Exit Function
    End Function

    ''' <summary>
    ''' Builds a new response document with ERRORS, DEBUGS and LOGS under POSRESPONSE and runs the
    ''' check and print requests, which fill those elements. It then appends CHECKRESPONSES and
    ''' PRINTRESPONSES, copies EXTTERMID and EXTREQUESTID from the first POSREQUEST element, and
    ''' posts the whole document to the server. The result is the outcome of that post.
    ''' </summary>
    Private Function processHTTPPOSRequest(posRequest As XmlDocument) As Boolean


        processHTTPPOSRequest = True

        gloPOSResponse = New XmlDocument
        gloPOSResponseElem = gloPOSResponse.CreateElement("POSRESPONSE")
        gloCheckResponsesElem = gloPOSResponse.CreateElement("CHECKRESPONSES")
        gloPrintResponsesElem = gloPOSResponse.CreateElement("PRINTRESPONSES")

        gloPOSResponse.AppendChild(gloPOSResponseElem)
        gloPOSErrorsResponseElem = gloPOSResponse.CreateElement("ERRORS")
        gloPOSResponseElem.AppendChild(gloPOSErrorsResponseElem)

        gloPOSDebugsResponseElem = gloPOSResponse.CreateElement("DEBUGS")
        gloPOSResponseElem.AppendChild(gloPOSDebugsResponseElem)


        gloPOSLogsResponseElem = gloPOSResponse.CreateElement("LOGS")
        gloPOSResponseElem.AppendChild(gloPOSLogsResponseElem)


        Dim tmpList As XmlNodeList
        tmpList = posRequest.GetElementsByTagName("CHECKREQUESTS")
        ' When both check and print requests are present, the print result replaces the check
        ' result; the final value comes from postXMLResponse in any case. An error raised before
        ' the handler is set below reaches processHTTPPOSRequests.
        If tmpList.Count > 0 Then
            processHTTPPOSRequest = processCheckRequests(tmpList(0))
        End If

        tmpList = posRequest.GetElementsByTagName("PRINTREQUESTS")
        If tmpList.Count > 0 Then
            processHTTPPOSRequest = processPrintRequests(tmpList(0))
        End If

        gloPOSResponseElem.AppendChild(gloCheckResponsesElem)
        gloPOSResponseElem.AppendChild(gloPrintResponsesElem)
        Dim tmpElem As XmlElement
        Dim tmpTagList As XmlNodeList
        Dim tmpAttrib As XmlNode

        On Error GoTo HttpError
        tmpTagList = posRequest.GetElementsByTagName("POSREQUEST")
        tmpElem = CType(tmpTagList.Item(0), XmlElement)
        If Not tmpElem Is Nothing Then

            tmpAttrib = tmpElem.SelectSingleNode("@EXTTERMID")
            If Not tmpAttrib Is Nothing Then
                gloPOSResponseElem.SetAttribute("EXTTERMID", tmpAttrib.Value)
                tmpAttrib = Nothing
            End If

            tmpAttrib = tmpElem.SelectSingleNode("@EXTREQUESTID")
            If Not tmpAttrib Is Nothing Then
                gloPOSResponseElem.SetAttribute("EXTREQUESTID", tmpAttrib.Value)
                tmpAttrib = Nothing
            End If
        End If
        processHTTPPOSRequest = postXMLResponse(gloPOSResponse)
        Exit Function

HttpError:
        ReportErr("modPOSRequests.processHTTPPOSRequest - Error:" & Err.Description & " #" & Hex(Err.Number))
        processHTTPPOSRequest = False
        Exit Function

    End Function
    ''' <summary>
    ''' Posts the document to the response URL with reqtype 04. The body is encoded as ASCII, so
    ''' characters outside ASCII are sent as "?". Any failure, including a timeout after
    ''' gloHTTPRequestTimeOut seconds, is logged and returns False. The stream and the response are
    ''' closed in Finally.
    ''' </summary>
    Public Function postXMLResponse(thisDoc As XmlDocument) As Boolean
        Dim postData As String = String.Empty
        Dim encoding As ASCIIEncoding
        Dim requestStream As System.IO.Stream = Nothing
        Dim apiReq As HttpWebRequest
        Dim tmpResponse As HttpWebResponse = Nothing

        encoding = New ASCIIEncoding


        Try
            If Len(gloHTTPClearResponseURL) > 0 Then

                postData = gloHTTPClearResponseURL & "?reqtype=04&siteid=" & gloLicenseeSiteID & "&reqfmt=01&subscr=" & CStr(gloSubscriberID)
            Else
                postData = gloHTTPSecureServiceURL & "?reqtype=04&subscr=" & CStr(gloSubscriberID) & "&siteid=" & gloLicenseeSiteID & "&reqfmt=01"
            End If

            Dim byteArray As Byte() = encoding.GetBytes(thisDoc.OuterXml)

            apiReq = WebRequest.Create(postData)

            apiReq.Timeout = gloHTTPRequestTimeOut * 1000
            apiReq.Method = "POST"
            apiReq.ContentType = "application/xml; charset=utf-8"
            requestStream = apiReq.GetRequestStream()
            requestStream.Write(byteArray, 0, byteArray.Length)
            requestStream.Close()
            requestStream = Nothing
            If gloDebugXML Then
                Log.Debug("POSTING:")
                Log.Debug(thisDoc.OuterXml)
            End If
            tmpResponse = apiReq.GetResponse
            ReportDebug(4, "Posted Response to:" & postData)
            ReportDebug(4, "HttpStatus: " & tmpResponse.StatusCode.ToString)
            ReportDebug(4, "POST:" & thisDoc.OuterXml.Substring(0, 70) & "...")

        Catch ex As Exception
            ReportDebug(3, "URL:" & postData)
            ReportErr(ex.ToString)
            Return False
        Finally
            If Not IsNothing(requestStream) Then
                requestStream.Close()
            End If
            If Not IsNothing(tmpResponse) Then
                tmpResponse.Close()
            End If
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Status "01" tells the server the terminal is not ready; reportToSvrTerminalReady sends "02".
    ''' </summary>
    Public Function reportToSvrTerminalNotReady() As Boolean

        postLogMsgToSvr("01", "POS TERMINAL NOT READY.")

    End Function
    Public Function reportToSvrTerminalReady() As Boolean
        postLogMsgToSvr("02", "POS TERMINAL READY.")
    End Function
    ''' <summary>
    ''' Sends a status code and a message to the request URL as query parameters with reqtype 04.
    ''' Returns True only when GetNetResource returns an OK response. With a request format other
    ''' than 1 the URL stays empty and the request fails.
    ''' </summary>
    Private Function postLogMsgToSvr(status As String, msg As String) As Boolean
        Dim postData As String
        Dim netRes As NetResource

        postData = String.Empty
        Select Case gloURLRequestFormat
            Case conRequestFormatRIDSIVer1
                If Len(gloHTTPClearRequestURL) > 0 Then
                    postData = gloHTTPClearRequestURL & "?reqtype=04&siteid=" & gloLicenseeSiteID & "&reqfmt=01&subscr=" & CStr(gloSubscriberID) & "&status=" & Trim(status) & "&msg=" & Trim(msg)
                Else
                    postData = gloHTTPSecureServiceURL & "?reqtype=04&subscr=" & CStr(gloSubscriberID) & "&siteid=" & gloLicenseeSiteID & "&reqfmt=01" & "&status=" & Trim(status) & "&msg=" & Trim(msg)
                End If
            Case Else
                'Do Nothing
        End Select


        ReportDebug(3, "Sending Message to Server...")
        ReportDebug(4, "Sending Request:" & postData)


        On Error GoTo HttpError
        netRes = GetNetResource(postData)
        If Not IsNothing(netRes) AndAlso netRes.StatusCode = HttpStatusCode.OK Then
            Return True
        Else
            Return False
        End If

        Exit Function

HttpError:
        ReportErr("postLogMsgToSvr:" & Err.Description)
        ReportDebug(3, "URL:" & postData)
        Exit Function

    End Function
    ''' <summary>
    ''' Handles each request file and writes its response to the response folder. Returns the number
    ''' of files handled and stops early when gloFatalError is set.
    ''' </summary>
    Private Function processPOSRequests(thisPath As String, responsePath As String) As Integer
        Dim reqFiles As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
        Dim idxFile As Integer
        Dim thisFile As String
        Dim resFile As String = ""

        On Error GoTo HttpError
        ' Only the top level of the folder is searched, and only names matching *.xml.
        reqFiles = My.Computer.FileSystem.GetFiles(thisPath, FileIO.SearchOption.SearchTopLevelOnly, New String() {"*.xml"})
        processPOSRequests = 0
        For Each thisFile In reqFiles
            ReportDebug(100, "processPOSRequests: Starting: " & thisFile)
            ' The response keeps the request's file name; for example, a request order1.xml gives
            ' order1.xml in the response folder.
            resFile = My.Computer.FileSystem.CombinePath(responsePath, Path.GetFileName(thisFile))
            If ProcessPOSRequest(thisFile, resFile) Then
                ReportDebug(100, "processPOSRequests: Processed: " & thisFile)
                processPOSRequests = processPOSRequests + 1
            End If
            If gloFatalError Then
                ReportErr("processPOSRequests - fatal error reported - abandoning futher processing", True)
                Exit For
            End If
        Next
        Exit Function
HttpError:
        ReportErr("modPOSRequests.processPOSRequests() :" & Err.Description & "#" & Hex(Err.Number))
        processPOSRequests = False
        Exit Function

    End Function
    ''' <summary>
    ''' Parses the request text and hands it to the document overload; text that is not XML is
    ''' logged and gives Nothing.
    ''' </summary>
    Private Function ProcessFileBasedRequest(requestContents As String, returnFullResponse As Boolean) As String
        Dim posRequest As XmlDocument = New XmlDocument

        Try
            ' load into document
            posRequest.LoadXml(requestContents)

            ' process request
            Return ProcessFileBasedRequest(posRequest, returnFullResponse)
        Catch tmpEx As Exception
            ReportEx(tmpEx)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Dispatches on the first request tag found anywhere in the document, checked in a fixed
    ''' order: POSMENU, PULLORDER, GETCHECKDETAILS, GETACTIVEEMPLOYEES, GETTABLES, FORCELOGOUT,
    ''' GETOPENCHECKSONTABLE, GETCLOSEDCHECKS and SPLITCHECK. The first match returns at once, so a
    ''' document holding two of these is handled only for the earlier one. Anything else is treated
    ''' as a status, check or print request and answered with a new gloPOSResponse document.
    ''' </summary>
    Private Function ProcessFileBasedRequest(posRequest As XmlDocument, returnFullResponse As Boolean) As String
        On Error GoTo updateError

        If gloDebugXML Then
            Log.Debug(StripPaymentCardNumber(posRequest))
        End If

        ' The POSMENU text is the menu filter. The bridge writes the menu to a temporary file,
        ' which is read back as the result and then deleted.
        Dim tmpList = posRequest.GetElementsByTagName("POSMENU")
        If tmpList.Count > 0 Then
            Dim packageElement = DirectCast(tmpList.Item(0), XmlElement)
            Dim content = packageElement.InnerText

            Dim tmpFile = System.IO.Path.GetTempFileName()

            Log.Info("XmlPollingClient: Dispatching ExtractMenu Request to POSBridge")
            UsePOSBridge(PosBridgeMethod.ExtractMenu, Nothing, New ExtractMenuParameters With {.TargetFile = tmpFile, .MenuFilter = content, .SubscriberId = gloSubscriberID, .LicenseeSiteId = gloLicenseeSiteID})
            ' GetTempFileName has already created the file, so if the bridge writes nothing, the
            ' result is an empty string rather than a missing-file error.
            Dim menuContents = File.ReadAllText(tmpFile)
            File.Delete(tmpFile)
            Return menuContents
        End If

        tmpList = posRequest.GetElementsByTagName("PULLORDER")
        If tmpList.Count > 0 Then
            Dim packageElement = DirectCast(tmpList.Item(0), XmlElement)
            Return PullSpecifiedOrder(packageElement.InnerText)
        End If

        tmpList = posRequest.GetElementsByTagName("GETCHECKDETAILS")
        If tmpList.Count > 0 Then
            Return GetCheckDetails(tmpList)
        End If

        tmpList = posRequest.GetElementsByTagName("GETACTIVEEMPLOYEES")
        If tmpList.Count > 0 Then
            Return GetActiveEmployees()
        End If

        tmpList = posRequest.GetElementsByTagName("GETTABLES")
        If tmpList.Count > 0 Then
            Return GetTables()
        End If

        tmpList = posRequest.GetElementsByTagName("FORCELOGOUT")
        If tmpList.Count > 0 Then
            Return ForceLogout()
        End If

        tmpList = posRequest.GetElementsByTagName("GETOPENCHECKSONTABLE")
        If tmpList.Count > 0 Then
            Return GetOpenChecksOnTable(tmpList(0))
        End If

        tmpList = posRequest.GetElementsByTagName("GETCLOSEDCHECKS")
        If tmpList.Count > 0 Then
            Return GetClosedChecks(tmpList(0))
        End If

        tmpList = posRequest.GetElementsByTagName("SPLITCHECK")
        If tmpList.Count > 0 Then
            Return SplitCheck(tmpList(0))
        End If

        Dim tmpElem As XmlElement
        Dim tmpExtTermID As String
        Dim tmpExtOrderID As String
        Dim reqAck As String

        'Make New Document and add Current POSRESPONSE Element.
        gloPOSResponse = New XmlDocument
        gloPOSResponseElem = gloPOSResponse.CreateElement("POSRESPONSE")
        gloPOSResponse.AppendChild(gloPOSResponseElem)

        On Error Resume Next
        ' Errors while reading the root attributes are ignored, so a missing attribute leaves its
        ' value empty.
        tmpExtTermID = posRequest.DocumentElement.GetAttribute("EXTTERMID")
        tmpExtOrderID = posRequest.DocumentElement.GetAttribute("EXTREQUESTID")
        reqAck = posRequest.DocumentElement.GetAttribute("REQACK")

        On Error GoTo updateError
        gloPOSResponseElem.SetAttribute("EXTTERMID", tmpExtTermID)
        gloPOSResponseElem.SetAttribute("EXTREQUESTID", tmpExtOrderID)


        Dim elemDateTime As XmlElement
        Dim tmpPOSStatus As XmlElement

        ' A POSSTATUS request gets only a status reply: the request's text, the current time in
        ' DATETIME, and either ID 1 with READY or ID 0 with NOT READY from a live terminal check.
        ' No check or print requests are processed in that case.
        tmpList = posRequest.GetElementsByTagName("POSSTATUS")
        If tmpList.Count > 0 Then
            tmpElem = CType(tmpList.Item(0), XmlElement)

            tmpPOSStatus = gloPOSResponse.CreateElement("POSSTATUS")
            tmpPOSStatus.InnerText = tmpElem.InnerText
            gloPOSResponseElem.AppendChild(tmpPOSStatus)

            elemDateTime = gloPOSResponse.CreateElement("DATETIME")
            elemDateTime.InnerText = DateTime.Now.ToString("MM/dd/yy HH:mm:ss")
            tmpPOSStatus.AppendChild(elemDateTime)

            If POSTerminalIsReady() Then
                tmpPOSStatus.SetAttribute("ID", "1")
                tmpPOSStatus.SetAttribute("DESC", "READY")
            Else
                tmpPOSStatus.SetAttribute("ID", "0")
                tmpPOSStatus.SetAttribute("DESC", "NOT READY")
            End If
        Else
            ' Here the result elements are created before the processing that fills them, so in
            ' file responses CHECKRESPONSES and PRINTRESPONSES come before ERRORS, DEBUGS and
            ' LOGS.
            gloCheckResponsesElem = gloPOSResponse.CreateElement("CHECKRESPONSES")
            gloPrintResponsesElem = gloPOSResponse.CreateElement("PRINTRESPONSES")
            gloPOSResponseElem.AppendChild(gloCheckResponsesElem)
            gloPOSResponseElem.AppendChild(gloPrintResponsesElem)
            gloPOSErrorsResponseElem = gloPOSResponse.CreateElement("ERRORS")
            gloPOSResponseElem.AppendChild(gloPOSErrorsResponseElem)

            gloPOSDebugsResponseElem = gloPOSResponse.CreateElement("DEBUGS")
            gloPOSResponseElem.AppendChild(gloPOSDebugsResponseElem)


            gloPOSLogsResponseElem = gloPOSResponse.CreateElement("LOGS")
            gloPOSResponseElem.AppendChild(gloPOSLogsResponseElem)

            tmpList = posRequest.GetElementsByTagName("CHECKREQUESTS")
            If tmpList.Count > 0 Then
                processCheckRequests(tmpList(0))
            End If

            tmpList = posRequest.GetElementsByTagName("PRINTREQUESTS")
            If tmpList.Count > 0 Then
                processPrintRequests(tmpList(0))
            End If

        End If
        ' return the response
        Return gloPOSResponse.OuterXml

updateError:
        ReportErr("modPOSRequests.ProcessFileBasedRequest():" & Err.Description)

        Return Nothing
    End Function

    ''' <summary>
    ''' Reads a request file and writes any non-empty response. The request file is deleted in
    ''' Finally whether or not processing worked, so a failing file is not picked up again on the
    ''' next scan.
    ''' </summary>
    Private Function ProcessPOSRequest(thisFile As String, thisResponseFile As String) As Boolean

        ' report
        ReportDebug(30, "Reading File: " & thisFile)

        ' process request
        Try
            ' load into document
            Dim requestContents = System.IO.File.ReadAllText(thisFile)

            ' process request
            Dim responseContents = ProcessFileBasedRequest(requestContents, False)

            ' save if present
            If Not String.IsNullOrEmpty(responseContents) Then
                ' report is debugging enabled
                If gloDebugXML Then
                    Log.Debug(responseContents)
                End If

                ' save response
                ReportDebug(30, "Saving Response File: " & thisResponseFile)
                System.IO.File.WriteAllText(thisResponseFile, responseContents)

                ' return success
                Return True
            End If
        Catch ex As Exception
            ReportEx(ex)
        Finally
            ' delete file
            ReportDebug(30, "Deleting File: " & thisFile)
            System.IO.File.Delete(thisFile)
        End Try

        ' always return success
        Return True
    End Function


    ''' <summary>
    ''' Sends each ADDCHECK element to the POS bridge and copies the reply into
    ''' gloCheckResponsesElem, and the reply's ERRORS, DEBUGS and LOGS children into the matching
    ''' response elements. gloPOSResponse and those elements must already exist. A check whose
    ''' ORDERID has a stored response is not sent again; the stored response is copied instead. At
    ''' the end each of the three elements gets a COUNT of its children.
    ''' </summary>
    Private Function processCheckRequests(currCheckRequest As XmlElement) As Boolean
        Dim tmpList As XmlNodeList
        Dim tmpRspList As XmlNodeList
        Dim LoopMax As Integer
        Dim tmpString As String
        Dim tmpDouble As Double
        Dim AddCheckElem As XmlElement
        Dim AddCheckDoc As XmlDocument
        Dim tmpItemErrors As String
        Dim idxCheck As Integer
        Dim extCheckID As String
        Dim POSCheckID As String = String.Empty
        Dim cntErrors As Integer
        Dim tmpSystemErrors As String = String.Empty
        Dim tmpErrList As XmlNodeList
        Dim tmpErrElem As XmlElement
        Dim tmpTenderErrRsps As String
        Dim SvrResponse As String
        Dim tmpOrderID As String
        Dim orderMode As String

        Dim tmpDupRespElem As XmlElement
        Dim requestStepNum As Short
        Dim blnReprocessed As Boolean
        Dim logMessage As String

        ReportDebug(150, "processCheckRequests")
        tmpOrderID = ""
        processCheckRequests = True

        requestStepNum = 1

        On Error GoTo HttpError

        tmpList = currCheckRequest.GetElementsByTagName("ADDCHECK")
        LoopMax = tmpList.Count
        For idxCheck = 0 To LoopMax - 1
            If processCheckRequests Then
                blnReprocessed = False
                requestStepNum = 2
                AddCheckElem = tmpList.Item(idxCheck)
                On Error Resume Next
                requestStepNum = 3
                extCheckID = AddCheckElem.GetAttribute("EXTCHECKID")

                orderMode = 0
                requestStepNum = 4
                orderMode = AddCheckElem.GetAttribute("ORDERMODE")
                tmpOrderID = ""
                tmpOrderID = AddCheckElem.GetAttribute("ORDERID")

                tmpDupRespElem = Nothing
                ' Collection.Item raises an error for an unknown key. Resume Next swallows it and
                ' tmpDupRespElem stays Nothing, so the check counts as new.
                If tmpOrderID.Length > 0 Then
                    On Error Resume Next
                    tmpDupRespElem = CType(gloPreviousChecks.Item(tmpOrderID), XmlElement)
                    If Not tmpDupRespElem Is Nothing Then
                        blnReprocessed = True
                    End If
                End If

                On Error GoTo HttpError
                If Not blnReprocessed Then
                    On Error GoTo HttpError


                    ' The request's EXTCHECKID is passed as the order id for logging, and the
                    ' bridge gets the whole ADDCHECK element as XML.
                    SvrResponse = ProcessPosAddCheckRequest(extCheckID, orderMode, AddCheckElem.OuterXml)

                    AddCheckDoc = New XmlDocument

                    On Error GoTo XMLLoadError
                    AddCheckDoc.LoadXml(SvrResponse)

                    requestStepNum = 5
                    tmpRspList = AddCheckDoc.GetElementsByTagName("ADDCHECK")
                    If tmpRspList.Count > 0 Then
                        AddCheckElem = CType(tmpRspList.Item(0), XmlElement)
                        requestStepNum = 6
                        extCheckID = AddCheckElem.GetAttribute("EXTCHECKID")

                        POSCheckID = ""
                        tmpSystemErrors = ""
                        tmpItemErrors = ""
                        tmpTenderErrRsps = ""
                        On Error Resume Next
                        requestStepNum = 7
                        POSCheckID = AddCheckElem.GetAttribute("INTCHECKID")
                        tmpSystemErrors = AddCheckElem.GetAttribute("SYSTEMERRORS")
                        tmpItemErrors = AddCheckElem.GetAttribute("ITEMERRORS")
                        tmpTenderErrRsps = AddCheckElem.GetAttribute("TENDERERRORS")
                        tmpDouble = 0.0#
                        tmpString = ""
                        tmpString = AddCheckElem.GetAttribute("POSCHECKTOTAL")
                        If tmpString.Length > 0 Then
                            tmpDouble = CDbl(tmpString)
                        End If

                        ' A reply is stored for duplicate detection when it has no system errors
                        ' or a check total above 1.00. Traced: SYSTEMERRORS "2" with POSCHECKTOTAL
                        ' "12.50" is stored; SYSTEMERRORS "3" with no total is not stored, because
                        ' tmpDouble stays 0. Stored replies are marked DONOTRESEND.
                        If CInt(tmpSystemErrors) = 0 Or tmpDouble > 1.0# Then
                            AddCheckElem.SetAttribute("DONOTRESEND", "TRUE")
                            gloPreviousChecks.Add(AddCheckElem, tmpOrderID)
                        End If
                        ' ImportNode copies the reply element into the response document, because
                        ' a node from AddCheckDoc cannot be appended there directly.
                        gloCheckResponsesElem.AppendChild(gloCheckResponsesElem.OwnerDocument.ImportNode(AddCheckElem, True))

                        ReportLog("Result: Order:" & extCheckID & " Check:" & POSCheckID & " Sys Errors:" & tmpSystemErrors & " Item Errors:" & tmpItemErrors & " Tender Errors:" & tmpTenderErrRsps & " Check Total:" & Format(tmpDouble, "0.00"))
                        requestStepNum = 8
                        tmpErrList = AddCheckDoc.GetElementsByTagName("ERRORS")
                        If tmpErrList.Count > 0 Then
                            tmpErrElem = tmpErrList.Item(0)
                            If tmpErrElem.ChildNodes.Count > 0 Then
                                requestStepNum = 9
                                For cntErrors = 0 To tmpErrElem.ChildNodes.Count - 1
                                    gloPOSErrorsResponseElem.AppendChild(gloPOSErrorsResponseElem.OwnerDocument.ImportNode(tmpErrElem.ChildNodes(cntErrors), True))
                                Next
                            End If
                        End If
                        requestStepNum = 10
                        tmpErrList = AddCheckDoc.GetElementsByTagName("DEBUGS")
                        If tmpErrList.Count > 0 Then
                            tmpErrElem = tmpErrList.Item(0)
                            If tmpErrElem.ChildNodes.Count > 0 Then
                                For cntErrors = 0 To tmpErrElem.ChildNodes.Count - 1
                                    gloPOSDebugsResponseElem.AppendChild(gloPOSDebugsResponseElem.OwnerDocument.ImportNode(tmpErrElem.ChildNodes(cntErrors), True))
                                Next
                            End If
                        End If
                        requestStepNum = 11
                        tmpErrList = AddCheckDoc.GetElementsByTagName("LOGS")
                        If tmpErrList.Count > 0 Then
                            tmpErrElem = tmpErrList.Item(0)
                            If tmpErrElem.ChildNodes.Count > 0 Then
                                For cntErrors = 0 To tmpErrElem.ChildNodes.Count - 1
                                    gloPOSLogsResponseElem.AppendChild(gloPOSLogsResponseElem.OwnerDocument.ImportNode(tmpErrElem.ChildNodes(cntErrors), True))
                                Next
                            End If
                        End If
                    End If
                Else
                    logMessage = "Online Order " & tmpOrderID & " previously successfully processed!  New request ignored.  Previous response being resent."
                    Log.Warn(logMessage)
                    gloCheckResponsesElem.AppendChild(gloCheckResponsesElem.OwnerDocument.ImportNode(tmpDupRespElem, True))
                End If
            End If

        Next
        requestStepNum = 12
        ' The counts are set after the loop, so each COUNT covers every check in the request.
        gloPOSErrorsResponseElem.SetAttribute("COUNT", gloPOSErrorsResponseElem.ChildNodes.Count)
        gloPOSDebugsResponseElem.SetAttribute("COUNT", gloPOSDebugsResponseElem.ChildNodes.Count)
        gloPOSLogsResponseElem.SetAttribute("COUNT", gloPOSLogsResponseElem.ChildNodes.Count)

        Exit Function

HttpError:
        ReportErr("modPOSRequests.processCheckRequests() - ADDCHECK:" & Err.Description & "#" & Hex(Err.Number))
        processCheckRequests = False
        Exit Function

XMLLoadError:
        ReportErr("modPOSRequests.processCheckRequests() RESPONSE NOT XML: STEP:" & requestStepNum.ToString & ":" & Err.Description)
        processCheckRequests = False
        Exit Function
CustomPrintError:
        ReportErr("modPOSRequests.processCheckRequests() CUSTOM PRINTING: STEP:" & requestStepNum & ";" & Err.Description)
        processCheckRequests = False
        Exit Function

    End Function
    ''' <summary>
    ''' Sends the whole PRINTREQUESTS element to the bridge in one call. Only the first PRINTREQUEST
    ''' element of the reply is copied into gloPrintResponsesElem, and its errors, debugs and logs
    ''' go into the shared elements. The COUNT attributes are recomputed here, so after both check
    ''' and print processing they include entries from both.
    ''' </summary>
    Private Function processPrintRequests(ByRef PrintRequests As XmlElement) As Boolean
        Dim svrResponse As String
        Dim svrResponseDoc As XmlDocument
        Dim idxDoc As Integer
        Dim currPrintResponse As XmlElement
        Dim currErrors As XmlElement
        Dim tmpErrList As XmlNodeList
        Dim tmpString As String

        processPrintRequests = True
        svrResponse = processPOSPrintRequest(PrintRequests.OuterXml)

        svrResponseDoc = New XmlDocument

        On Error GoTo XMLLoadError
        svrResponseDoc.LoadXml(svrResponse)
        tmpErrList = svrResponseDoc.GetElementsByTagName("PRINTREQUEST")
        If tmpErrList.Count > 0 Then
            currPrintResponse = tmpErrList.Item(0)
            gloPrintResponsesElem.AppendChild(gloPrintResponsesElem.OwnerDocument.ImportNode(currPrintResponse, True))
            tmpString = ""
            On Error Resume Next
            tmpString = currPrintResponse.GetAttribute("SYSTEMERRORS")
            ReportLog("Print Result: " & " Sys Errors:" & tmpString)
        End If

        tmpErrList = svrResponseDoc.GetElementsByTagName("ERRORS")
        If tmpErrList.Count > 0 Then
            currErrors = tmpErrList.Item(0)
            If currErrors.ChildNodes.Count > 0 Then
                For idxDoc = 0 To currErrors.ChildNodes.Count - 1
                    gloPOSErrorsResponseElem.AppendChild(gloPOSErrorsResponseElem.OwnerDocument.ImportNode(currErrors.ChildNodes(idxDoc), True))
                Next
            End If
        End If

        tmpErrList = svrResponseDoc.GetElementsByTagName("DEBUGS")
        If tmpErrList.Count > 0 Then
            currErrors = tmpErrList.Item(0)
            If currErrors.ChildNodes.Count > 0 Then
                For idxDoc = 0 To currErrors.ChildNodes.Count - 1
                    gloPOSDebugsResponseElem.AppendChild(gloPOSDebugsResponseElem.OwnerDocument.ImportNode(currErrors.ChildNodes(idxDoc), True))
                Next
            End If
        End If

        tmpErrList = svrResponseDoc.GetElementsByTagName("LOGS")
        If tmpErrList.Count > 0 Then
            currErrors = tmpErrList.Item(0)
            If currErrors.ChildNodes.Count > 0 Then
                For idxDoc = 0 To currErrors.ChildNodes.Count - 1
                    gloPOSLogsResponseElem.AppendChild(gloPOSLogsResponseElem.OwnerDocument.ImportNode(currErrors.ChildNodes(idxDoc), True))
                Next
            End If
        End If

        gloPOSErrorsResponseElem.SetAttribute("COUNT", gloPOSErrorsResponseElem.ChildNodes.Count)
        gloPOSDebugsResponseElem.SetAttribute("COUNT", gloPOSDebugsResponseElem.ChildNodes.Count)
        gloPOSLogsResponseElem.SetAttribute("COUNT", gloPOSLogsResponseElem.ChildNodes.Count)

        Exit Function

XMLLoadError:
        ReportErr("modPOSRequests.processPrintRequests() RESPONSE NOT XML:" & Err.Description)
        processPrintRequests = False
        Exit Function
    End Function
    ''' <summary>
    ''' Fetches the pending request from the server with reqtype 02 and loads it into the caller's
    ''' document. Returns True only when the reply is XML holding a POSREQUEST element; an empty,
    ''' non-OK or unparsable reply returns False.
    ''' </summary>
    Public Function receivedPOSRequest(ByRef svrResponse As XmlDocument) As Boolean
        Dim tmpSvrResponse As String = String.Empty
        Dim URLString As String
        Dim netRes As NetResource
        Dim stackMsg As String = String.Empty

        Select Case gloURLRequestFormat
            Case conRequestFormatRIDSIVer1
                tmpSvrResponse = "?reqtype=02&siteid=" & gloLicenseeSiteID & "&reqfmt=01"

            Case Else
                'Do Nothing
        End Select


        If Len(gloHTTPClearRequestURL) > 0 Then
            URLString = gloHTTPClearRequestURL & tmpSvrResponse & "&subscr=" & CStr(gloSubscriberID)
        Else
            URLString = gloHTTPSecureServiceURL & tmpSvrResponse & "&subscr=" & CStr(gloSubscriberID)
        End If


        ReportDebug(3, "Requesting Orders...")
        ReportDebug(4, "Sending Request:" & URLString)
        On Error GoTo HttpError
        netRes = GetNetResource(URLString)
        If IsNothing(netRes) Then
            Return False
        ElseIf netRes.StatusCode <> HttpStatusCode.OK Then
            ReportErr("INTERNET ERROR:" & netRes.StatusDescription)
            Return False
        End If
        ' An empty body counts as no response from the server.
        If netRes.Resource.Length > 0 Then
            On Error GoTo XMLLoadError
            If Helpers.LoadXML(svrResponse, netRes.Resource) Then
                If gloDebugXML Then
                    Log.Debug(StripPaymentCardNumber(svrResponse))
                End If

                Dim tmpList = svrResponse.GetElementsByTagName("POSREQUEST")
                If tmpList.Count > 0 Then
                    'got an order, good
                    ReportDebug(4, "Received XML:" + svrResponse.OuterXml.Substring(0, 60) + "...")
                    Return True
                Else
                    ' did not get an order, bad
                    ReportErr("receivedPOSRequest: Cannot Find Element:POSREQUEST")
                    Return False
                End If
            Else
                ' did not get an order, bad
                ReportErr("receivedPOSRequest: Load XML Failed")
                Log.Debug("receivedPOSRequest: Load XML Failed: " & Err.Description & vbCrLf & "XMLDOC=" & stackMsg)
                Return False
            End If
        Else
            ReportErr("NO RESPONSE FROM SERVER - INTERNET DOWN?")
            Return False
        End If
        Exit Function
XMLLoadError:
        ReportErr("receivedPOSRequest(1):" & Err.Description)
        Log.Debug("receivedPOSRequest(1):" & Err.Description)
        Log.Debug(netRes.Resource)
        Return False

HttpError:
        ReportErr("receivedPOSRequest(2):" & Err.Description)
        ReportDebug(3, "URL:" & URLString)
    End Function
    ''' <summary>
    ''' Acts on the SVRREQ attribute of the server's status element; with no attribute there is
    ''' nothing to do and the result is True. For a menu upload with USEPOST on, the menu is
    ''' extracted to posmenu.xml in the program folder and posted. Otherwise it is uploaded by FTP
    ''' using PARM1 to PARM8, and the server is told only when PARM8 is present. Resume Next means
    ''' errors do not stop the method.
    ''' </summary>
    Public Function processServerRequest(ByRef currResponse As XmlElement) As Boolean
        Dim currAttr As String
        Dim ftpMenuResponse As Boolean
        Dim ftpUserID As String
        Dim currPswd As String
        Dim newSiteInfo As String
        Dim newDirInfo As String
        Dim newFilename As String
        Dim ftpMenuTimeOut As Integer
        Dim tmpLong As String
        Dim menuFilter As String
        Dim reqID As String = String.Empty
        Dim ascii As ASCIIEncoding
        Dim svrRequest As String
        Dim isTransferSuccessful As Boolean = False
        Dim reqStream As System.IO.Stream = Nothing
        Dim apiReq As HttpWebRequest
        Dim tmpstr As String
        Dim tmpByteData As Byte()
        Dim tmpResponse As HttpWebResponse = Nothing
        Dim postSvrReq As String
        Dim sBridgeResult As String

        processServerRequest = False
        ascii = New ASCIIEncoding

        On Error Resume Next
        currAttr = currResponse.GetAttribute("SVRREQ")

        If Len(currAttr) > 0 Then
            Select Case CInt(Trim(currAttr))

                Case conSvrReqFTPMenuUpload
                    On Error Resume Next
                    If gloUsePostToSendMenu Then

                        menuFilter = currResponse.GetAttribute("PARM6")
                        newFilename = My.Application.Info.DirectoryPath & "\" & "posmenu.xml"

                        sBridgeResult = UsePOSBridge(PosBridgeMethod.ExtractMenu, Nothing, New ExtractMenuParameters With {.TargetFile = newFilename, .MenuFilter = menuFilter, .SubscriberId = gloSubscriberID, .LicenseeSiteId = gloLicenseeSiteID})
                        ' The extract result arrives as the text "True" or "False"; any other text
                        ' leaves isTransferSuccessful False and the post is skipped.
                        Boolean.TryParse(sBridgeResult, isTransferSuccessful)
                        If isTransferSuccessful Then

                            postSvrReq = newFilename
                            Dim inpFile As StreamReader
                            inpFile = System.IO.File.OpenText(postSvrReq)
                            If Not inpFile Is Nothing Then
                                svrRequest = inpFile.ReadToEnd
                                inpFile.Close()
                                inpFile = Nothing

                                tmpByteData = ascii.GetBytes(svrRequest)
                                ' The menu always goes to the secure service URL, even when a
                                ' clear request URL is set.
                                tmpstr = gloHTTPSecureServiceURL
                                ReportDebug(4, "Posting Menu to:" & tmpstr)
                                ReportDebug(4, "POST:" & svrRequest.Substring(0, 70) & "...")

                                apiReq = WebRequest.Create(tmpstr)
                                apiReq.Timeout = gloHTTPRequestTimeOut * 1000
                                apiReq.Method = "POST"
                                apiReq.ContentType = "application/xml; charset=utf-8"
                                reqStream = apiReq.GetRequestStream()
                                reqStream.Write(tmpByteData, 0, tmpByteData.Length)
                                reqStream.Close()
                                reqStream = Nothing

                                tmpResponse = apiReq.GetResponse
                                isTransferSuccessful = Not tmpResponse Is Nothing
                                ReportDebug(4, "Posted Response to:" & tmpstr)

                                ReportDebug(4, "HttpStatus: " & tmpResponse.StatusCode.ToString)
                                tmpResponse.Close()
                            Else
                                isTransferSuccessful = False
                            End If


                        End If

                        ' The server is told the outcome of the post whether or not it succeeded.
                        processServerRequest = sendFTPMenuResponse(isTransferSuccessful)
                    Else

                        ftpUserID = currResponse.GetAttribute("PARM1")
                        currPswd = currResponse.GetAttribute("PARM2")
                        newSiteInfo = currResponse.GetAttribute("PARM3")
                        newDirInfo = currResponse.GetAttribute("PARM4")
                        newFilename = currResponse.GetAttribute("PARM5")
                        menuFilter = currResponse.GetAttribute("PARM6")
                        tmpLong = currResponse.GetAttribute("PARM7")
                        reqID = currResponse.GetAttribute("PARM8")

                        ftpMenuTimeOut = CInt(tmpLong)
                        ftpMenuResponse = ftpMenu(ftpUserID, currPswd, newSiteInfo, newDirInfo, newFilename, ftpMenuTimeOut, menuFilter)
                        If Len(reqID) > 0 Then
                            processServerRequest = sendFTPMenuResponse(ftpMenuResponse)
                        End If
                    End If

                Case conSvrParamUpload
                Case conSvrParamUpdate

            End Select
        Else
            processServerRequest = True
        End If

    End Function

    ''' <summary>
    ''' Extracts the menu to ftpTargetfile, then uploads a file of the same name to the FTP site.
    ''' With no filter from the server, a FILTERTYPE of SUB builds "/SUBMENUFILTER " plus the
    ''' configured list, so "1,2" gives "/SUBMENUFILTER 1,2"; other types leave the filter empty.
    ''' Returns True only when the server answers with ClosingData or FileActionOK.
    ''' </summary>
    Public Function ftpMenu(ftpUserID As String, ftpPassword As String, ftpSite As String, ftpDir As String, ftpTargetfile As String, ftpTimeout As Integer, MenuFilter As String) As Boolean
        Dim ascii As ASCIIEncoding
        Dim ftpRequest As FtpWebRequest
        Dim ftpCredentials As NetworkCredential
        Dim ftpByteData As Byte() ' Binary information to be uploaded 


        Dim ftpFileInfo As UriBuilder = New UriBuilder 'Will store the target URL of the File
        Dim ftpStream As Stream = Nothing ' Stream object which will be used to write Binary data and send it to the server.
        Dim reader As StreamReader
        Dim fileStream As FileStream
        Dim ftpResponse As FtpWebResponse = Nothing
        Dim sBridgeInit As String
        Dim boolRes As Boolean

        ftpMenu = False
        ftpByteData = Nothing
        On Error GoTo FTPError


        ascii = New ASCIIEncoding


        ' get the menu
        Select Case MenuFilter
            Case "", Nothing
                Select Case gloFilterType
                    Case conFilterTypeCat
                    Case conFilterTypeSubMenu
                        MenuFilter = "/SUBMENUFILTER " & gloSubMenuFilter
                    Case conFilterTypeMenu

                End Select
        End Select

        sBridgeInit = UsePOSBridge(PosBridgeMethod.ExtractMenu, Nothing, New ExtractMenuParameters With {.TargetFile = ftpTargetfile, .MenuFilter = MenuFilter, .SubscriberId = gloSubscriberID, .LicenseeSiteId = gloLicenseeSiteID})
        ' The upload runs only when the bridge reports success as "True" and the file exists.
        If Not String.IsNullOrEmpty(sBridgeInit) AndAlso Boolean.TryParse(sBridgeInit, boolRes) AndAlso boolRes AndAlso File.Exists(ftpTargetfile) Then

            ' read in the file
            fileStream = File.OpenRead(ftpTargetfile)
            reader = New StreamReader(fileStream)

            ftpByteData = ascii.GetBytes(reader.ReadToEnd())

            reader.Close()
            reader = Nothing
            fileStream.Close()
            fileStream = Nothing

            ftpFileInfo.Scheme = Uri.UriSchemeFtp
            ftpFileInfo.Host = ftpSite

            If Len(ftpDir) > 0 Then
                ftpFileInfo.Path = ftpDir
            End If

            ' A "/" is added between the directory and the file name only when the path does not
            ' already end in one, so the two are never joined by a double slash.
            If ftpFileInfo.Path.EndsWith("/") Then
                ftpFileInfo.Path = ftpFileInfo.Path & ftpTargetfile
            Else
                ftpFileInfo.Path = ftpFileInfo.Path & "/" & ftpTargetfile
            End If

            ReportLog("FTP: Uploading Menu to:" & ftpSite & " FILE:" & ftpTargetfile)

            ' Create ftpRequest object - assign with the URI of the ftpServer + filename
            ftpRequest = WebRequest.Create(ftpFileInfo.Uri)

            ' Inidcate we are uploading a file.
            ftpRequest.Method = WebRequestMethods.Ftp.UploadFile

            ' Specify the login information.
            ftpCredentials = New NetworkCredential

            ' A user name and password sent by the server take precedence; empty ones fall back to
            ' FTPUSER and FTPPSW from the configuration.
            If Len(ftpUserID) > 0 Then
                ftpCredentials.UserName = ftpUserID
            Else
                ftpCredentials.UserName = gloIniFtpUserID
            End If

            If Len(ftpPassword) > 0 Then
                ftpCredentials.Password = ftpPassword
            Else
                ftpCredentials.Password = gloIniFtpPassword
            End If

            ftpRequest.Credentials = ftpCredentials
            ' Copy the contents of the file to the request stream.
            ftpStream = ftpRequest.GetRequestStream
            ftpStream.Write(ftpByteData, 0, ftpByteData.Length)

            ftpStream.Close()
            ftpStream = Nothing
            ftpResponse = ftpRequest.GetResponse

            If ftpResponse.StatusCode = FtpStatusCode.ClosingData OrElse ftpResponse.StatusCode = FtpStatusCode.FileActionOK Then
                ftpResponse.Close()
                ReportLog("FTP: Menu Upload Completed Successfully.")
                ftpMenu = True
            Else
                ' Any other status is logged with its code and description, and the method returns
                ' False.
                ReportLog("FTP: Menu Upload Failed: (" & ftpResponse.StatusCode.ToString & ") " & ftpResponse.StatusDescription)
                ftpResponse.Close()
            End If


        Else
            ftpMenu = False
        End If

        Exit Function
FTPError:
        ReportErr("ftpMenu:" & Err.Description)
        If Not fileStream Is Nothing Then fileStream.Close()
        If Not ftpStream Is Nothing Then ftpStream.Close()
        If Not ftpResponse Is Nothing Then ftpResponse.Close()

        ftpMenu = False
        Exit Function
    End Function
    ''' <summary>
    ''' Reports the menu upload outcome to the server with reqtype 01 and either UploadComplete=Y or
    ''' UploadFailed=Y. Returns True for an OK reply; the reply body is not read.
    ''' </summary>
    Public Function sendFTPMenuResponse(RequestSucceeded As Boolean) As Boolean
        Dim svrReqString As String
        Dim URLString As String
        Dim netRes As NetResource

        svrReqString = String.Empty
        Select Case gloURLRequestFormat
            Case conRequestFormatRIDSIVer1
                svrReqString = "?reqtype=01&siteid=" & gloLicenseeSiteID & "&reqfmt=01"
                If RequestSucceeded Then
                    svrReqString = svrReqString & "&UploadComplete=Y"
                Else
                    svrReqString = svrReqString & "&UploadFailed=Y"
                End If

            Case Else
                'Do Nothing
        End Select

        If Len(gloHTTPClearRequestURL) > 0 Then
            URLString = gloHTTPClearRequestURL & svrReqString & "&subscr=" & CStr(gloSubscriberID)
        Else
            URLString = gloHTTPSecureServiceURL & svrReqString & "&subscr=" & CStr(gloSubscriberID)
        End If

        On Error GoTo HttpError
        ReportDebug(3, "Send FTP Response...")
        ReportDebug(4, "Sending Request:" & URLString)
        netRes = GetNetResource(URLString)
        If IsNothing(netRes) Then
            Return False
        ElseIf netRes.StatusCode <> HttpStatusCode.OK Then
            ReportErr("INTERNET ERROR; STATUS=" & netRes.StatusCode.ToString & " DESCRIPTION=" & netRes.StatusDescription)
            Return False
        End If
        Return True
HttpError:
            ReportErr("sendFTPMenuResponse:" & Err.Description)
            ReportDebug(3, "URL:" & URLString)
            Exit Function

    End Function

    ''' <summary>
    ''' Saves the server's update document as LTTUpdate.Xml in the program folder and starts the
    ''' updater with this program's file name. If the updater starts, Shell returns its process id
    ''' and this process ends; otherwise the failure is logged and False is returned.
    ''' </summary>
    Public Function updateProgramCodes(licenseResponse As XmlDocument) As Boolean
        Dim shellCode As Integer
        Dim shellString As String

        On Error GoTo XMLError

        licenseResponse.Save(My.Application.Info.DirectoryPath & "\" & "LTTUpdate.Xml")

        shellString = My.Application.Info.DirectoryPath & "\" & conUpdaterPgm & " " & My.Application.Info.AssemblyName & ".exe"
        shellCode = Shell(shellString, vbNormalFocus)
        If shellCode > 0 Then
            End
        Else
            ReportErr("REQUEST TO UPDATE PROGRAM FAILED!")
        End If

        updateProgramCodes = False
        Exit Function

XMLError:
        ReportErr("updateProgramCodes:" & Err.Description)
        updateProgramCodes = False
        Exit Function
    End Function
    ''' <summary>
    ''' Performs a GET and returns the status, description and body as a NetResource, or Nothing
    ''' after logging any error. GetResponse raises a WebException for error statuses such as 404 or
    ''' 500, so those also come back as Nothing, and callers' StatusCode checks only see the
    ''' statuses that get through.
    ''' </summary>
    Public Function GetNetResource(ByVal uri As String) As NetResource
        Dim tmpStream As System.IO.Stream = Nothing
        Dim tmpSvrResponse As System.IO.StreamReader = Nothing
        Dim contents As String

        Dim webReq As WebRequest
        Dim webRes As HttpWebResponse = Nothing
        Dim netRes As NetResource = Nothing
        Try
            ' SecurityProtocol and Expect100Continue are process-wide ServicePointManager
            ' settings, so they also apply to later web requests in this process.
            If uri.StartsWith("https", StringComparison.InvariantCultureIgnoreCase) Then
                ' force TLS 1.2 for secure connections
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
                ServicePointManager.Expect100Continue = True
            End If

            'Create the Request.
            webReq = WebRequest.Create(uri)
            ' The timeout is in milliseconds, so the 60-second default becomes 60000.
            webReq.Timeout = gloHTTPRequestTimeOut * 1000
            webRes = CType(webReq.GetResponse(), HttpWebResponse)


            tmpStream = webRes.GetResponseStream()
            tmpSvrResponse = New System.IO.StreamReader(tmpStream)
            contents = tmpSvrResponse.ReadToEnd()

            netRes = New NetResource(webRes.StatusCode, webRes.StatusDescription, contents)
        Catch e As WebException
            ReportErr(e.Message)
        Catch ex As Exception
            ReportErr(String.Format("GetNetResource({0}); EX: {1}", uri, ex))
        Finally
            If Not IsNothing(tmpSvrResponse) Then
                tmpSvrResponse.Close()
            End If

            If Not IsNothing(tmpStream) Then
                tmpStream.Close()
            End If

            If Not IsNothing(webRes) Then
                webRes.Close()
            End If
        End Try
        Return netRes
    End Function

    ''' <summary>
    ''' Returns a copy of the document with each ADDTENDER CARDID masked, for debug logging, and
    ''' leaves the original document unchanged. A value longer than five characters keeps its last
    ''' five, so "1234567890" becomes "*****67890"; a shorter one becomes "*****".
    ''' </summary>
    Private Function StripPaymentCardNumber(xdocReq As XmlDocument) As String
        Dim xdoc As New XmlDocument

        xdoc.LoadXml(xdocReq.OuterXml)

        Dim xnodes = xdoc.SelectNodes("//ADDTENDER/@CARDID")

        For Each cardIdAttr As XmlAttribute In xnodes
            Dim cardId = cardIdAttr.Value
            If cardId.Length > 5 Then
                cardIdAttr.Value = "*****" & cardId.Substring(cardId.Length - 5)
            Else
                cardIdAttr.Value = "*****"
            End If
        Next

        Return xdoc.OuterXml

    End Function
    ''' <summary>
    ''' Sends the print request XML to the bridge and returns its reply, or Nothing when the bridge
    ''' call fails.
    ''' </summary>
    Public Function processPOSPrintRequest(thisRequest As String) As String
        processPOSPrintRequest = String.Empty
        On Error GoTo HttpError

        ReportLog("Processing Print Requests.")
        Return UsePOSBridge(PosBridgeMethod.SubmitPrintJobs, thisRequest)

        Exit Function

HttpError:
        ReportErr("processPOSPrintRequest(" & thisRequest & "):" & Err.Description & "#" & Hex(Err.Number))

        Exit Function


    End Function
    ''' <summary>
    ''' Sends one ADDCHECK to the bridge and returns the bridge's XML reply; on an exception it
    ''' returns an empty string.
    ''' </summary>
    Public Function ProcessPosAddCheckRequest(orderId As String, orderMode As String, thisRequest As String) As String
        Try
            ReportLog("Processing Order: " & orderId & " Order Mode: " & orderMode)
            Return UsePOSBridge(PosBridgeMethod.SubmitOrders, thisRequest)
        Catch ex As Exception
            ReportErr(String.Format("processPOSAddCheckRequest({0},{1},{2}): {3} #{4}", orderId, orderMode, thisRequest, Err.Description, Hex(Err.Number)))
        End Try

        Return String.Empty
    End Function

    ''' <summary>
    ''' The bridge operations UsePOSBridge can dispatch; every result comes back as text.
    ''' </summary>
    Private Enum PosBridgeMethod
        SubmitOrders
        SubmitPrintJobs
        IsTerminalReady
        GetSiteProperties
        ExtractMenu
        Initialize
    End Enum

    ''' <summary>
    ''' Inputs for an ExtractMenu call: the file the menu is written to, the filter text, and the
    ''' subscriber and site identifiers.
    ''' </summary>
    Private Class ExtractMenuParameters
        Property TargetFile As String
        Property MenuFilter As String
        Property SubscriberId As Integer
        Property LicenseeSiteId As String
    End Class

    ''' <summary>
    ''' Only a reply of "True" or "False" from the bridge counts; Nothing or any other text gives
    ''' False.
    ''' </summary>
    Public Function POSTerminalIsReady() As Boolean
        Dim IsReady As Boolean
        Dim strResponse As String

        Try
            strResponse = UsePOSBridge(PosBridgeMethod.IsTerminalReady)

            If Boolean.TryParse(strResponse, IsReady) Then
                Return IsReady
            End If

        Catch ex As Exception
            ReportEx(ex)
        End Try

        Return False

    End Function
    ''' <summary>
    ''' These IReport methods are the logging sink the form passes as Me to every bridge provider
    ''' call; each writes to the local log at a fixed level.
    ''' </summary>
    Public Sub ReportLog(msg As String, Optional eventlog As Boolean = False) Implements Log4Net.IReport.ReportLog
        Log.Debug(msg)
    End Sub

    ''' <summary>
    ''' Maps the numeric legacy debug level to a log level through LocalLogger.
    ''' </summary>
    Public Sub ReportDebug(level As Short, msg As String, Optional eventlog As Boolean = False) Implements Log4Net.IReport.ReportDebug
        DorroVia.Common.InfrastructureServices.Log4Net.LocalLogger.LogBasedOnLegacyLevel(Log, level, msg)
    End Sub

    Public Sub ReportErr(msg As String, Optional eventlog As Boolean = False) Implements Log4Net.IReport.ReportErr
        Log.Error(msg)
    End Sub

    Public Sub ReportEx(ex As Exception) Implements Log4Net.IReport.ReportEx
        Log.Fatal(ex)
    End Sub

    Public Sub ReportOptional(data As String, Optional writeToDebug As Boolean = False) Implements Log4Net.IReport.ReportOptional
        Log.Info(data)
    End Sub

    ''' <summary>
    ''' Double-clicking the tray icon hides the form or restores it. Because minimizing also hides
    ''' the form, a minimized form is reachable only from the tray.
    ''' </summary>
    Private Sub NotifyIcon1_DoubleClick(sender As System.Object, e As System.EventArgs) Handles NotifyIcon1.DoubleClick

        If Me.Visible Then
            Me.Visible = False
        Else
            Me.Visible = True
            Me.WindowState = FormWindowState.Normal
        End If
    End Sub

    Private Sub MainForm_SizeChanged(sender As System.Object, e As System.EventArgs) Handles MyBase.SizeChanged
        If Me.WindowState = FormWindowState.Minimized Then
            Me.Visible = False
        End If

    End Sub


    ''' <summary>
    ''' Handles a request from the in-store listener; empty or non-XML content gives a failure
    ''' response. Content containing "pullorder" in any case is a pull order, which is fetched and
    ''' placed by PlacePulledOrder. Anything else goes through ProcessFileBasedRequest and is
    ''' wrapped by CreateProperServiceResponse. The work runs on a new STA thread and Join waits for
    ''' it, so ServiceResponse is complete when it is read below.
    ''' </summary>
    Private Function m_inStoreServicesFulfillment_FulfillRequest(serviceRequest As IServiceRequest) As IServiceResponse Handles m_inStoreServicesFulfillment.FulfillRequest
        Try
            ' convert request contents into an XML document
            If String.IsNullOrEmpty(serviceRequest.RequestContents) Then
                Return New ServiceResponse With {.FailReason = "Request Is Empty"}
            End If
            Dim requestDocument As XmlDocument = New XmlDocument
            requestDocument.LoadXml(serviceRequest.RequestContents)

            ' start with nothing
            ServiceResponse = Nothing

            Dim t As Thread
            If serviceRequest.RequestContents.ToLower().Contains("PULLORDER".ToLower()) Then
                ' form up the specifics based on the request and send it pull order processing
                Dim patronOrderId As String

                ' The XPath is relative to the document, so it finds PULLORDER only as the root
                ' element; otherwise a new GUID becomes the order id.
                Dim pullOrderElement As XmlElement = TryCast(requestDocument.SelectSingleNode("PULLORDER"), XmlElement)
                If Not pullOrderElement Is Nothing Then
                    patronOrderId = pullOrderElement.InnerText
                Else
                    ' this shouldn't happen, but we never say die...
                    patronOrderId = Guid.NewGuid().ToString()
                End If

                ReportDebug(80, String.Format("Store Integration Event Arrived: Pull Order; PatronOrderId={0}", patronOrderId))
                ' On the worker thread, ProcessFileBasedRequest finds PULLORDER and calls
                ' PullSpecifiedOrder, and the fetched text is passed to PlacePulledOrder.
                t = New Thread(Sub() PlacePulledOrder(patronOrderId, ProcessFileBasedRequest(requestDocument, True)))
            Else
                ' background thread
                ReportDebug(35, "Request arrived at XmlPollingClient")
                t = New Thread(Sub() CreateProperServiceResponse(ProcessFileBasedRequest(requestDocument, True)))
            End If


            ReportDebug(100, "Before STA Request")
            ' The apartment state must be set before Start.
            t.SetApartmentState(ApartmentState.STA)
            t.Start()
            t.Join()

            If ServiceResponse Is Nothing Then
                Return New ServiceResponse With {.FailReason = "Request Failed For Unknown Reason"}
            Else
                If Not String.IsNullOrEmpty(ServiceResponse.FailReason) Then
                    ReportErr(String.Format("After STA Request; Fail Reason = {0}", ServiceResponse.FailReason))
                ElseIf String.IsNullOrEmpty(ServiceResponse.ReplyContents) Then
                    ReportErr("After STA Request; Both ReplyContents and FailReason Are Null or Empty")
                ElseIf ServiceResponse.ReplyContents.Length <= 100 Then
                    ReportDebug(100, String.Format("After STA Request; ReplyContents={0}", ServiceResponse.ReplyContents))
                Else
                    ' Only the first 100 characters of a long reply are logged.
                    ReportDebug(100, String.Format("After STA Request; ReplyContents={0}", ServiceResponse.ReplyContents.Substring(0, 100)))
                End If
            End If

            Return ServiceResponse

        Catch tmpEx As Exception
            ReportEx(tmpEx)

            Return New ServiceResponse With {.FailReason = String.Format("Unexpected Exception Caught: {0}", tmpEx.Message)}
        End Try
    End Function

    ''' <summary>
    ''' Wraps the dispatcher's text as the reply. An empty text gives "Response Is Empty" only when
    ''' no earlier step, such as PullSpecifiedOrder, has already set ServiceResponse.
    ''' </summary>
    Private Sub CreateProperServiceResponse(fileBasedResponse As String)
        If ServiceResponse Is Nothing AndAlso String.IsNullOrEmpty(fileBasedResponse) Then
            ' bad (no problem, but empty says "no") response

            ServiceResponse = New ServiceResponse With {.FailReason = "Response Is Empty"}
        Else
            ' place the file-based response inside the Service response object

            ServiceResponse = New ServiceResponse With {.ReplyContents = fileBasedResponse}

        End If
    End Sub
    ''' <summary>
    ''' Places an order fetched by PullSpecifiedOrder. If the order holds checks, matched by
    ''' XmlTags.AbsoluteChecksQuery, they go through ProcessFileBasedRequest, which fills
    ''' gloPOSResponse. That response is written to the publishing folder when one is configured and
    ''' exists, posted to the server, and returned as the reply. Otherwise the text of an ERROR
    ''' element, or "No Checks Supplied To Order", becomes the fail reason.
    ''' </summary>
    Private Sub PlacePulledOrder(patronOrderId As String, pulledOrderContents As String)
        ReportDebug(100, String.Format("PlacePulledOrder(PatronOrderId={0},PulledOrderContents={1}", patronOrderId, pulledOrderContents))

        If ServiceResponse Is Nothing AndAlso String.IsNullOrEmpty(pulledOrderContents) Then
            ' bad (no problem, but empty says "no") response

            ServiceResponse = New ServiceResponse With {.FailReason = "Pulled Order Contents Are Empty"}
        Else
            Try
                ' convert pulled order string into an XML doc
                Dim pulledOrderXml As New XmlDocument
                pulledOrderXml.LoadXml(pulledOrderContents)

                If pulledOrderXml.SelectNodes(XmlTags.AbsoluteChecksQuery).Count > 0 Then
                    ' process order (returns POS response)
                    ReportDebug(100, "Order Detected - Placing Into Aloha ...")
                    ProcessFileBasedRequest(pulledOrderXml, False)

                    If Not gloPOSResponse Is Nothing AndAlso Not String.IsNullOrEmpty(gloExternalPublishingDirectory) AndAlso Directory.Exists(gloExternalPublishingDirectory) Then
                        Dim responseContents = gloPOSResponse.OuterXml
                        ' The root ends in exactly one separator, so the prefix test below accepts
                        ' only files inside the folder. An id such as "\..\..\x" gives
                        ' Order\..\..\x.xml, which resolves above the folder and is refused.
                        Dim publishingRoot = Path.GetFullPath(gloExternalPublishingDirectory).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
                        Dim externalPublishingFilePath = Path.GetFullPath(Path.Combine(publishingRoot, String.Format("Order{0}.xml", patronOrderId)))

                        If externalPublishingFilePath.StartsWith(publishingRoot, StringComparison.OrdinalIgnoreCase) Then
                            ReportDebug(80, "Writing Aloha Bridge Response To External Publishing Path")
                            System.IO.File.WriteAllText(externalPublishingFilePath, responseContents)
                        Else
                            ReportErr(String.Format("PlacePulledOrder: Publishing Path Outside Publishing Directory; PatronOrderId={0}", patronOrderId))
                        End If
                    End If

                    ' The POS response is posted to the server even when the publishing step was
                    ' skipped.
                    ReportDebug(80, "Posting Aloha Bridge Response To Data Center")
                    postXMLResponse(gloPOSResponse)

                    ServiceResponse = New ServiceResponse With {.ReplyContents = gloPOSResponse.OuterXml}
                    ReportDebug(100, String.Format("PlacePulledOrder;Returning {0}", gloPOSResponse.OuterXml))
                Else
                    ' maybe a more extraneous error
                    Dim errorXml = TryCast(pulledOrderXml.SelectSingleNode("//ERROR"), XmlElement)
                    If Not errorXml Is Nothing Then
                        ServiceResponse = New ServiceResponse With {.FailReason = errorXml.InnerText}
                        ReportErr(errorXml.InnerText)
                    Else
                        ServiceResponse = New ServiceResponse With {.FailReason = "No Checks Supplied To Order"}
                        ReportErr("PlacePulledOrder: No Checks To Place")
                    End If
                End If
            Catch tmpEx As Exception
                ReportEx(tmpEx)

                ServiceResponse = New ServiceResponse With {.FailReason = tmpEx.Message}

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Fetches one order from the server with reqtype 05 and the given order id, and returns its
    ''' body. On a failed request or a non-OK status it also sets ServiceResponse's fail reason for
    ''' the in-store handler and returns Nothing; an empty body also returns Nothing.
    ''' </summary>
    Public Function PullSpecifiedOrder(patronOrderId As String) As String
        Dim svrReqString As String = String.Empty
        Dim URLString As String
        Dim netRes As NetResource

        svrReqString = "?reqtype=05&siteid=" & gloLicenseeSiteID & "&reqfmt=01&subscr=" & CStr(gloSubscriberID) & "&orderid=" & patronOrderId

        If Len(gloHTTPClearRequestURL) > 0 Then
            URLString = gloHTTPClearRequestURL & svrReqString
        Else
            URLString = gloHTTPSecureServiceURL & svrReqString
        End If


        On Error GoTo HttpError
        ReportDebug(3, "Pulling Specified Order ...")
        ReportDebug(4, "Sending Request:" & URLString)
        netRes = GetNetResource(URLString)
        If IsNothing(netRes) Then
            Dim errMsg = String.Format("PullSpecifiedOrder({0}) Returned Nothing", patronOrderId)

            ServiceResponse = New ServiceResponse With {.FailReason = errMsg}
            ReportErr(errMsg)

            Return Nothing
        ElseIf netRes.StatusCode <> HttpStatusCode.OK Then
            Dim errMsg = String.Format("INTERNET ERROR: {0}", netRes.StatusDescription)

            ServiceResponse = New ServiceResponse With {.FailReason = errMsg}
            ReportErr(errMsg)

            Return Nothing
        ElseIf netRes.Resource.Length > 0 Then
            ReportDebug(100, String.Format("PullSpecifiedOrder;Returning {0}", netRes.Resource))
            Return netRes.Resource
        Else
            ReportErr("NO RESPONSE FROM SERVER - INTERNET DOWN?")
            Return Nothing
        End If

        Exit Function
HttpError:
        ReportErr("PullSpecifiedOrder(2):" & Err.Description)
        ReportDebug(3, "URL:" & URLString)
        Return Nothing
    End Function

    ''' <summary>
    ''' Each helper below builds a small document with a POSRESPONSE root holding one request
    ''' element and sends it through the bridge's SubmitOrders. It returns the bridge's reply, or an
    ''' empty string on an exception. This one copies TABLENUMBER from the request.
    ''' </summary>
    Private Function GetOpenChecksOnTable(request As XmlElement) As String
        Try
            Dim tableNumber As String

            Dim requestDoc As New XmlDocument
            Dim iotRequestRoot As XmlElement = requestDoc.CreateElement("POSRESPONSE")
            requestDoc.AppendChild(iotRequestRoot)

            Dim iotRequest As XmlElement = requestDoc.CreateElement("GETOPENCHECKSONTABLE")
            iotRequestRoot.AppendChild(iotRequest)

            tableNumber = request.GetAttribute("TABLENUMBER")
            iotRequest.SetAttribute("TABLENUMBER", tableNumber)

            Log.Info("XmlPollingClient: Dispatching GetOpenCheckOnTable Request to POSBridge")
            Return UsePOSBridge(PosBridgeMethod.SubmitOrders, requestDoc.OuterXml)

        Catch ex As Exception
            ReportEx(ex)
        End Try

        Return String.Empty
    End Function

    Private Function GetClosedChecks(request As XmlElement) As String
        Try
            Dim requestDoc As New XmlDocument
            Dim clcRequestRoot As XmlElement = requestDoc.CreateElement("POSRESPONSE")
            requestDoc.AppendChild(clcRequestRoot)

            Dim clcRequest As XmlElement = requestDoc.CreateElement("GETCLOSEDCHECKS")
            clcRequestRoot.AppendChild(clcRequest)

            Log.Info("XmlPollingClient: Dispatching GetClosedChecks Request to POSBridge")
            Return UsePOSBridge(PosBridgeMethod.SubmitOrders, requestDoc.OuterXml)

        Catch ex As Exception
            ReportEx(ex)
        End Try

        Return String.Empty
    End Function

    Private Function ForceLogout() As String
        Try
            Dim requestDoc As New XmlDocument
            Dim clcRequestRoot As XmlElement = requestDoc.CreateElement("POSRESPONSE")
            requestDoc.AppendChild(clcRequestRoot)

            Dim clcRequest As XmlElement = requestDoc.CreateElement("FORCELOGOUT")
            clcRequestRoot.AppendChild(clcRequest)

            Log.Info("XmlPollingClient: Dispatching ForceLogOut Request to POSBridge")
            Return UsePOSBridge(PosBridgeMethod.SubmitOrders, requestDoc.OuterXml)

        Catch ex As Exception
            ReportEx(ex)
        End Try

        Return String.Empty
    End Function

    Private Function SplitCheck(request As XmlElement) As String
        Try
            Dim requestDoc As New XmlDocument
            Dim clcRequestRoot As XmlElement = requestDoc.CreateElement("POSRESPONSE")
            requestDoc.AppendChild(clcRequestRoot)
            ' The whole SPLITCHECK element, with its attributes and children, is copied under the
            ' root.
            clcRequestRoot.InnerXml = request.OuterXml

            Log.Info("XmlPollingClient: Dispatching SplitCheck Request to POSBridge")
            Return UsePOSBridge(PosBridgeMethod.SubmitOrders, requestDoc.OuterXml)

        Catch ex As Exception
            ReportEx(ex)
        End Try

        Return String.Empty
    End Function

    Private Function GetActiveEmployees() As String
        Try
            Dim requestDoc As New XmlDocument
            Dim clcRequestRoot As XmlElement = requestDoc.CreateElement("POSRESPONSE")
            requestDoc.AppendChild(clcRequestRoot)

            Dim clcRequest As XmlElement = requestDoc.CreateElement("GETACTIVEEMPLOYEES")
            clcRequestRoot.AppendChild(clcRequest)

            Log.Info("XmlPollingClient: Dispatching GetActiveEmployees Request to POSBridge")
            Return UsePOSBridge(PosBridgeMethod.SubmitOrders, requestDoc.OuterXml)

        Catch ex As Exception
            ReportEx(ex)
        End Try

        Return String.Empty
    End Function

    Private Function GetTables() As String
        Try
            Dim requestDoc As New XmlDocument
            Dim clcRequestRoot As XmlElement = requestDoc.CreateElement("POSRESPONSE")
            requestDoc.AppendChild(clcRequestRoot)

            Dim clcRequest As XmlElement = requestDoc.CreateElement("GETTABLES") 'Gets ALL table information 
            clcRequestRoot.AppendChild(clcRequest)

            Log.Info("XmlPollingClient: Dispatching GetTables Request to POSBridge")
            Return UsePOSBridge(PosBridgeMethod.SubmitOrders, requestDoc.OuterXml)

        Catch ex As Exception
            ReportEx(ex)
        End Try

        Return String.Empty
    End Function

    ''' <summary>
    ''' All GETCHECKDETAILS elements of the request are merged into one bridge call, with one
    ''' element per INTCHECKID.
    ''' </summary>
    Private Function GetCheckDetails(requests As XmlNodeList) As String
        Try
            Dim requestDoc As New XmlDocument
            Dim checkDetailRequestRoot As XmlElement = requestDoc.CreateElement("POSRESPONSE")
            requestDoc.AppendChild(checkDetailRequestRoot)

            'Multiple GetDetails Requestes can be merge in one request
            For Each req As XmlElement In requests
                Dim checkDetailRequest As XmlElement = requestDoc.CreateElement("GETCHECKDETAILS")
                checkDetailRequestRoot.AppendChild(checkDetailRequest)

                Dim InternalCheckID = req.GetAttribute("INTCHECKID")
                checkDetailRequest.SetAttribute("INTCHECKID", InternalCheckID)
            Next

            Log.Info("XmlPollingClient: Dispatching GetCheckDetails Request to POSBridge")
            Return UsePOSBridge(PosBridgeMethod.SubmitOrders, requestDoc.OuterXml)

        Catch ex As Exception
            ReportEx(ex)
        End Try

        Return String.Empty
    End Function

End Class
