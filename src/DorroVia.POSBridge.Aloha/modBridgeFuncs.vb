' Shared helpers for the bridge. prepareForRequest builds a fresh POSRESPONSE document with LOGS,
' DEBUGS and ERRORS children. reportErr, reportDebug and reportLog each write a line through
' Logger and append an entry to one of those children, so prepareForRequest must run before any of
' them and again for each new response. pgmInit validates settings, calls prepareForRequest and
' fills module globals that the rest of the bridge reads. initIberFuncsInterface and
' resetIberFuncsInterface create and drop the POS COM objects, and getExternalCheckID uses
' ShiftRight08 to turn an internal check ID into its external number.
Imports System.Xml
Imports System.IO

Module modBridgeFuncs
    ''' <summary>
    ''' Only WriteMessage uses this logger, so all three report subs log at Info level whatever
    ''' their kind.
    ''' </summary>
    Private ReadOnly Logger As SyreRio.Common.Log4Net.ILog =
     DorroVia.Common.InfrastructureServices.Log4Net.LocalLogger.Get(Nothing)

    ''' <summary>
    ''' Returns the first message whose trimmed, uppercased inner text equals one of the half
    ''' constants. It returns an empty string when the list is empty or nothing matches, so a match
    ''' needs the constant to equal the uppercased text exactly.
    ''' </summary>
    Function whichHalf(kitchenMsgs As XmlNodeList) As String
        Dim msgText As String

        For Each msgRow As XmlNode In kitchenMsgs
            msgText = Trim(UCase(msgRow.InnerText))
            If msgText = conLeftHalfString Then
                Return conLeftHalfString
            End If
            If msgText = conRightHalfString Then
                Return conRightHalfString
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Same search as whichHalf, but it compares the CHITTEXT attribute of each node. Each node is
    ''' cast to XmlElement first, and a missing attribute gives an empty string that matches neither
    ''' constant.
    ''' </summary>
    Function whichHalfChitText(kitchenMsgs As XmlNodeList) As String
        Dim msgElem As XmlElement
        Dim msgNode As XmlNode
        Dim msgText As String

        For Each msgNode In kitchenMsgs
            msgElem = msgNode
            msgText = Trim(UCase(msgElem.GetAttribute("CHITTEXT")))
            If msgText = conLeftHalfString Then
                Return conLeftHalfString
            End If
            If msgText = conRightHalfString Then
                Return conRightHalfString
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Replaces the whole response document, so entries added to the previous one are no longer
    ''' reachable through the globals afterwards.
    ''' </summary>
    Function prepareForRequest() As Boolean
        gloPOSResponse = New XmlDocument
        gloPOSResponseElem = gloPOSResponse.CreateElement("POSRESPONSE")
        gloErrorsElem = gloPOSResponse.CreateElement("ERRORS")
        gloLogsElem = gloPOSResponse.CreateElement("LOGS")
        gloDebugsElem = gloPOSResponse.CreateElement("DEBUGS")
        'Main response document to agent
        gloPOSResponse.AppendChild(gloPOSResponseElem) 'add main response element to the doc
        gloPOSResponseElem.AppendChild(gloLogsElem) 'Do this first to avoid disruption of XML import because of debugs from COM imbedded (Pyxel unit test)
        gloPOSResponseElem.AppendChild(gloDebugsElem)
        gloPOSResponseElem.AppendChild(gloErrorsElem) 'Errors come last, shows up fine in Agent Order Done order report. Actually use to output all data we can
        'send to user imediately
        gloErrorsElem.SetAttribute("COUNT", 0)
        ' The counters start at "0" because each report sub reads COUNT back as an Integer.
        ' Without this, GetAttribute returns an empty string and the conversion throws.
        gloDebugsElem.SetAttribute("COUNT", 0)
        gloLogsElem.SetAttribute("COUNT", 0)
    End Function

    ''' <summary>
    ''' initStep records how far creation got. A report of STEP:1 means the first CreateObject
    ''' failed, and STEP:2 means one of the last two failed. Objects created before the failure stay
    ''' assigned when False is returned.
    ''' </summary>
    Public Function initIberFuncsInterface(feedback As DorroVia.Common.InfrastructureServices.Log4Net.IReport) As Boolean
        Dim initStep = 1
        gloAlohaCmdNew = Nothing 'Legacy, set to nothing to let garbage collection clean it up 8/14/07
        feedback.ReportDebug(35, "INITIALIZING ALOHA INTERFACE.", False)
        Try
            ' Late-bound creation by ProgID, so it succeeds only when that COM server is
            ' registered and can be started on this machine.
            gloAlohaCmd = CreateObject("AlohaFOH.IberFuncs")
            initStep = 2
            gloAlohaPrintCmd = CreateObject("AlohaFOH.IberPrinter")
            alohaDepot = CreateObject("AlohaFOH.IberDepot")
        Catch ex As Exception
            feedback.ReportErr("FATAL ERROR - Cannot Initialize Aloha COM Interface:" & Err.Description & "#" & Err.Number.ToString & "; STEP:" & initStep.ToString & " IS ALOHA TERMINAL RUNNING?", False)
            Return False
        End Try
        feedback.ReportDebug(35, "ALOHA INTERFACE INIT COMPLETED.", False)
        Return True
    End Function

    ''' <summary>
    ''' Only clears the three references and always returns True. A later initIberFuncsInterface
    ''' call is needed before the objects can be used again.
    ''' </summary>
    Public Function resetIberFuncsInterface() As Boolean
        gloAlohaCmd = Nothing
        alohaDepot = Nothing
        gloAlohaPrintCmd = Nothing
        Return True
    End Function

    Public Sub WriteMessage(msg As String)
        Logger.Info(msg)
    End Sub

    ''' <summary>
    ''' Logs "E#&lt;num&gt;, &lt;msg&gt;", then adds an ERROR element whose ERRNUM is hexadecimal.
    ''' For example, errNum 255 is stored as "FF".
    ''' </summary>
    Public Sub reportErr(ByRef errNum As Integer, ByRef errMsg As String)
        Dim errElem As XmlElement
        Dim errCount As Integer

        'Send the data to the log file as well as to the user
        WriteMessage(String.Format("E#{0}, {1}", errNum, errMsg))

        errElem = gloPOSResponse.CreateElement("ERROR")
        errElem.SetAttribute("ERRNUM", Hex(errNum)) 'Error Num, shows up in agent done logs, but as "REPORTED IN NEW ERROR LOG FILE" 
        errElem.SetAttribute("TEXT", System.DateTime.Now.ToString("MM/dd HH:mm:ss") & " " & errMsg) 'this is where the action is, readable text shows up with red font

        'add the error to the parent errors element
        gloErrorsElem.AppendChild(errElem)
        ' Parses the current count and writes it back plus one. For example, "2" becomes "3".
        errCount = gloErrorsElem.GetAttribute("COUNT")
        gloErrorsElem.SetAttribute("COUNT", errCount + 1)
    End Sub

    ''' <summary>
    ''' Messages above gloDebugLevel are dropped from both the log and the response. With the
    ''' pgmInit default of 25, a level-35 message is skipped and a level-10 one is kept.
    ''' </summary>
    Public Sub reportDebug(ByRef debugLevel As Integer, ByRef debugMsg As String)
        Dim debugElem As XmlElement
        Dim debugCount As Integer

        If debugLevel > gloDebugLevel Then
            Exit Sub 'no debugging at this level
        End If

        'Send the data to the log file as well as to the UE.
        WriteMessage(String.Format("D#{0}, {1}", debugLevel, debugMsg))

        debugElem = gloPOSResponse.CreateElement("DEBUG")
        ' TEXT holds month/day and time, then "D" plus the level, a colon and the message.
        debugElem.SetAttribute("TEXT", System.DateTime.Now.ToString("MM/dd HH:mm:ss") & " D" & debugLevel & ": " & debugMsg)
        'add the debug to the parent debugs element
        gloDebugsElem.AppendChild(debugElem)
        debugCount = gloDebugsElem.GetAttribute("COUNT")
        gloDebugsElem.SetAttribute("COUNT", debugCount + 1)
    End Sub

    ''' <summary>
    ''' Unlike reportDebug, nothing filters these, so each call logs a line and adds one LOG entry.
    ''' </summary>
    Public Sub reportLog(ByRef logMsg As String)
        Dim logElem As XmlElement
        Dim logCount As Integer

        'Send the data to the log file as well as to the user
        WriteMessage(String.Format("L: {0}", logMsg))

        logElem = gloPOSResponse.CreateElement("LOG")
        logElem.SetAttribute("TEXT", System.DateTime.Now.ToString("MM/dd HH:mm:ss") & " " & logMsg)
        'add the log to the parent logs element
        gloLogsElem.AppendChild(logElem)
        logCount = gloLogsElem.GetAttribute("COUNT")
        gloLogsElem.SetAttribute("COUNT", logCount + 1)
    End Sub

    ''' <summary>
    ''' Keeps the bits from 20 upward as a leading decimal part and the low 16 bits as the rest, and
    ''' drops bits 16 to 19. For example, &amp;H300005 (3145733) gives ShiftRight08 = 3, then 3 *
    ''' 10000 + 5 = 30005.
    ''' </summary>
    Public Function getExternalCheckID(ByRef intCheckID As Integer) As Integer
        Dim ExtCheckID As Integer 'external checkID
        Dim intBigDigit As Integer = ShiftRight08(intCheckID, 20)

        ExtCheckID = intBigDigit * 10000
        ExtCheckID = ExtCheckID + (intCheckID And 65535) '= &HFFFF
        getExternalCheckID = ExtCheckID

    End Function

    ''' <summary>
    ''' Stops early with False when the settings fail to validate. Everything after that reads
    ''' settings into module globals, and then True is returned.
    ''' </summary>
    Public Function pgmInit(feedback As DorroVia.Common.InfrastructureServices.Log4Net.IReport) As Boolean
        ' When validation fails, this returns before prepareForRequest runs and before any global
        ' is set, so earlier values remain.
        Dim settings = DorroVia.POSLink.SecureConfiguration.AppSettings.AuthorizedInternalOpen()
        If Not settings.IsValid Then
            feedback.ReportErr($"Configuration Failed To Load; Message: {settings.LastErrorMessage}", False)
            Return False
        End If
        Dim tempInt As Integer
        Dim tempStr As String
        Dim tempStr2 As String
        ' The response document has to exist before CIntSafe or GetAlohaIniValue might report
        ' through it.
        prepareForRequest()
        gloDebugLevel = settings.GetInt32("GENERAL", "DEBUGLEVEL", 25)
        'Basic login
        Dim comEmpId = settings.GetValue("ALOHAINT", "COMEMPID")
        Dim alohaLoginForEmp As clsAlohaLogin
        ' Logins are cached by the COMEMPID text. A repeat call with the same ID reuses the cached
        ' object and does not re-read COMEMPJC or COMEMPPW, so changes to those take effect only
        ' under a new key.
        If gloAlohaLoginDictionary.ContainsKey(comEmpId) Then
            alohaLoginForEmp = gloAlohaLoginDictionary(comEmpId)
        Else
            alohaLoginForEmp = New clsAlohaLogin

            alohaLoginForEmp.COMEmployeeID = CIntSafe(comEmpId, feedback, "pgmInit-COMEmployeeID")
            alohaLoginForEmp.COMEmployeeJobCode = CIntSafe(settings.GetValue("ALOHAINT", "COMEMPJC"), feedback, "pgmInit-COMEmployeeJobCode")
            alohaLoginForEmp.COMEmployeeLoginPassword = Trim(settings.GetValue("ALOHAINT", "COMEMPPW"))
            gloAlohaLoginDictionary.Add(comEmpId, alohaLoginForEmp)
        End If

        ' INTTERMID overrides TERMID only when it is positive. For example, TERMID 3 with
        ' INTTERMID 7 gives 7, and with INTTERMID 0 gives 3.
        gloInterfaceCredentials.COMTermID = settings.GetInt32("ALOHAINT", "TERMID", 0)
        tempInt = settings.GetInt32("ALOHAINT", "INTTERMID", 0)
        If tempInt > 0 Then
            gloInterfaceCredentials.COMTermID = tempInt
        End If
        gloInterfaceCredentials.TableNum = settings.GetInt32("ALOHAINT", "DEFAULTTBLID", 0)
        gloInterfaceCredentials.QueueID = settings.GetInt32("ALOHAINT", "QUEUEID", 0)
        gloInterfaceCredentials.COMManagerID = settings.GetInt32("ALOHAINT", "COMMANAGERID", 0)
        gloInterfaceCredentials.VoidReasonID = settings.GetInt32("ALOHAINT", "VOIDREASONID", 0)
        gloInterfaceCredentials.AlohaLogin = alohaLoginForEmp

        gloPaymentApprovalTimeOut = settings.GetInt32("ALOHAINT", "PAYAPPROVETIMEOUT", 60)
        gloAddExtOrderID = settings.GetBoolValue("ALOHAINT", "ADDEXTORDERID", False)
        ' The item ID and prefix are read only when enabled. Otherwise these globals keep whatever
        ' they held before.
        If gloAddExtOrderID Then
            gloExtOrderIDAlohaMenuItem = settings.GetInt32("ALOHAINT", "EXTORDERITEMID", 0)
            gloExtOrderAlohaItemDescPrefix = settings.GetValue("ALOHAINT", "EXTORDERIDPREFIX")
        End If
        gloContactMenuItemID = settings.GetInt32("ALOHAINT", "CONTACTMENUITEMID", 0)
        gloOpenItemID = settings.GetInt32("ALOHAINT", "OPENITEMID", 0)
        gloDeliveryTicketPrinterList = Trim(settings.GetValue("ALOHAINT", "DELTICKETPRINTERID"))
        ' Comma-separated printer list that processPrintRequest falls back to when a request has
        ' no PRINTERID attribute.
        gloMsgPrinterList = Trim(settings.GetValue("ALOHAINT", "MSGPRINTERID"))
        gloPizzaModeEnabled = settings.GetBoolValue("ALOHAINT", "PIZZAMODE", False)
        ' The half modifier IDs come from GetAlohaIniValue rather than from settings, and are read
        ' only when pizza mode is on.
        If gloPizzaModeEnabled Then
            tempStr2 = GetAlohaIniValue("PIZZAHALF1", feedback)
            gloPizzaLeftHalfModItemID = CIntSafe(tempStr2, feedback, "pgmInit-PIZZAHALF1")
            tempStr2 = GetAlohaIniValue("PIZZAHALF2", feedback)
            gloPizzaRightHalfModItemID = CIntSafe(tempStr2, feedback, "pgmInit-PIZZAHALF2")
        End If
        gloUnitName = GetAlohaIniValue("UNITNAME", feedback)
        gloUnitAddress1 = GetAlohaIniValue("ADDRESS1", feedback)
        gloUnitAddress2 = GetAlohaIniValue("ADDRESS2", feedback)
        gloPhoneNumber = GetAlohaIniValue("PHONE", feedback)

        gloPrintCheck = settings.GetBoolValue("ALOHAINT", "PRINTCHECK", False)
        gloCustomChit = Trim(settings.GetValue("POSORDERBRIDGE", "CUSTOMCHIT"))
        gloCustomChitPrinterList = Trim(settings.GetValue("POSORDERBRIDGE", "CUSTOMCHITPRINTERLIST"))
        ' Only numeric text is stored. For example, "7" gives 7, while an empty or non-numeric
        ' value gives -1.
        tempStr = Trim(settings.GetValue("POSORDERBRIDGE", "MAXAGEDAYS"))
        If IsNumeric(tempStr) Then
            gloMaxAgeDays = tempStr
        Else
            gloMaxAgeDays = -1
        End If

        gloAddContactLast = settings.GetBoolValue("ALOHAINT", "ADDCONTACTLAST", False)
        gloEFreqEnabled = settings.GetBoolValue("ALOHAINT", "EFREQENABLED", False)
        gloUsePivotSeat = settings.GetBoolValue("ALOHAINT", "PIVOTSEAT", False)
        gloAddDelDataToCheck = settings.GetBoolValue("ALOHAINT", "ADDDELDATATOCHK", False)
        gloReadDebout = settings.GetBoolValue("ALOHAINT", "READDEBOUT", False)
        gloPRWebserviceEndpoint = settings.GetValue("PAYMENTRETRIEVAL", "WEBSERVICE_ENDPOINT")
        gloPRClientCertificateFilename = settings.GetValue("PAYMENTRETRIEVAL", "CLIENTCERT_FILENAME")
        gloPRClientCertificatePassword = settings.GetValue("PAYMENTRETRIEVAL", "CLIENTCERT_PASSWORD")
        gloPRHostId = settings.GetValue("PAYMENTRETRIEVAL", "WEBSERVICE_HOSTID")
        gloPRHostPwd = settings.GetValue("PAYMENTRETRIEVAL", "WEBSERVICE_HOSTPWD")
        Return True
    End Function

    ''' <summary>
    ''' Arithmetic right shift done by clearing the low bits and then integer-dividing by 2^n.
    ''' Because the masked value divides exactly, negative inputs keep their sign: -8 with count 2
    ''' masks to -8, and -8 \ 4 = -2.
    ''' </summary>
    Function ShiftRight08(value As Integer, ShiftCount As Integer) As Integer
        ' A count outside 0 to 31 matches no case, so the function returns 0.
        Select Case ShiftCount
            Case 0 : ShiftRight08 = value
            Case 1 : ShiftRight08 = (value And &HFFFFFFFE) \ &H2
            Case 2 : ShiftRight08 = (value And &HFFFFFFFC) \ &H4
            Case 3 : ShiftRight08 = (value And &HFFFFFFF8) \ &H8
            Case 4 : ShiftRight08 = (value And &HFFFFFFF0) \ &H10
            Case 5 : ShiftRight08 = (value And &HFFFFFFE0) \ &H20
            Case 6 : ShiftRight08 = (value And &HFFFFFFC0) \ &H40
            Case 7 : ShiftRight08 = (value And &HFFFFFF80) \ &H80
            Case 8 : ShiftRight08 = (value And &HFFFFFF00) \ &H100
            Case 9 : ShiftRight08 = (value And &HFFFFFE00) \ &H200
            Case 10 : ShiftRight08 = (value And &HFFFFFC00) \ &H400
            Case 11 : ShiftRight08 = (value And &HFFFFF800) \ &H800
            Case 12 : ShiftRight08 = (value And &HFFFFF000) \ &H1000
            Case 13 : ShiftRight08 = (value And &HFFFFE000) \ &H2000
            Case 14 : ShiftRight08 = (value And &HFFFFC000) \ &H4000
            Case 15 : ShiftRight08 = (value And &HFFFF8000) \ &H8000
            Case 16 : ShiftRight08 = (value And &HFFFF0000) \ &H10000
            Case 17 : ShiftRight08 = (value And &HFFFE0000) \ &H20000
            Case 18 : ShiftRight08 = (value And &HFFFC0000) \ &H40000
            Case 19 : ShiftRight08 = (value And &HFFF80000) \ &H80000
            Case 20 : ShiftRight08 = (value And &HFFF00000) \ &H100000
            Case 21 : ShiftRight08 = (value And &HFFE00000) \ &H200000
            Case 22 : ShiftRight08 = (value And &HFFC00000) \ &H400000
            Case 23 : ShiftRight08 = (value And &HFF800000) \ &H800000
            Case 24 : ShiftRight08 = (value And &HFF000000) \ &H1000000
            Case 25 : ShiftRight08 = (value And &HFE000000) \ &H2000000
            Case 26 : ShiftRight08 = (value And &HFC000000) \ &H4000000
            Case 27 : ShiftRight08 = (value And &HF8000000) \ &H8000000
            Case 28 : ShiftRight08 = (value And &HF0000000) \ &H10000000
            Case 29 : ShiftRight08 = (value And &HE0000000) \ &H20000000
            Case 30 : ShiftRight08 = (value And &HC0000000) \ &H40000000
            Case 31 : ShiftRight08 = value And &H80000000
        End Select
    End Function

    ''' <summary>
    ''' Returns a command-line fragment with a leading space. If IBERDIR is unset, the path is just
    ''' "\DATA\", as the rest of the provider names the folder.
    ''' </summary>
    Public Function getPOSMenuDataDir() As String
        Dim tempStr As String
        tempStr = Environ("IBERDIR")
        ' The directory is joined without checks. For example, IBERDIR = D:\POS gives " /ALOHAPATH
        ' D:\POS\DATA\", and a trailing backslash in IBERDIR produces a doubled separator.
        getPOSMenuDataDir = " /ALOHAPATH " & tempStr & "\DATA\"

    End Function

End Module
