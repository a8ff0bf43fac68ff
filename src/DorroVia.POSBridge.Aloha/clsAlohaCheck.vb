' Turns one check request element into a check on the POS through the shared gloAlohaCmd object,
' and records the outcome in an ADDCHECK element appended to the shared gloPOSResponse document.
' AddCheckToQS drives the whole sequence: it builds the response skeleton, logs in and clocks in,
' opens or reuses a table and check, attaches contact, delivery and member data, adds items
' through processItemRequests, sends them to the kitchen, applies tenders and comps, prints, and
' logs out. The report methods, the error-count properties and the totals code all write into
' response elements that AddCheckToQS creates, so none of them may run before it. Modifier kitchen
' messages are queued between startGatheringKitchenMsgs and commitGatheredKitchenMsgs and only
' applied at commit. The Print...Msg methods each build a separate print document and send a copy
' to every printer listed in gloMsgPrinterList.
Imports System.IO
Imports System.Xml
Imports BribeRio.Common.Win32Declares
Imports SyreRio.Common
Imports DorroVia.POSLink.SecureConfiguration

Partial Class clsAlohaCheck

#Region "members"
    ''' <summary>
    ''' Report sink supplied to the constructor; it is passed to every Helpers.CIntSafe call as the
    ''' place to report parse problems, and setCheckTotalsInResponse reports caught exceptions to
    ''' it.
    ''' </summary>
    Private m_report As DorroVia.Common.InfrastructureServices.Log4Net.IReport
    ''' <summary>
    ''' Internal POS check id that nearly every POS call in this class uses. AddCheckToQS sets it
    ''' from a new AddCheck, from the caller's currCheckID, or from a numeric INTCHECKID attribute,
    ''' so methods that act on the check only work after that point.
    ''' </summary>
    Private intCheckID As Integer
    ''' <summary>
    ''' Table the check lives on, set by AddCheckToQS from AddTable, from the caller's currTableID,
    ''' or from a lookup by INTCHECKID; OrderItems and the EFreq assignment both use it.
    ''' </summary>
    Private intTableID As Integer
    ''' <summary>
    ''' EXTCHECKID from the request, or an empty string when the attribute is missing or empty.
    ''' </summary>
    Private strExtSysCheckID As String
    ''' <summary>
    ''' ADDCHECK element inside gloPOSResponse. Besides ids and totals it holds the three error
    ''' counters as attributes, so ItemErrors, TenderErrors and GenErrors throw until AddCheckToQS
    ''' has created it.
    ''' </summary>
    Private checkResponseElement As XmlElement
    ''' <summary>
    ''' Containers for ERROR, LOG and DEBUG children. Each carries a COUNT attribute that the report
    ''' methods bump after every append; unreportErr lowers COUNT without removing a child, so COUNT
    ''' can be lower than the number of ERROR children.
    ''' </summary>
    Private checkErrorsElement, checkLogsElement, checkDebugsElement As XmlElement
    ''' <summary>
    ''' ITEMREQUESTS element created on every AddCheckToQS call but attached to the response only in
    ''' price-only mode.
    ''' </summary>
    Private pricingResponseElement As XmlElement
    ''' <summary>
    ''' GETCHECKDETAILS element carrying the internal check id; AddCheckToQS replaces it on every
    ''' run, including the early CLOSECHECK return.
    ''' </summary>
    Friend Property GetCheckDetailsElement As XmlElement
    ''' <summary>
    ''' Last raw Err.Number seen, shared by all methods; it is decoded with getAlohaErrorNum or
    ''' getAlohaErrNumAndText before being reported.
    ''' </summary>
    Private currRawErrNum As Integer
    ''' <summary>
    ''' Copy of AddCheckToQS's inFOHMode argument; when True the OrderItems call is skipped and the
    ''' terminal is reset before the lock file is removed.
    ''' </summary>
    Private FOHMode As Boolean
    ''' <summary>
    ''' Entry ids that voidCheck voids one by one; only positive values in indexes 0 to 999 are
    ''' acted on, zeros are skipped.
    ''' </summary>
    Private EntryIDs(1000) As Integer
    ''' <summary>
    ''' External check id string printed on the notice chits; AddCheckToQS sets it once the check
    ''' exists.
    ''' </summary>
    Public currCheckIDString As String
    ''' <summary>
    ''' ORDERID of the request, printed on the notice chits as "ONLINE ORDER" and used in the log
    ''' line.
    ''' </summary>
    Public currOrderID As String
    ''' <summary>
    ''' Queue of deferred kitchen-message calls; it stays Nothing until startGatheringKitchenMsgs
    ''' runs, and processKitchenMsgs refuses to queue while it is Nothing.
    ''' </summary>
    Private m_masterKitchenMsgList As List(Of KitchenMsg)
#End Region


#Region "Class KitchenMsg"
    ''' <summary>
    ''' Holds the three arguments of one deferred ActuallyProcessKitchenMsgs call so that it can be
    ''' replayed later by commitGatheredKitchenMsgs.
    ''' </summary>
    Private Class KitchenMsg
        Public ParentEntryID As Integer
        Public MsgList As XmlNodeList
        Public XeltAddItem As XmlElement
        ''' <summary>
        ''' The parameters have the same names as the fields apart from case, and VB names are not
        ''' case-sensitive, so Me. is required to reach the fields instead of the parameters.
        ''' </summary>
        Public Sub New(ByVal parentEntryID As Integer, ByVal msgList As XmlNodeList, ByVal xeltAddItem As XmlElement)
            Me.ParentEntryID = parentEntryID
            Me.MsgList = msgList
            Me.XeltAddItem = xeltAddItem
        End Sub
    End Class
#End Region

#Region "New"
    ''' <summary>
    ''' Only the report sink is stored; every response element remains Nothing until AddCheckToQS
    ''' builds the response skeleton.
    ''' </summary>
    Friend Sub New(ByVal report As DorroVia.Common.InfrastructureServices.Log4Net.IReport)
        m_report = report
    End Sub
#End Region

    ''' <summary>
    ''' Writes the POS subtotal, tax and their sum into the response with two decimals, the same way
    ''' AddCheckToQS does at its totals step. Any exception is reported to m_report and swallowed,
    ''' so the response simply lacks the totals.
    ''' </summary>
    Private Function setCheckTotalsInResponse() As Boolean

        Try
            ' GetCheckBalance runs before GetCheckTotal here, the same order AddCheckToQS uses;
            ' its return value is not used.
            Call gloAlohaCmd.GetCheckBalance(gloInterfaceCredentials.COMTermID, intCheckID)
            Dim checkSubTotal As Double
            Dim checkTax As Double
            Call gloAlohaCmd.GetCheckTotal(intCheckID, checkSubTotal, checkTax)
            ' Total is derived, not read from the POS: subtotal 10.5 and tax 0.866 give 11.366,
            ' written below as "10.50", "0.87" and "11.37".
            Dim checkTotal As Double = checkSubTotal + checkTax

            ' String.Format without a format provider uses the current culture, so the decimal
            ' separator in these attributes follows the machine's regional settings.
            checkResponseElement.SetAttribute("POSCHECKSUBTOTAL", String.Format("{0:0.00}", checkSubTotal))
            checkResponseElement.SetAttribute("POSCHECKTAX", String.Format("{0:0.00}", checkTax))
            checkResponseElement.SetAttribute("POSCHECKTOTAL", String.Format("{0:0.00}", checkTotal))
        Catch ex As Exception
            m_report.ReportEx(ex)
        End Try


    End Function


    ''' <summary>
    ''' Plain wrapper over intCheckID; addSpecialMessageToEntry reads this property rather than any
    ''' check id parameter, so its messages always go to the current check.
    ''' </summary>
    Public Property checkID() As Integer
        Get
            checkID = intCheckID
        End Get
        Set(ByVal Value As Integer)
            intCheckID = Value
        End Set
    End Property

    ''' <summary>
    ''' Recomputed from intCheckID on every read through getExternalCheckID, the same function
    ''' AddCheckToQS uses for the response ORDERID.
    ''' </summary>
    Public ReadOnly Property ExternalCheckID() As Integer
        Get
            Return getExternalCheckID(intCheckID)
        End Get
    End Property
    Public Property extSysCheckID() As String
        Get
            extSysCheckID = strExtSysCheckID
        End Get
        Set(ByVal Value As String)
            strExtSysCheckID = Value
        End Set
    End Property


    Public Property TableID() As Integer
        Get
            TableID = intTableID
        End Get
        Set(ByVal Value As Integer)
            intTableID = Value
        End Set
    End Property

    ''' <summary>
    ''' Item error counter stored as the ITEMERRORS attribute text, not in a field. Each "ItemErrors
    ''' = ItemErrors + 1" parses the attribute through CIntSafe and writes it back, which requires
    ''' checkResponseElement to exist.
    ''' </summary>
    Public Property ItemErrors() As Integer
        Get
            Return Helpers.CIntSafe(checkResponseElement.GetAttribute("ITEMERRORS"), m_report, "clsAlohaCheck.ItemErrors(Get)")
        End Get
        Set(ByVal value As Integer)
            checkResponseElement.SetAttribute("ITEMERRORS", value)
        End Set
    End Property

    ''' <summary>
    ''' Tender and comp failures are both counted here; processAddTenders and processAddComps raise
    ''' it, and a declined or timed-out payment raises it as well.
    ''' </summary>
    Public Property TenderErrors() As Integer
        Get
            Return Helpers.CIntSafe(checkResponseElement.GetAttribute("TENDERERRORS"), m_report, "clsAlohaCheck.TenderErrors(Get)")
        End Get
        Set(ByVal value As Integer)
            checkResponseElement.SetAttribute("TENDERERRORS", value)
        End Set
    End Property

    ''' <summary>
    ''' Backed by the SYSTEMERRORS attribute despite the property name; AddCheckToQS's error
    ''' handlers and the contact and delivery helpers raise it.
    ''' </summary>
    Public Property GenErrors() As Integer
        Get
            Return Helpers.CIntSafe(checkResponseElement.GetAttribute("SYSTEMERRORS"), m_report, "clsAlohaCheck.GenErrors(Get)")
        End Get
        Set(ByVal value As Integer)
            checkResponseElement.SetAttribute("SYSTEMERRORS", value)
        End Set
    End Property


    ''' <summary>
    ''' Reverses the counting done by reportErr for one item error: COUNT and ITEMERRORS each drop
    ''' by one, neither below zero. The ERROR element itself stays in the response.
    ''' </summary>
    Public Sub unreportErr()
        Dim ErrCount As Integer
        Dim TotalItemErrors As Integer

        ErrCount = Helpers.CIntSafe(checkErrorsElement.GetAttribute("COUNT"), m_report, "clsAlohaCheck.unreportError")
        ' Guard keeps COUNT from going negative when no error was recorded.
        If ErrCount > 0 Then
            checkErrorsElement.SetAttribute("COUNT", CStr(ErrCount - 1))
        End If

        ' Since Items errors correct count should also be adjusted if the error is removed.
        TotalItemErrors = Me.ItemErrors
        ' ITEMERRORS is lowered separately and has its own zero guard, so it is adjusted even when
        ' COUNT was already 0.
        If TotalItemErrors > 0 Then
            Me.ItemErrors = TotalItemErrors - 1
        End If

    End Sub

    ''' <summary>
    ''' Records one error both in the message log and as an ERROR child of checkErrorsElement, then
    ''' bumps COUNT. Optional attributes appear only when given: ITEMID and QTY when above zero,
    ''' DESC when non-empty.
    ''' </summary>
    Public Sub reportErr(ByVal errNum As Integer, ByVal errMsg As String, _
    Optional ByVal ItemID As Integer = 0, Optional ByVal Desc As String = "", Optional ByVal Qty As Integer = 0, _
    Optional ByVal EventLogMsgType As EventLogEntryType = EventLogEntryType.Error)

        Dim currErr As XmlElement
        Dim currTimeStr As String
        Dim ErrCount As Integer

        ' WriteMessage gets the decimal number, while the response attribute below gets it in hex.
        WriteMessage(String.Format("clsAlohaCheck E#{0}: {1}", errNum, errMsg))

        currErr = gloPOSResponse.CreateElement("ERROR")
        ' Hex turns the number into uppercase hexadecimal: errNum 1000 becomes "3E8", errNum 9
        ' stays "9".
        currErr.SetAttribute("ERRNUM", Hex(errNum))
        ' The timestamp has month, day and time but no year; the same string prefixes TEXT and
        ' fills ERRORDATETIME.
        currTimeStr = DateTime.Now.ToString("MM/dd HH:mm:ss")
        currErr.SetAttribute("TEXT", currTimeStr & " " & errMsg)
        currErr.SetAttribute("ERRORDATETIME", currTimeStr)
        If ItemID > 0 Then currErr.SetAttribute("ITEMID", ItemID)
        If Len(Desc) > 0 Then currErr.SetAttribute("DESC", Desc)
        If Qty > 0 Then currErr.SetAttribute("QTY", Qty)
        checkErrorsElement.AppendChild(currErr)
        ' COUNT is re-read from the attribute on every call, so it counts the ERROR elements added
        ' since AddCheckToQS set it to 0.
        ErrCount = Helpers.CIntSafe(checkErrorsElement.GetAttribute("COUNT"), m_report, "clsAlohaCheck.reportErr")
        checkErrorsElement.SetAttribute("COUNT", CStr(ErrCount + 1))
    End Sub

    ''' <summary>
    ''' Records a debug line only when debugLevel is at or below gloDebugLevel; with gloDebugLevel
    ''' 4, reportDebug(4, ...) is written while ProcessEFreqRequest's reportDebug(10, ...) is
    ''' dropped from both the log and the response.
    ''' </summary>
    Public Sub reportDebug(ByVal debugLevel As Integer, ByVal debugMsg As String)
        Dim currDebug As XmlElement
        Dim debugCount As Integer

        ' The WriteMessage call sits inside the filter as well, so a filtered message leaves no
        ' trace anywhere.
        If debugLevel <= gloDebugLevel Then
            WriteMessage(String.Format("clsAlohaCheck D#{0}: {1}", debugLevel, debugMsg))
            currDebug = gloPOSResponse.CreateElement("DEBUG")
            currDebug.SetAttribute("TEXT", String.Format("{0:MM/dd HH:mm:ss} D{1}: {2}", System.DateTime.Now, debugLevel, debugMsg))
            checkDebugsElement.AppendChild(currDebug)
            debugCount = Helpers.CIntSafe(checkDebugsElement.GetAttribute("COUNT"), m_report, "clsAlohaCheck.reportDebug")
            checkDebugsElement.SetAttribute("COUNT", CStr(debugCount + 1))
        End If
    End Sub


    ''' <summary>
    ''' Unlike reportDebug, every call is recorded regardless of debug level; logMsg is declared
    ''' ByRef but only read.
    ''' </summary>
    Public Sub reportLog(ByRef logMsg As String, Optional ByVal eventLog As Boolean = False)
        Dim currLog As XmlElement
        Dim logCount As Integer
        WriteMessage(String.Format("clsAlohaCheck L: {0}", logMsg))
        currLog = gloPOSResponse.CreateElement("LOG")
        currLog.SetAttribute("TEXT", String.Format("{0:MM/dd HH:mm:ss} {1}", System.DateTime.Now, logMsg))
        checkLogsElement.AppendChild(currLog)
        ' LOG COUNT follows the same re-read and increment pattern as ERROR and DEBUG.
        logCount = Helpers.CIntSafe(checkLogsElement.GetAttribute("COUNT"), m_report, "clsAlohaCheck.reportLog")
        checkLogsElement.SetAttribute("COUNT", CStr(logCount + 1))


    End Sub


    'This subroutine is called when we reach the point of attempting to add items
    Public Sub startGatheringKitchenMsgs()
        'The idea is to trap KitchenMsgs until "commitGatheredKitchenMsgs" is called
        'Then they will be committed and actually processed.
        If m_masterKitchenMsgList IsNot Nothing Then
            ' Reusing the list and clearing it drops anything queued but never committed, so each
            ' item starts with an empty queue.
            m_masterKitchenMsgList.Clear()
        Else
            ' First call creates the queue; before this processKitchenMsgs returns False and
            ' queues nothing.
            m_masterKitchenMsgList = New List(Of KitchenMsg)
        End If

    End Sub

    ''' <summary>
    ''' Replays every queued call in queue order and returns False if any of them failed. The list
    ''' is not cleared here, so startGatheringKitchenMsgs must run again before the next item or the
    ''' same messages would be applied twice. startGatheringKitchenMsgs must also have run at least
    ''' once, because the loop reads m_masterKitchenMsgList directly.
    ''' </summary>
    Public Function commitGatheredKitchenMsgs(ByRef currItemObj As clsItem, ByVal addMsgsToObj As Boolean) As Boolean
        'The idea is to trap KitchenMsgs until "commitGatheredKitchenMsgs" is called
        'Then they will be committed and actually processed
        Dim commitSuccess As Boolean = True
        For Each currKitchenMsg As KitchenMsg In m_masterKitchenMsgList
            ' ActuallyProcessKitchenMsgs is the left operand of AndAlso, so it runs for every
            ' queued entry even after an earlier failure; only the result flag sticks at False.
            If ActuallyProcessKitchenMsgs(currKitchenMsg.ParentEntryID, currKitchenMsg.MsgList, currKitchenMsg.XeltAddItem, currItemObj, addMsgsToObj) AndAlso commitSuccess Then
                commitSuccess = True
            Else
                commitSuccess = False
            End If
        Next
        Return commitSuccess
    End Function

    ''' <summary>
    ''' Does not touch the POS; it only records the call for commitGatheredKitchenMsgs. Returns
    ''' False when gathering has not started, and the caller in processItemMods does not check that
    ''' result.
    ''' </summary>
    Public Function processKitchenMsgs(ByVal parentEntryID As Integer, ByVal MsgList As XmlNodeList, ByVal xeltAddItem As XmlElement) As Boolean
        If m_masterKitchenMsgList Is Nothing Then Return False
        m_masterKitchenMsgList.Add(New KitchenMsg(parentEntryID, MsgList, xeltAddItem))
        Return True
    End Function

    ''' <summary>
    ''' Sends each non-blank message as a special message on parentEntryID and, when xeltAddItem is
    ''' given, mirrors it into the response and optionally into currItemObj.MsgList. The first POS
    ''' failure counts an item error, reports it and returns False, so later messages in the list
    ''' are not sent.
    ''' </summary>
    Public Function ActuallyProcessKitchenMsgs(ByVal parentEntryID As Integer, ByVal MsgList As XmlNodeList, ByVal xeltAddItem As XmlElement, ByRef currItemObj As clsItem, ByVal addMsgsToObj As Boolean) As Boolean
        Dim xeltCurrMsg, xeltKitchenMsg As XmlElement, currMsg As String
        Dim i As Integer
        Dim kitchenMsgError As Boolean
        Dim processSucceeded As Boolean = True


        For i = 0 To MsgList.Count - 1
            xeltCurrMsg = MsgList.ItemOf(i)
            ' Messages are trimmed, and ones that are blank after trimming are skipped entirely,
            ' both in the response and on the POS.
            currMsg = Trim(xeltCurrMsg.InnerText)
            If Len(currMsg) > 0 Then
                If Not xeltAddItem Is Nothing Then
                    kitchenMsgError = False
                    ' Filter "ORDER READY:" kitchen message as this is part of the
                    ' exact change pre-payment message setup for check-out.
                    If Len(currMsg) > 12 Then
                        ' Requires a length above 12, so text of exactly "ORDER READY:" is not
                        ' filtered, while "ORDER READY: 5:30" (17 characters) is; the comparison
                        ' is case-sensitive.
                        If Left(currMsg, 12) = "ORDER READY:" Then
                            kitchenMsgError = True
                        End If
                    End If
                    ' The filter only keeps the message out of the response and MsgList; the
                    ' ApplySpecialMessage call below still sends it to the POS.
                    If Not kitchenMsgError Then
                        If addMsgsToObj Then
                            ' MsgList is a flat string with each message introduced by "%" and two
                            ' spaces, matching the "%" separators used for ModList in
                            ' processItemMods.
                            currItemObj.MsgList = currItemObj.MsgList & "%  " & Trim(currMsg)
                        End If
                        ' The new element is created from the item element's own document, which
                        ' is required for AppendChild to accept it.
                        xeltKitchenMsg = xeltAddItem.OwnerDocument.CreateElement("KITCHENMSG")
                        xeltKitchenMsg.SetAttribute("CHITTEXT", currMsg)
                        xeltAddItem.AppendChild(xeltKitchenMsg)
                        xeltKitchenMsg = Nothing
                    End If
                End If
                Try
                    ' processSucceeded stays True within this method; a failed call leaves through
                    ' the Return in the Catch instead.
                    If processSucceeded Then

                        If gloPizzaModeEnabled Then
                            'NOTE WE SKIP PIZZA HALF MSGS HERE - WE CAN'T SEND THEM SEPARATELY
                            'SO WE APPLY DIRECTLY TO ITEM ALONG WITH THE HALF SIZE MOD.
                            If Len(Trim(currMsg)) > 0 Then
                                ' In pizza mode a message that matches either half constant after
                                ' trimming and upper-casing is not sent, because processItemMods
                                ' has already applied that half as a modifier on the parent item.
                                Select Case Trim(UCase(currMsg))
                                    Case conLeftHalfString
                                        'We already processed this with parent item - skip.
                                    Case conRightHalfString
                                        'We already processed this with parent item - skip.
                                    Case Else
                                        gloAlohaCmd.ApplySpecialMessage(gloInterfaceCredentials.COMTermID, intCheckID, parentEntryID, currMsg)
                                End Select
                            End If
                        Else
                            ' Without pizza mode every non-blank message is sent as is, including
                            ' half messages.
                            gloAlohaCmd.ApplySpecialMessage(gloInterfaceCredentials.COMTermID, intCheckID, parentEntryID, currMsg)
                        End If
                        Call Sleep(0)
                    End If
                Catch currErrExc As Exception
                    ' VB fills the Err object from the exception caught in a Catch block, which is
                    ' why Err.Number is usable on the next line.
                    ItemErrors = ItemErrors + 1
                    currRawErrNum = Err.Number
                    ' Trap invalid message entry error. Let the item be added
                    reportErr(9, "clsAlohaCheck.ActuallyProcessKitchenMsgs() - ApplySpecialMessage:" & getAlohaErrNumAndText(currRawErrNum))
                    Return False
                End Try
            End If
        Next
        Return processSucceeded

    End Function

    ''' <summary>
    ''' Adds each MOD element of ModList as a modifier on parentEntryID and stops at the first
    ''' failure, returning False. It also writes MODITEM elements to the response on the first
    ''' attempt, appends to currItemObj.ModList when asked, recurses into MODMOD children, and
    ''' queues each modifier's kitchen messages for later commit. Error code 34 only sets
    ''' noEntryError; other failures are reported.
    ''' </summary>
    Public Function processItemMods(ByVal parentItemID As Integer, ByVal parentItemDesc As String, _
    ByVal parentEntryID As Integer, ByVal ModList As XmlNodeList, ByVal xeltAddItem As XmlElement, _
    ByRef finalModItemId As Integer, ByVal retried As Boolean, ByRef noEntryError As Boolean, _
    ByRef currItemObj As clsItem, ByVal addModToObj As Boolean _
    ) As Boolean
        Dim xeltMod, xeltAddItemMod, xeltKitchenMsg As XmlElement
        Dim xeltMsg As XmlNode

        Dim retAlohaEntryID As Integer
        Dim errCode As Integer, currModItemDesc, alohaItemIDStr As String
        Dim alohaItemID As Int32, modCodeNum As Int32, currGroup As Integer, alohaPrice As Double
        Dim currModPrice, alohaModCode As String, ModMods As XmlNodeList
        Dim alohaModName, modGroupID As String, KitchenMsgList As XmlNodeList
        Dim CurrentModHalf, LastModHalf As String, halfModItemID As Integer

        modGroupID = String.Empty
        currModItemDesc = String.Empty
        CurrentModHalf = ""
        LastModHalf = ""
        halfModItemID = 0
        ' The function result doubles as the loop's status flag; every failure path sets it False
        ' and exits the loop.
        processItemMods = True
        For modCtr As Integer = 0 To ModList.Count - 1
            ' Catches a False left by the recursive MODMOD call on the previous pass, since that
            ' call does not exit the loop itself.
            If processItemMods = False Then Exit For
            xeltMod = ModList.ItemOf(modCtr)

            'We pull the kitchen msgs here because if we are a Pizza modifier
            'we will want to apply the half size directly to the parent item - not to the MOD item
            'because KITCHEN Msg can't do half messages
            KitchenMsgList = xeltMod.SelectNodes("KITCHENMSG")

            ' The modifier's half is derived from its own KITCHENMSG children before the modifier
            ' is added, so the half can be applied to the parent first.
            CurrentModHalf = whichHalf(KitchenMsgList)

            ' The half modifier is applied only when the half changes from the previous modifier
            ' in this list: halves L, L, R apply the left half before the first modifier and the
            ' right half before the third. LastModHalf is local, so a recursive MODMOD call starts
            ' again from no half.
            If (gloPizzaModeEnabled And CurrentModHalf.Length > 0) Then
                'See if the Last Mod Had a half
                If CurrentModHalf <> LastModHalf Then
                    'If not Apply the New Half Size
                    Select Case CurrentModHalf
                        Case conLeftHalfString
                            halfModItemID = gloPizzaLeftHalfModItemID
                        Case conRightHalfString
                            halfModItemID = gloPizzaRightHalfModItemID
                    End Select
                    'Apply this for next mod - it will not change during mods 
                    Try
                        reportDebug(4, "Applying Pizza Half MOD Item: " & halfModItemID & " For:" & CurrentModHalf)
                        ' The half is added directly to the parent entry as a MOD_WITH modifier
                        ' with an empty name and price -999999999, the same price value this
                        ' method passes for a modifier without PRICE.
                        retAlohaEntryID = gloAlohaCmd.ModItem(gloInterfaceCredentials.COMTermID, parentEntryID, halfModItemID, "", -999999999, AlohaInterface.ModCodeType.MOD_WITH)
                    Catch currErrExc As Exception
                        currRawErrNum = Err.Number
                        ItemErrors = ItemErrors + 1
                        errCode = getAlohaErrorNum(currRawErrNum)
                        currModItemDesc = LookupItemDescription(halfModItemID)
                        ' A failed half is reported and counted, but the modifier loop continues,
                        ' and LastModHalf is still updated, so the same half is not tried again
                        ' for the following modifiers.
                        reportErr(8, "While applying Pizza Half MOD Item::" & getAlohaErrNumAndText(currRawErrNum) & ". MODIFIER " & halfModItemID & " [" & currModItemDesc & "]. PARENT ITEM " & parentItemID & " [" & parentItemDesc & "]")
                    End Try
                    LastModHalf = CurrentModHalf
                End If
            End If
            alohaItemIDStr = ""
            Try
                ' GetAttribute returns an empty string for a missing attribute, so a missing
                ' ITEMID reaches CIntSafe as "".
                alohaItemIDStr = Trim(xeltMod.GetAttribute("ITEMID"))
            Catch exc As Exception
            End Try
            Try
                alohaItemID = Helpers.CIntSafe(alohaItemIDStr, m_report, "clsAlohaCheck.processItemMods;ItemID")
                ' The description comes from LookupItemDescription, which returns a not-found text
                ' instead of failing, so an unknown ITEMID still gets a printable description.
                currModItemDesc = LookupItemDescription(alohaItemID)

                ' When retried is True the MODITEM elements from the first attempt already exist
                ' in the response, so none are added again.
                If Not retried Then
                    If Not xeltAddItem Is Nothing Then
                        xeltAddItemMod = xeltAddItem.OwnerDocument.CreateElement("MODITEM")
                        xeltAddItemMod.SetAttribute("CHITTEXT", currModItemDesc)
                        ' MODCODE is copied as text before it is validated below; a non-numeric
                        ' MODCODE therefore leaves a MODITEM in the response even though
                        ' processing stops.
                        xeltAddItemMod.SetAttribute("MODCODE", Trim(xeltMod.GetAttribute("MODCODE")))  'BDG3323 Add modifier code to response
                        xeltAddItem.AppendChild(xeltAddItemMod)
                    End If
                End If
                alohaModCode = ""
            Catch exc As Exception
                ItemErrors = ItemErrors + 1
                currRawErrNum = Err.Number
                reportErr(8, "clsAlohaCheck.processItemMods() - ITEMID:" & Err.Description & "#" & Hex(currRawErrNum) & "; VALUE:'" & alohaItemIDStr & "'")
                processItemMods = False
                Exit For
            End Try

            Try
                alohaModCode = Trim(xeltMod.GetAttribute("MODCODE"))
            Catch
            End Try
            Try
                ' CInt throws on an empty or non-numeric MODCODE, which counts an item error and
                ' ends the whole modifier list with False.
                modCodeNum = CInt(alohaModCode)
                currModPrice = ""
            Catch exc As Exception
                ItemErrors = ItemErrors + 1
                currRawErrNum = Err.Number
                reportErr(8, "clsAlohaCheck.processItemMods() - MODCODE:" & Err.Description & "#" & Hex(currRawErrNum) & "; VALUE:'" & alohaModCode & "'")
                processItemMods = False
                Exit For
            End Try
            Try
                currModPrice = Trim(xeltMod.GetAttribute("PRICE"))
            Catch
            End Try
            Try
                ' An empty PRICE sends -999999999 to the POS; any other text must convert with
                ' CDbl under the current culture or the list fails.
                If Len(currModPrice) > 0 Then
                    alohaPrice = CDbl(currModPrice)
                Else
                    alohaPrice = -999999999
                    currModPrice = "POS Price"
                End If
            Catch exc As Exception
                ItemErrors = ItemErrors + 1
                currRawErrNum = Err.Number
                reportErr(8, "clsAlohaCheck.processItemMods() - PRICE:" & Err.Description & "#" & Hex(currRawErrNum) & "; VALUE:'" & currModPrice & "'")
                processItemMods = False
                Exit For
            End Try
            Try
                ' ITEMNAME is passed as the modifier name to ModItem or ModItemEx; a missing
                ' attribute gives an empty name.
                alohaModName = Trim(xeltMod.GetAttribute("ITEMNAME"))
            Catch
                alohaModName = ""
            End Try

            Try
                ' MODGROUPID "12" routes the modifier through ModItemEx with group 12; an empty
                ' value, or a non-numeric one such as "x" whose CInt throws into the Catch, routes
                ' it through plain ModItem.
                modGroupID = Trim(xeltMod.GetAttribute("MODGROUPID"))
                If Len(modGroupID) > 0 Then
                    currGroup = CInt(modGroupID)
                Else
                    modGroupID = ""
                End If
            Catch
                modGroupID = ""
            End Try

            Try
                If processItemMods Then
                    'Use the extended ModItem call when a modifier group is given so we support Semi Modifiers.
                    If modGroupID <> "" Then
                        retAlohaEntryID = gloAlohaCmd.ModItemEx(gloInterfaceCredentials.COMTermID, parentEntryID, currGroup, alohaItemID, alohaModName, alohaPrice, modCodeNum)
                    Else
                        retAlohaEntryID = gloAlohaCmd.ModItem(gloInterfaceCredentials.COMTermID, parentEntryID, alohaItemID, alohaModName, alohaPrice, modCodeNum)
                    End If
                    Dim modCodePrefix As String = ""
                    ' Text prefix used only in currItemObj.ModList; mod codes outside these six
                    ' cases get an empty prefix.
                    Select Case modCodeNum
                        Case AlohaInterface.ModCodeType.MOD_WITH
                            modCodePrefix = "  "
                        Case AlohaInterface.ModCodeType.MOD_NO
                            modCodePrefix = "  NO "
                        Case AlohaInterface.ModCodeType.MOD_EXTRA
                            modCodePrefix = "  EXTRA "
                        Case AlohaInterface.ModCodeType.MOD_SIDE
                            modCodePrefix = "  SIDE "
                        Case AlohaInterface.ModCodeType.MOD_LIGHT
                            modCodePrefix = "  LIGHT "
                        Case AlohaInterface.ModCodeType.MOD_HEAVY
                            modCodePrefix = "  HEAVY "
                    End Select
                    If addModToObj Then
                        ' With MOD_EXTRA and a description "BACON" the list grows by "%  EXTRA
                        ' BACON"; MOD_WITH adds two spaces and no word.
                        currItemObj.ModList = currItemObj.ModList & "%" & modCodePrefix & currModItemDesc    'BDG3323 Add modifier code to response
                    End If


                    ' Overwritten by every modifier, including those added in recursive calls, so
                    ' after the call it holds the entry id of the last modifier added at any
                    ' depth.
                    finalModItemId = retAlohaEntryID
                    Call Sleep(0)
                End If

                ' Nested MODMOD elements become modifiers of this modifier: the new entry id is
                ' their parent, and this modifier's id and description label their error messages.
                ModMods = xeltMod.SelectNodes("MODMOD")
                If ModMods.Count > 0 Then
                    processItemMods = processItemMods(alohaItemID, currModItemDesc, _
                    retAlohaEntryID, ModMods, xeltAddItem, finalModItemId, retried, noEntryError, currItemObj, addModToObj)
                End If


                If KitchenMsgList.Count > 0 Then

                    ' The modifier's messages are queued against the modifier's own entry, with no
                    ' response element, so ActuallyProcessKitchenMsgs will neither write response
                    ' elements nor touch MsgList for them; startGatheringKitchenMsgs must already
                    ' have run or they are dropped.
                    processKitchenMsgs(retAlohaEntryID, KitchenMsgList, Nothing)

                    For Each xeltMsg In KitchenMsgList
                        ' Response KITCHENMSG elements are written here instead, under the
                        ' modifier's MODITEM; when retried or no item element was given,
                        ' xeltAddItemMod is Nothing and nothing is written.
                        If Not xeltAddItemMod Is Nothing Then
                            xeltKitchenMsg = xeltAddItem.OwnerDocument.CreateElement("KITCHENMSG")
                            ' InnerText is copied untrimmed here, while ActuallyProcessKitchenMsgs
                            ' trims before sending.
                            xeltKitchenMsg.SetAttribute("CHITTEXT", xeltMsg.InnerText)
                            xeltAddItemMod.AppendChild(xeltKitchenMsg)
                            xeltKitchenMsg = Nothing
                        End If
                    Next

                    ' Cleared after use so a later modifier's messages do not attach to this
                    ' MODITEM.
                    xeltAddItemMod = Nothing
                End If


            Catch currErrExc As Exception
                currRawErrNum = Err.Number
                ItemErrors = ItemErrors + 1
                errCode = getAlohaErrorNum(currRawErrNum)
                ' Code 34 sets noEntryError for the caller and skips the report; every other code
                ' is reported with modifier and parent details. Both paths count an item error and
                ' stop the list.
                If errCode <> 34 Then
                    reportErr(8, "MOD ITEM:" & getAlohaErrNumAndText(currRawErrNum) & ". MODIFIER " & alohaItemID & " [" & currModItemDesc & "]. PARENT ITEM " & parentItemID & " [" & parentItemDesc & "]")
                Else
                    noEntryError = True
                End If

                processItemMods = False
                Exit For
            End Try
        Next
    End Function


    Public Function modInfoDescriptions(ByVal parentItemID As Integer, ByVal ModList As XmlNodeList) As String
        Dim xeltMod As XmlElement, currModItemDesc, currModItemName, currModCode As String, currModItemID As Int32
        Dim modCodeNum As Int32

        Dim currModItemIDStr As String
        currModItemDesc = String.Empty


        For modCtr As Integer = 0 To ModList.Count - 1
            xeltMod = ModList.ItemOf(modCtr)
            currModItemIDStr = ""
            Try
                currModItemIDStr = Trim(xeltMod.GetAttribute("ITEMID"))
            Catch e As Exception
            End Try

            Try
                currModItemID = CInt(currModItemIDStr)

                currModItemDesc = LookupItemDescription(currModItemID)

                currModCode = ""
            Catch e As Exception
                currRawErrNum = Err.Number
                ' An unparsable ITEMID is reported with code 8 but, unlike processItemMods, does
                ' not raise ItemErrors.
                reportErr(8, "clsAlohaCheck.modInfoDescriptions() - ITEMID:" & Err.Description & "#" & Hex(currRawErrNum) & "; VALUE:'" & currModItemIDStr & "'")
            End Try

            Try
                currModCode = Trim(xeltMod.GetAttribute("MODCODE"))
                modCodeNum = CInt(currModCode)
                If modCodeNum = AlohaInterface.ModCodeType.MOD_WITH Then
                    Continue For
                End If
            Catch
            End Try

            Try
                currModItemName = Trim(xeltMod.GetAttribute("ITEMNAME"))
            Catch
                currModItemName = ""
            End Try
        Next

        Return "WHOAH"
    End Function

    ''' <summary>
    ''' Returns the modifier's PRICE plus, recursively, the prices of its MODMOD children. A
    ''' missing or unparsable PRICE counts as 0, since On Error Resume Next skips the CDbl.
    ''' </summary>
    Public Function computePriceForMod(ByRef ModElem As XmlElement) As Double
        On Error Resume Next
        Dim i As Integer, currModPrice As String, modPrice As Double
        Dim ModModList As XmlNodeList

        currModPrice = ModElem.GetAttribute("PRICE")
        If Len(currModPrice) > 0 Then
            modPrice = CDbl(currModPrice)
        End If

        ' Recursion reaches MODMOD elements at any depth, each adding its own PRICE.
        ModModList = ModElem.SelectNodes("MODMOD")
        If ModModList.Count > 0 Then
            For i = 0 To ModModList.Count - 1
                modPrice = modPrice + computePriceForMod(ModModList.Item(i))
            Next
        End If

        Return modPrice
    End Function

    ''' <summary>
    ''' Item PRICE plus the full price of every MODITEM below the item. Example: PRICE 8.00 with one
    ''' MODITEM at 1.50 that holds a MODMOD at 0.25 gives 8 + (1.5 + 0.25) = 9.75. Under On Error
    ''' Resume Next a failing statement is skipped, so an unparsable item PRICE counts as 0.
    ''' </summary>
    Public Function computePriceForItem(ByRef itemElem As XmlElement) As Double
        On Error Resume Next
        Dim i As Integer
        Dim currItemPrice As String
        Dim itemPrice As Double
        Dim ModList As XmlNodeList

        currItemPrice = itemElem.GetAttribute("PRICE")
        If Len(currItemPrice) > 0 Then
            itemPrice = CDbl(currItemPrice)
        End If

        ' GetElementsByTagName matches MODITEM elements at any depth below the item, while the
        ' MODMOD subtrees are added through computePriceForMod.
        ModList = itemElem.GetElementsByTagName("MODITEM")
        If ModList.Count > 0 Then
            For i = 0 To ModList.Count - 1
                itemPrice = itemPrice + computePriceForMod(ModList.Item(i))
            Next
        End If

        Return itemPrice

    End Function

    ''' <summary>
    ''' Sends the modifier's DESC as a special message on parentEntryID, then does the same for each
    ''' MODMOD child on that same entry, stopping at the first failure. Failures are reported with
    ''' the raw Err.Number as the error number, so ERRNUM in the response is that number in hex.
    ''' </summary>
    Public Function processModAsKitchenMsg(ByRef ModElem As XmlElement, ByRef checkID As Integer, ByRef parentEntryID As Integer) As Boolean
        Dim msgText As String = String.Empty
        On Error GoTo StepErrorHandler
        Dim returnCode As Integer
        Dim stepNum As Integer = 1, i As Integer, ModMods As XmlNodeList
        processModAsKitchenMsg = True

        ' A missing DESC yields an empty string, so no message is sent for this level, but its
        ' MODMOD children are still processed.
        msgText = ModElem.GetAttribute("DESC")
        If IsNothing(msgText) Then msgText = String.Empty

        stepNum = 2

        ' Only the ApplySpecialMessage call uses the handler without a step number; XML access on
        ' either side reports its step.
        On Error GoTo ErrorHandler
        If Len(Trim(msgText)) > 0 Then
            returnCode = gloAlohaCmd.ApplySpecialMessage(gloInterfaceCredentials.COMTermID, checkID, parentEntryID, msgText)
        End If

        On Error GoTo StepErrorHandler

        ModMods = ModElem.SelectNodes("MODMOD")
        If ModMods.Count > 0 Then
            For i = 0 To ModMods.Count - 1
                stepNum = 3
                ' Nested messages are attached to the same parent entry as this one.
                processModAsKitchenMsg = processModAsKitchenMsg(ModMods.Item(i), checkID, parentEntryID)
                ' The first failed child stops the loop and its False becomes the result for this
                ' level too.
                If Not processModAsKitchenMsg Then Exit For
            Next
        End If

        Exit Function
ErrorHandler:
        reportErr(Err.Number, "processModAsKitchenMsg:" & getAlohaErrorText(Err.Number))
        processModAsKitchenMsg = False
        Exit Function
StepErrorHandler:
        reportErr(Err.Number, "processModAsKitchenMsg:STEP:" & stepNum & "; " & getAlohaErrorText(Err.Number))
        processModAsKitchenMsg = False
        Exit Function

    End Function

    ''' <summary>
    ''' Returns the item's LONGNAME, or the text "CAN'T FIND ITEM ID: &lt;id&gt; IN ALOHA!" when any
    ''' step fails, so callers never see an exception and may print that text. The id is passed
    ''' ByRef but not changed.
    ''' </summary>
    Public Function LookupItemDescription(ByRef alohaItemID As Integer) As String
        Dim itemsEnum As IberLib53.IberEnum
        Dim currItem As IberLib53.IberObject
        Dim itemDesc As String

        On Error GoTo HandleError
        itemsEnum = alohaDepot.FindObjectFromId(740, alohaItemID)

        currItem = itemsEnum.First()
        itemDesc = currItem.GetStringVal("LONGNAME")

        ' Both COM references are released as soon as the name is read, on the success path as
        ' well as in HandleError.
        If Runtime.InteropServices.Marshal.IsComObject(currItem) Then Runtime.InteropServices.Marshal.ReleaseComObject(currItem)
        If Runtime.InteropServices.Marshal.IsComObject(itemsEnum) Then Runtime.InteropServices.Marshal.ReleaseComObject(itemsEnum)

        currItem = Nothing
        itemsEnum = Nothing

        LookupItemDescription = itemDesc

        Exit Function

HandleError:
        If Not (IsNothing(currItem)) Then
            If Runtime.InteropServices.Marshal.IsComObject(currItem) Then Runtime.InteropServices.Marshal.ReleaseComObject(currItem)
            currItem = Nothing
        End If

        If Not (IsNothing(itemsEnum)) Then
            If Runtime.InteropServices.Marshal.IsComObject(itemsEnum) Then Runtime.InteropServices.Marshal.ReleaseComObject(itemsEnum)
            currItem = Nothing
        End If

        ' Every failure gives this text, whether the id is unknown or the lookup itself failed.
        LookupItemDescription = "CAN'T FIND ITEM ID: " & alohaItemID.ToString & " IN ALOHA!"

    End Function

    ''' <summary>
    ''' Walks the whole enumeration comparing each object's ID with tenderID and returns the NAME of
    ''' the first match; it returns an empty string when nothing matches or any call fails.
    ''' </summary>
    Private Function LookupTenderDescription(ByVal tenderID As Integer) As String
        Dim tendersEnum As IberLib53.IberEnum
        Dim currTender As IberLib53.IberObject
        Dim tenderDesc As String

        On Error GoTo HandleError
        tenderDesc = ""

        ' A linear scan: each pass reads one ID, and Next advances until it returns Nothing.
        tendersEnum = alohaDepot.GetEnum(32)
        currTender = tendersEnum.First()
        Do
            If currTender Is Nothing Then
                Exit Do
            Else
                If currTender.GetLongVal("ID") = tenderID Then
                    tenderDesc = currTender.GetStringVal("NAME")
                    Exit Do
                Else
                    currTender = tendersEnum.Next()
                End If
            End If
        Loop

' No Exit Function precedes this label, so the success path falls through it and the COM cleanup
' runs on both paths.
HandleError:
        If Not (IsNothing(currTender)) Then
            If Runtime.InteropServices.Marshal.IsComObject(currTender) Then Runtime.InteropServices.Marshal.ReleaseComObject(currTender)
            currTender = Nothing
        End If

        If Not (IsNothing(tendersEnum)) Then
            If Runtime.InteropServices.Marshal.IsComObject(tendersEnum) Then Runtime.InteropServices.Marshal.ReleaseComObject(tendersEnum)
            currTender = Nothing
        End If

        ' tenderDesc was set to "" before the scan, so the result is empty unless a NAME was read.
        LookupTenderDescription = tenderDesc
        Exit Function


    End Function



    ''' <summary>
    ''' Collects the ADDITEM elements anywhere under itemRequests and hands them to processAddItems;
    ''' with none present the result stays True. A thrown error is reported with the step reached
    ''' and returns False.
    ''' </summary>
    Public Function processItemRequests(ByRef itemRequests As XmlElement, _
                                  ByRef xeltCustomChitItemRequests As XmlElement) As Boolean
        Dim itemList As XmlNodeList
        Dim stepNum As Integer = 1
        On Error GoTo ErrorHandler
        processItemRequests = True


        itemList = itemRequests.GetElementsByTagName("ADDITEM")
        stepNum = 2
        If itemList.Count > 0 Then
            processItemRequests = processAddItems(itemList, xeltCustomChitItemRequests)
        End If


        Exit Function

ErrorHandler:
        reportErr(9, "clsAlohaCheck.processItemRequests() step:" & stepNum & "; " & Err.Description)
        processItemRequests = False
        Exit Function

    End Function

    ''' <summary>
    ''' Prints a payment-declined notice on every printer in gloMsgPrinterList. The notice shows the
    ''' order and check ids and the contact name and phone from the shared gloContact globals, not
    ''' from the request.
    ''' </summary>
    Public Function PrintPaymentDeclinedMsg(ByVal tenderID As Integer, ByVal cardIDStr As String) As Boolean
        On Error GoTo ErrorHandler
        Dim displayTxt As String
        Dim xmlReportElem, xmlCommandsElem As XmlElement
        Dim xdoc As XmlDocument
        Dim PrinterNum As Integer
        Dim i As Integer
        Dim printerArray() As String
        Dim xmlPrinterElem As XmlElement
        Dim xmlCurrElem As XmlElement
        Dim xmlPrintStyleElem As XmlElement

        displayTxt = LookupTenderDescription(tenderID) & " *****" & Right(cardIDStr, 4)

        ' The notice is its own XmlDocument with root PRINT; COMMANDS holds the print commands in
        ' order, while DOCTYPE and PRINTER sit beside it under PRINT.
        xdoc = New XmlDocument()
        xmlReportElem = xdoc.CreateElement("PRINT")
        xdoc.AppendChild(xmlReportElem)
        xmlCommandsElem = xdoc.CreateElement("COMMANDS")
        xmlReportElem.AppendChild(xmlCommandsElem)


        xmlCurrElem = xdoc.CreateElement("DOCTYPE")
        xmlCurrElem.InnerText = "2"
        xmlReportElem.AppendChild(xmlCurrElem)

        ' Kept in a variable so the loop at the end can rewrite its text for each printer.
        xmlPrinterElem = xdoc.CreateElement("PRINTER")
        xmlReportElem.AppendChild(xmlPrinterElem)

        xmlCurrElem = xdoc.CreateElement("SETCODEPAGE")
        xmlCommandsElem.AppendChild(xmlCurrElem)
        xmlCurrElem = xdoc.CreateElement("STOPJOURNAL")
        xmlCommandsElem.AppendChild(xmlCurrElem)
        xmlCurrElem = xdoc.CreateElement("STOPJOURNAL")
        xmlCommandsElem.AppendChild(xmlCurrElem)

        xmlPrintStyleElem = xdoc.CreateElement("PRINTSTYLE")
        xmlCurrElem = xdoc.CreateElement("CPI")
        xmlCurrElem.InnerText = "0"
        xmlPrintStyleElem.AppendChild(xmlCurrElem)
        xmlCurrElem = xdoc.CreateElement("STYLE")
        xmlCurrElem.InnerText = "7"
        xmlPrintStyleElem.AppendChild(xmlCurrElem)
        xmlCommandsElem.AppendChild(xmlPrintStyleElem)


        xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
        xmlCurrElem.InnerText = "ATTENTION!"
        xmlCommandsElem.AppendChild(xmlCurrElem)
        xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
        xmlCurrElem.InnerText = ""
        xmlCommandsElem.AppendChild(xmlCurrElem)

        ' A second PRINTSTYLE separates the banner line from the body lines that follow.
        xmlPrintStyleElem = xdoc.CreateElement("PRINTSTYLE")
        xmlCurrElem = xdoc.CreateElement("CPI")
        xmlCurrElem.InnerText = "1"
        xmlPrintStyleElem.AppendChild(xmlCurrElem)
        xmlCurrElem = xdoc.CreateElement("STYLE")
        xmlCurrElem.InnerText = "1"
        xmlPrintStyleElem.AppendChild(xmlCurrElem)
        xmlCommandsElem.AppendChild(xmlPrintStyleElem)

        xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
        xmlCurrElem.InnerText = "PAYMENT DECLINED!"
        xmlCommandsElem.AppendChild(xmlCurrElem)
        xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
        xmlCurrElem.InnerText = ""
        xmlCommandsElem.AppendChild(xmlCurrElem)

        xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
        xmlCurrElem.InnerText = "ONLINE ORDER " & currOrderID
        xmlCommandsElem.AppendChild(xmlCurrElem)
        xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
        xmlCurrElem.InnerText = "CHECK " & currCheckIDString
        xmlCommandsElem.AppendChild(xmlCurrElem)


        xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
        xmlCurrElem.InnerText = "PATRON INFO"
        xmlCommandsElem.AppendChild(xmlCurrElem)
        xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
        xmlCurrElem.InnerText = gloContactFirstName & " " & gloContactLastName
        xmlCommandsElem.AppendChild(xmlCurrElem)
        xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
        xmlCurrElem.InnerText = gloContactPhone1
        xmlCommandsElem.AppendChild(xmlCurrElem)

        'Footer
        xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
        xmlCurrElem.InnerText = ""
        xmlCommandsElem.AppendChild(xmlCurrElem)
        xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
        xmlCurrElem.InnerText = ""
        xmlCommandsElem.AppendChild(xmlCurrElem)
        xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
        xmlCurrElem.InnerText = ""
        xmlCommandsElem.AppendChild(xmlCurrElem)
        xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
        xmlCurrElem.InnerText = ""
        xmlCommandsElem.AppendChild(xmlCurrElem)

        xmlCurrElem = xdoc.CreateElement("POSTLINEFEEDS")
        xmlCurrElem.InnerText = "3"
        xmlCommandsElem.AppendChild(xmlCurrElem)
        xmlCurrElem = xdoc.CreateElement("LINEFEED")
        xmlCurrElem.InnerText = "1"
        xmlCommandsElem.AppendChild(xmlCurrElem)
        xmlCurrElem = xdoc.CreateElement("CUT")
        xmlCurrElem.InnerText = "PARTIAL"
        xmlCommandsElem.AppendChild(xmlCurrElem)
        xmlCurrElem = xdoc.CreateElement("POSTLINEFEEDS")
        xmlCurrElem.InnerText = "1"
        xmlCommandsElem.AppendChild(xmlCurrElem)

        ' Microsoft.VisualBasic.Split returns a one-element array holding "" for an empty list, so
        ' an empty gloMsgPrinterList still makes one pass with an empty printer entry.
        printerArray = Split(gloMsgPrinterList, ",")

        For i = LBound(printerArray) To UBound(printerArray)
            PrinterNum = Helpers.CIntSafe(Trim(printerArray(i)), m_report, "clsAlohaCheck.PrintPaymentDeclinedMsg")
            ' "3, 7" prints twice: PRINTER is set to 3 and the document sent, then to 7 and sent
            ' again; Trim removes the blank after the comma.
            xmlPrinterElem.InnerText = CStr(PrinterNum)
            ' OuterXml is taken after PRINTER is updated, so each printer receives its own copy.
            Call gloAlohaPrintCmd.PrintStream(xdoc.OuterXml)
        Next i
        Return True

' Return True precedes this label, so only an error arrives here.
ErrorHandler:
        reportErr(9, "Aloha Order Bridge: PrintPaymentDeclinedMsg:" & Err.Description)
        Return False

    End Function
    ''' <summary>
    ''' Builds the same style of notice for an item that could not be ordered, with the item's
    ''' description in upper case, then prints a copy on every configured printer. Any exception,
    ''' including a Nothing itemDesc at ToUpper, is reported with code 10 and returns False.
    ''' </summary>
    Public Function PrintUnavailableItemMsg(ByVal itemID As Integer, ByVal itemDesc As String, ByVal itemQty As Integer) As Boolean
        Dim xmlReportElem, xmlCommandsElem As XmlElement
        Dim xdoc As XmlDocument
        Dim PrinterNum As Integer
        Dim i As Integer
        Dim printerArray() As String
        Dim xmlPrinterElem As XmlElement
        Dim xmlCurrElem As XmlElement
        Dim xmlPrintStyleElem As XmlElement


        Try
            xdoc = New XmlDocument()
            xmlReportElem = xdoc.CreateElement("PRINT")
            xdoc.AppendChild(xmlReportElem)
            xmlCommandsElem = xdoc.CreateElement("COMMANDS")
            xmlReportElem.AppendChild(xmlCommandsElem)


            xmlCurrElem = xdoc.CreateElement("DOCTYPE")
            xmlCurrElem.InnerText = "2"
            xmlReportElem.AppendChild(xmlCurrElem)

            xmlPrinterElem = xdoc.CreateElement("PRINTER")
            xmlReportElem.AppendChild(xmlPrinterElem)

            xmlCurrElem = xdoc.CreateElement("SETCODEPAGE")
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("STOPJOURNAL")
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("STOPJOURNAL")
            xmlCommandsElem.AppendChild(xmlCurrElem)

            xmlPrintStyleElem = xdoc.CreateElement("PRINTSTYLE")
            xmlCurrElem = xdoc.CreateElement("CPI")
            xmlCurrElem.InnerText = "0"
            xmlPrintStyleElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("STYLE")
            xmlCurrElem.InnerText = "7"
            xmlPrintStyleElem.AppendChild(xmlCurrElem)
            xmlCommandsElem.AppendChild(xmlPrintStyleElem)


            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = "ATTENTION!"
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = ""
            xmlCommandsElem.AppendChild(xmlCurrElem)

            xmlPrintStyleElem = xdoc.CreateElement("PRINTSTYLE")
            xmlCurrElem = xdoc.CreateElement("CPI")
            xmlCurrElem.InnerText = "1"
            xmlPrintStyleElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("STYLE")
            xmlCurrElem.InnerText = "1"
            xmlPrintStyleElem.AppendChild(xmlCurrElem)
            xmlCommandsElem.AppendChild(xmlPrintStyleElem)

            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = "UNAVAILABLE ITEM ORDERED!"
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = ""
            xmlCommandsElem.AppendChild(xmlCurrElem)

            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = itemDesc.ToUpper()
            xmlCommandsElem.AppendChild(xmlCurrElem)
            ' The quantity line appears only for 2 or more; a quantity of 1 or less prints the
            ' description alone.
            If itemQty > 1 Then
                xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
                xmlCurrElem.InnerText = "QTY ORDERED: " & itemQty.ToString
                xmlCommandsElem.AppendChild(xmlCurrElem)
            End If
            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = ""
            xmlCommandsElem.AppendChild(xmlCurrElem)

            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = "ONLINE ORDER " & currOrderID
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = "CHECK " & currCheckIDString
            xmlCommandsElem.AppendChild(xmlCurrElem)

            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = "PATRON INFO"
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = gloContactFirstName & " " & gloContactLastName
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = gloContactPhone1
            xmlCommandsElem.AppendChild(xmlCurrElem)

            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = ""
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = ""
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = ""
            xmlCommandsElem.AppendChild(xmlCurrElem)

            xmlCurrElem = xdoc.CreateElement("POSTLINEFEEDS")
            xmlCurrElem.InnerText = "3"
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("LINEFEED")
            xmlCurrElem.InnerText = "1"
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("CUT")
            xmlCurrElem.InnerText = "PARTIAL"
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("POSTLINEFEEDS")
            xmlCurrElem.InnerText = "1"
            xmlCommandsElem.AppendChild(xmlCurrElem)

            printerArray = Split(gloMsgPrinterList, ",")

            For i = LBound(printerArray) To UBound(printerArray)
                PrinterNum = Helpers.CIntSafe(Trim(printerArray(i)), m_report, "clsAlohaCheck.PrintUnavailableMsg")
                xmlPrinterElem.InnerText = CStr(PrinterNum)
                Call gloAlohaPrintCmd.PrintStream(xdoc.OuterXml)
            Next i
            Return True

        Catch exc As Exception
            reportErr(10, "Aloha Order Bridge: PrintUnavailableItemMsg:" & Err.Description)
            Return False
        End Try


    End Function
    ''' <summary>
    ''' Notice that an item could not be added, listing its modifiers below the item description.
    ''' MOD_WITH modifiers are left out, and so is any modifier whose MODCODE or ITEMID does not
    ''' parse.
    ''' </summary>
    Public Function PrintModRequirementFailMsg(ByVal itemDesc As String, ByVal modList As XmlNodeList) As Boolean
        Dim xmlReportElem, xmlCommandsElem As XmlElement
        Dim xdoc As XmlDocument
        Dim PrinterNum As Integer
        Dim i As Integer
        Dim printerArray() As String
        Dim xmlPrinterElem As XmlElement
        Dim xmlCurrElem As XmlElement
        Dim xmlPrintStyleElem As XmlElement
        Dim xelModItem As XmlElement
        Dim modItemDesc As String
        Dim modCode As String
        Dim modCodeNum As Integer
        Dim modItemID As String
        Dim modItemNum As Integer

        Try
            xdoc = New XmlDocument()
            xmlReportElem = xdoc.CreateElement("PRINT")
            xdoc.AppendChild(xmlReportElem)
            xmlCommandsElem = xdoc.CreateElement("COMMANDS")
            xmlReportElem.AppendChild(xmlCommandsElem)


            xmlCurrElem = xdoc.CreateElement("DOCTYPE")
            xmlCurrElem.InnerText = "2"
            xmlReportElem.AppendChild(xmlCurrElem)

            xmlPrinterElem = xdoc.CreateElement("PRINTER")
            xmlReportElem.AppendChild(xmlPrinterElem)

            xmlCurrElem = xdoc.CreateElement("SETCODEPAGE")
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("STOPJOURNAL")
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("STOPJOURNAL")
            xmlCommandsElem.AppendChild(xmlCurrElem)

            xmlPrintStyleElem = xdoc.CreateElement("PRINTSTYLE")
            xmlCurrElem = xdoc.CreateElement("CPI")
            xmlCurrElem.InnerText = "0"
            xmlPrintStyleElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("STYLE")
            xmlCurrElem.InnerText = "7"
            xmlPrintStyleElem.AppendChild(xmlCurrElem)
            xmlCommandsElem.AppendChild(xmlPrintStyleElem)


            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = "ATTENTION!"
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = ""
            xmlCommandsElem.AppendChild(xmlCurrElem)

            xmlPrintStyleElem = xdoc.CreateElement("PRINTSTYLE")
            xmlCurrElem = xdoc.CreateElement("CPI")
            xmlCurrElem.InnerText = "1"
            xmlPrintStyleElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("STYLE")
            xmlCurrElem.InnerText = "1"
            xmlPrintStyleElem.AppendChild(xmlCurrElem)
            xmlCommandsElem.AppendChild(xmlPrintStyleElem)

            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = "ONLINE ORDERING ERROR"
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = "CANNOT ADD THIS ITEM"
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = ""
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = itemDesc.ToUpper()
            xmlCommandsElem.AppendChild(xmlCurrElem)

            modItemDesc = String.Empty

            ' For modifiers coded WITH, NO and EXTRA only the NO and EXTRA descriptions are
            ' printed.
            For i = 0 To modList.Count - 1

                xelModItem = modList.Item(i)
                modCode = ""
                Try
                    modCode = Trim(xelModItem.GetAttribute("MODCODE"))
                    modCodeNum = CInt(modCode)
                    If modCodeNum = AlohaInterface.ModCodeType.MOD_WITH Then
                        Continue For
                    End If
                Catch exc As Exception
                    ' An unparsable MODCODE skips the modifier silently; nothing is reported.
                    Continue For
                End Try

                modItemID = ""
                Try
                    modItemID = Trim(xelModItem.GetAttribute("ITEMID"))

                    modItemNum = CInt(modItemID)

                    ' LookupItemDescription returns its not-found text instead of throwing, so a
                    ' missing item prints that text rather than being skipped.
                    modItemDesc = LookupItemDescription(modItemNum)

                Catch exc As Exception
                    Continue For
                End Try

                xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
                xmlCurrElem.InnerText = modItemDesc.ToUpper()
                xmlCommandsElem.AppendChild(xmlCurrElem)


            Next i
            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = ""
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = "ONLINE ORDER " & currOrderID
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = "CHECK " & currCheckIDString
            xmlCommandsElem.AppendChild(xmlCurrElem)

            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = "PATRON INFO"
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = gloContactFirstName & " " & gloContactLastName
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = gloContactPhone1
            xmlCommandsElem.AppendChild(xmlCurrElem)


            'Footer
            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = ""
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = ""
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = ""
            xmlCommandsElem.AppendChild(xmlCurrElem)

            xmlCurrElem = xdoc.CreateElement("POSTLINEFEEDS")
            xmlCurrElem.InnerText = "3"
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("LINEFEED")
            xmlCurrElem.InnerText = "1"
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("CUT")
            xmlCurrElem.InnerText = "PARTIAL"
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("POSTLINEFEEDS")
            xmlCurrElem.InnerText = "1"
            xmlCommandsElem.AppendChild(xmlCurrElem)

            printerArray = Split(gloMsgPrinterList, ",")

            For i = LBound(printerArray) To UBound(printerArray)
                PrinterNum = Helpers.CIntSafe(Trim(printerArray(i)), m_report, "clsAlohaCheck.PrintModRequirementFailMsg")

                xmlPrinterElem.InnerText = CStr(PrinterNum)
                Call gloAlohaPrintCmd.PrintStream(xdoc.OuterXml)
            Next i
            Return True

        Catch exc As Exception
            reportErr(10, "Aloha Order Bridge: PrintModRequirementFailMsg:" & Err.Description)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Same layout and modifier filtering as PrintModRequirementFailMsg, differing only in the
    ''' context strings of its reports; a change to one layout needs the same change in the other.
    ''' </summary>
    Public Function PrintModNotAllowedMsg(ByVal itemDesc As String, ByVal modList As XmlNodeList) As Boolean
        Dim xmlReportElem, xmlCommandsElem As XmlElement
        Dim xdoc As XmlDocument
        Dim PrinterNum As Integer
        Dim i As Integer
        Dim printerArray() As String
        Dim xmlPrinterElem As XmlElement
        Dim xmlCurrElem As XmlElement
        Dim xmlPrintStyleElem As XmlElement
        Dim xelModItem As XmlElement
        Dim modItemDesc As String
        Dim modCode As String
        Dim modCodeNum As Integer
        Dim modItemID As String
        Dim modItemNum As Integer


        Try
            xdoc = New XmlDocument()
            xmlReportElem = xdoc.CreateElement("PRINT")
            xdoc.AppendChild(xmlReportElem)
            xmlCommandsElem = xdoc.CreateElement("COMMANDS")
            xmlReportElem.AppendChild(xmlCommandsElem)


            xmlCurrElem = xdoc.CreateElement("DOCTYPE")
            xmlCurrElem.InnerText = "2"
            xmlReportElem.AppendChild(xmlCurrElem)

            xmlPrinterElem = xdoc.CreateElement("PRINTER")
            xmlReportElem.AppendChild(xmlPrinterElem)

            xmlCurrElem = xdoc.CreateElement("SETCODEPAGE")
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("STOPJOURNAL")
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("STOPJOURNAL")
            xmlCommandsElem.AppendChild(xmlCurrElem)

            xmlPrintStyleElem = xdoc.CreateElement("PRINTSTYLE")
            xmlCurrElem = xdoc.CreateElement("CPI")
            xmlCurrElem.InnerText = "0"
            xmlPrintStyleElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("STYLE")
            xmlCurrElem.InnerText = "7"
            xmlPrintStyleElem.AppendChild(xmlCurrElem)
            xmlCommandsElem.AppendChild(xmlPrintStyleElem)


            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = "ATTENTION!"
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = ""
            xmlCommandsElem.AppendChild(xmlCurrElem)

            xmlPrintStyleElem = xdoc.CreateElement("PRINTSTYLE")
            xmlCurrElem = xdoc.CreateElement("CPI")
            xmlCurrElem.InnerText = "1"
            xmlPrintStyleElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("STYLE")
            xmlCurrElem.InnerText = "1"
            xmlPrintStyleElem.AppendChild(xmlCurrElem)
            xmlCommandsElem.AppendChild(xmlPrintStyleElem)

            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = "ONLINE ORDERING ERROR"
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = "CANNOT ADD THIS ITEM"
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = ""
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = itemDesc.ToUpper()
            xmlCommandsElem.AppendChild(xmlCurrElem)

            modItemDesc = String.Empty

            For i = 0 To modList.Count - 1

                xelModItem = modList.Item(i)
                modCode = ""
                Try
                    modCode = Trim(xelModItem.GetAttribute("MODCODE"))
                    modCodeNum = CInt(modCode)
                    If modCodeNum = AlohaInterface.ModCodeType.MOD_WITH Then
                        Continue For
                    End If
                Catch exc As Exception
                    Continue For
                End Try

                modItemID = ""
                Try
                    modItemID = Trim(xelModItem.GetAttribute("ITEMID"))

                    modItemNum = CInt(modItemID)

                    modItemDesc = LookupItemDescription(modItemNum)

                Catch exc As Exception
                    Continue For
                End Try

                xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
                xmlCurrElem.InnerText = modItemDesc.ToUpper()
                xmlCommandsElem.AppendChild(xmlCurrElem)


            Next i
            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = ""
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = "ONLINE ORDER " & currOrderID
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = "CHECK " & currCheckIDString
            xmlCommandsElem.AppendChild(xmlCurrElem)

            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = "PATRON INFO"
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = gloContactFirstName & " " & gloContactLastName
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = gloContactPhone1
            xmlCommandsElem.AppendChild(xmlCurrElem)


            'Footer
            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = ""
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = ""
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("PRINTCENTERED")
            xmlCurrElem.InnerText = ""
            xmlCommandsElem.AppendChild(xmlCurrElem)

            xmlCurrElem = xdoc.CreateElement("POSTLINEFEEDS")
            xmlCurrElem.InnerText = "3"
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("LINEFEED")
            xmlCurrElem.InnerText = "1"
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("CUT")
            xmlCurrElem.InnerText = "PARTIAL"
            xmlCommandsElem.AppendChild(xmlCurrElem)
            xmlCurrElem = xdoc.CreateElement("POSTLINEFEEDS")
            xmlCurrElem.InnerText = "1"
            xmlCommandsElem.AppendChild(xmlCurrElem)

            printerArray = Split(gloMsgPrinterList, ",")

            For i = LBound(printerArray) To UBound(printerArray)
                PrinterNum = Helpers.CIntSafe(Trim(printerArray(i)), m_report, "clsAloha.PrintModNotAllowedMsg")

                xmlPrinterElem.InnerText = CStr(PrinterNum)
                Call gloAlohaPrintCmd.PrintStream(xdoc.OuterXml)
            Next i
            Return True

        Catch exc As Exception
            reportErr(10, "Aloha Order Bridge: PrintModNotAllowedMsg:" & Err.Description)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Applies each payment of the ADDTENDER list and polls the POS until it is approved, declined
    ''' or timed out.
    ''' </summary>
    Public Function processAddTenders(ByVal addList As XmlNodeList, ByRef paymentMsg As String) As Boolean


        ' Each ADDTENDER is applied with ApplyPayment and then polled with GetPaymentStatus. A
        ' decline or timeout counts a tender error and prints a declined notice but leaves the
        ' result True; only a thrown error returns False, and it also logs the terminal out.
        ' Payments applied before a failure stay on the check.
        Dim xelAddTender As XmlElement
        Dim paymentID, tenderID, payStatus, timeOutCounter As Integer
        Dim cardID As String
        Dim tenderIDStr As String
        Dim amtStr As String
        Dim amt As Double
        Dim checkSubtotal, checkTaxes As Double
        Dim secCode As String, expDate As String, invoice As String

        Dim tipAmt As Double
        Dim strTipAmt As String

        Dim processTender As Boolean
        timeOutCounter = 0

        cardID = String.Empty
        expDate = String.Empty
        secCode = String.Empty
        invoice = String.Empty
        ' Starts True and is changed only by the three error handlers at the end.
        processAddTenders = True

        For i As Integer = 0 To addList.Count - 1
            xelAddTender = addList.ItemOf(i)
            ' Each tender gets the whole approval timeout.
            timeOutCounter = 0

            tenderIDStr = ""
            ' Resume Next shields only the attribute read; CInt then runs under ErrorHandler, so a
            ' missing or non-numeric TENDERID ends the whole method with False.
            On Error Resume Next
            tenderIDStr = xelAddTender.GetAttribute("TENDERID")
            On Error GoTo ErrorHandler
            tenderID = CInt(tenderIDStr)
            amtStr = ""
            On Error Resume Next
            amtStr = xelAddTender.GetAttribute("AMOUNT")
            ' Without AMOUNT the tender pays the full check: subtotal 18.00 and tax 1.44 give an
            ' amount of 19.44.
            If Len(amtStr) > 0 Then
                reportDebug(4, "Found Tender Amount:" & amtStr)
                On Error GoTo AmtErrorHandler
                amt = CDbl(amtStr)
                ' Resume Next is back in force from here, so failures while reading TIP, CARDID or
                ' EXPDATE are skipped.
                On Error Resume Next
            Else
                reportDebug(4, "No Tender Amount Found - Getting Check Total.")
                gloAlohaCmd.GetCheckBalance(gloInterfaceCredentials.COMTermID, intCheckID)
                gloAlohaCmd.GetCheckTotal(intCheckID, checkSubtotal, checkTaxes)
                amt = checkSubtotal + checkTaxes
            End If

            strTipAmt = xelAddTender.GetAttribute("TIP")
            ' TIP "2.50" gives a tip of 2.5; a missing or non-numeric TIP gives 0.
            If IsNumeric(strTipAmt) Then
                tipAmt = CDbl(strTipAmt)
            Else
                tipAmt = 0
            End If

            ' With ENC_CARDDATA present, CARDID is not read, so cardID keeps the value from the
            ' previous ADDTENDER, or the empty string for the first one.
            If xelAddTender.HasAttribute("ENC_CARDDATA") Then
            Else
                cardID = xelAddTender.GetAttribute("CARDID")
            End If
            expDate = xelAddTender.GetAttribute("EXPDATE")
            ' From here to the end of the loop, errors from ApplyPayment or from status polling go
            ' to ApplyCardErrorHandler.
            On Error GoTo ApplyCardErrorHandler
            ' secCode and invoice were set to empty strings at the start and are passed as such.
            paymentID = gloAlohaCmd.ApplyPayment(gloInterfaceCredentials.COMTermID, intCheckID, tenderID, amt, tipAmt, cardID, expDate, secCode, invoice)

            ' The first status check happens 1000 ms after the payment is applied.
            Sleep(1000)
            processTender = False
            While processTender = False
                payStatus = gloAlohaCmd.GetPaymentStatus(gloInterfaceCredentials.COMTermID, paymentID)
                ' Each handled status leaves the status loop, and the next ADDTENDER is applied.
                Select Case payStatus
                    ' Status 1 counts as approved, 0 as still pending and -1 as declined; any
                    ' other value is polled again straight away without a pause.
                    Case 1
                        reportDebug(4, "Payment Approved")
                        ' Overwritten by each approved tender, so with several tenders it
                        ' describes the last one approved. Right gives the last four characters of
                        ' cardID, or all of them when it is shorter.
                        paymentMsg = "Payment: " & LookupTenderDescription(tenderID) & " *****" & Right(cardID, 4)
                        Exit While
                    Case 0
                        ' With gloPaymentApprovalTimeOut 30 the status is polled four times:
                        ' pending at counters 0, 10 and 20 each waits 10000 ms, and the fourth
                        ' poll at counter 30 fails the test and times out, about 31 seconds after
                        ' ApplyPayment.
                        If timeOutCounter < gloPaymentApprovalTimeOut Then
                            reportDebug(4, "Waiting for Payment Approval")
                            Sleep(10000)
                            timeOutCounter = timeOutCounter + 10
                        Else
                            processTender = True
                            ' A timeout raises TenderErrors and prints the notice but does not
                            ' change the return value.
                            Me.TenderErrors = Me.TenderErrors + 1
                            reportErr(1000, "Payment Approval Timeout", 0, "", 0, EventLogEntryType.Error)
                            PrintPaymentDeclinedMsg(tenderID, cardID)
                            Exit While
                        End If
                    Case -1
                        Me.TenderErrors = Me.TenderErrors + 1
                        reportErr(1001, "Payment NOT Approved", 0, "", 0, EventLogEntryType.Warning)
                        PrintPaymentDeclinedMsg(tenderID, cardID)
                        Exit While
                End Select
            End While
        Next
        Return processAddTenders
' Each handler counts a tender error, reports it with its own context, logs the terminal out and
' returns False. AddCheckToQS then still reads the balance and may close the check.
ErrorHandler:
        Me.TenderErrors = Me.TenderErrors + 1
        currRawErrNum = Err.Number
        reportErr(9, "clsAlohaCheck.processAddTenders() - TENDERID:" & Err.Description _
          & "#" & Hex(currRawErrNum))
        processAddTenders = False
        gloAlohaCmd.LogOut(gloInterfaceCredentials.COMTermID)
        Exit Function
AmtErrorHandler:
        Me.TenderErrors = Me.TenderErrors + 1
        currRawErrNum = Err.Number
        reportErr(9, "clsAlohaCheck.processAddTenders() - AMOUNT:" & Err.Description _
          & "#" & Hex(currRawErrNum))
        processAddTenders = False
        gloAlohaCmd.LogOut(gloInterfaceCredentials.COMTermID)
        Exit Function
ApplyCardErrorHandler:
        Me.TenderErrors = Me.TenderErrors + 1
        currRawErrNum = Err.Number
        reportErr(9, "clsAlohaCheck.processAddTenders() - APPLY TENDER :" & getAlohaErrNumAndText(currRawErrNum) & "TENDER ID:" & tenderID)
        processAddTenders = False
        gloAlohaCmd.LogOut(gloInterfaceCredentials.COMTermID)
        Exit Function
    End Function

    ''' <summary>
    ''' Applies each ADDCOMP with ApplyComp under the manager id from the credentials. Failures
    ''' count as tender errors, log the terminal out and return False; comps applied earlier stay on
    ''' the check.
    ''' </summary>
    Public Function processAddComps(ByRef addList As XmlNodeList) As Boolean
        Dim xelAddComp As XmlElement
        Dim compID As Integer
        Dim compIDStr As String
        Dim amtStr As String
        Dim amt As Double

        processAddComps = True

        For i As Integer = 0 To addList.Count - 1
            xelAddComp = addList.ItemOf(i)

            compIDStr = ""
            On Error Resume Next
            compIDStr = xelAddComp.GetAttribute("COMPID")
            On Error GoTo ErrorHandler
            ' A missing or non-numeric COMPID goes to ErrorHandler through CInt, ending the whole
            ' method.
            compID = CInt(compIDStr)

            amtStr = ""
            On Error Resume Next
            ' The amount attribute name comes from TAG_COMPAMT() rather than a literal.
            amtStr = xelAddComp.GetAttribute(TAG_COMPAMT())
            If Len(amtStr) > 0 Then
                reportDebug(4, "13Found COMP Amount:" & amtStr)
                On Error GoTo AmtErrorHandler
                amt = CDbl(amtStr)
                On Error Resume Next
            Else
                reportDebug(4, "No Comp Amount Found - Getting Check Total.")
                ' Without an amount the comp uses the value GetCheckBalance returns, whereas
                ' processAddTenders sums GetCheckTotal's subtotal and tax.
                amt = gloAlohaCmd.GetCheckBalance(gloInterfaceCredentials.COMTermID, intCheckID)
            End If

            On Error GoTo ApplyCompErrorHandler
            gloAlohaCmd.ApplyComp(gloInterfaceCredentials.COMTermID, gloInterfaceCredentials.COMManagerID, intCheckID, compID, amt, "", "")

        Next
        ' Leaves with the True set at the start when every comp was applied.
        Exit Function

ErrorHandler:
        currRawErrNum = Err.Number
        Me.TenderErrors = Me.TenderErrors + 1
        reportErr(9, "clsAlohaCheck.processAddComps() - COMPID:" & Err.Description _
          & "#" & Hex(currRawErrNum))
        processAddComps = False
        gloAlohaCmd.LogOut(gloInterfaceCredentials.COMTermID)
        Exit Function
AmtErrorHandler:
        currRawErrNum = Err.Number
        Me.TenderErrors = Me.TenderErrors + 1
        reportErr(9, "clsAlohaCheck.processAddComps() - AMOUNT:" & Err.Description _
          & "#" & Hex(currRawErrNum))
        processAddComps = False
        gloAlohaCmd.LogOut(gloInterfaceCredentials.COMTermID)
        Exit Function
ApplyCompErrorHandler:
        currRawErrNum = Err.Number
        Me.TenderErrors = Me.TenderErrors + 1
        ' An ApplyComp failure is reported twice: once labelled AMOUNT with the raw text, once as
        ' APPLY COMP with the decoded POS error.
        reportErr(9, "clsAlohaCheck.processAddComps() - AMOUNT:" & Err.Description _
          & "#" & Hex(currRawErrNum))
        reportErr(9, "clsAlohaCheck.processAddComps() - APPLY COMP:" & getAlohaErrNumAndText(currRawErrNum))
        processAddComps = False
        gloAlohaCmd.LogOut(gloInterfaceCredentials.COMTermID)
        Exit Function
    End Function

    ''' <summary>
    ''' Tenders are applied before comps. The result is False when either list failed.
    ''' </summary>
    Public Function processPaymentRequests(ByRef paymentRequests As XmlElement, ByRef paymentMsg As String) As Boolean
        ' Tenders are processed first, then comps; the comps run even when the tenders failed.
        ' paymentMsg comes from the tenders only.
        Dim AddTendersList, AddCompsList As XmlNodeList
        processPaymentRequests = True

        ' GetElementsByTagName finds ADDTENDER and ADDCOMP at any depth below paymentRequests.
        AddTendersList = paymentRequests.GetElementsByTagName("ADDTENDER")
        If AddTendersList.Count > 0 Then
            processPaymentRequests = processAddTenders(AddTendersList, paymentMsg)
        End If

        AddCompsList = paymentRequests.GetElementsByTagName("ADDCOMP")
        If AddCompsList.Count > 0 Then
            If Not processAddComps(AddCompsList) Then processPaymentRequests = False
        End If

    End Function

    ''' <summary>
    ''' Looks up the NAME of the order mode whose ID equals orderMode by walking the enumeration;
    ''' the result is an empty string when nothing matches or reading fails.
    ''' </summary>
    Private Function GetOrderModeDescription(ByRef orderMode As Integer) As String
        Dim currOrderModeID As Integer
        Dim orderModesEnum As IberLib53.IberEnum
        Dim orderModeObj As IberLib53.IberObject = Nothing
        Dim currOrderModeDesc As String = String.Empty
        Dim readObjects As Boolean = True

        ' HandleError turns any failure into readObjects = False and resumes at the next
        ' statement: a failing GetEnum skips First, and a failing Next ends the loop.
        On Error GoTo HandleError
        orderModesEnum = alohaDepot.GetEnum(17)
        If readObjects Then orderModeObj = orderModesEnum.First()



        ' The enumeration ends when First or Next throws or returns Nothing.
        While readObjects AndAlso Not orderModeObj Is Nothing
            ' Failures while reading ID or NAME go to ReportError instead, which reports and
            ' returns what has been found so far.
            On Error GoTo ReportError
            currOrderModeID = orderModeObj.GetLongVal("ID")
            If currOrderModeID = orderMode Then
                currOrderModeDesc = orderModeObj.GetStringVal("NAME")
                Exit While
            End If
            On Error GoTo HandleError
            orderModeObj = orderModesEnum.Next
        End While

        orderModesEnum = Nothing
        orderModeObj = Nothing

        GetOrderModeDescription = currOrderModeDesc
        Exit Function

HandleError:
        readObjects = False
        Resume Next

ReportError:

        reportErr(9, "Aloha Order Bridge:GetOrderModeDescription:" & Err.Description)
        ' The description is still empty here unless the NAME read itself succeeded before the
        ' failure.
        Return currOrderModeDesc

    End Function

    ''' <summary>
    ''' Assigns the loyalty number in gloContactLoyalty to the check and polls its status. Any
    ''' failure, including a thrown error or a timeout, adds an error item to the check through
    ''' AddEFreqErrorMsgToCheck; a badly formed value only produces a debug message.
    ''' </summary>
    Private Sub ProcessEFreqRequest()
        Dim status As Integer
        On Error GoTo ErrorHandler
        Dim errorFlag As Boolean
        Dim errmsg As String
        Dim paramString() As String
        Dim efreqnumber As String
        Dim TimeBegining As DateTime
        ' The value must split on "=" into exactly two parts: "EFREQ=12345" gives the number
        ' "12345", while "12345" or "A=B=C" is treated as bad format.
        paramString = gloContactLoyalty.Split("="c)
        errmsg = String.Empty
        errorFlag = False
        efreqnumber = String.Empty
        If paramString.Length = 2 Then
            efreqnumber = paramString(1)

            If efreqnumber.Trim.Length > 0 Then
                WriteMessage("Ready to Assign E Freq Member" & efreqnumber.ToString)
                ' The assignment uses the login employee, the current table and check, and the
                ' number; the empty string and three zeros are fixed arguments.
                gloAlohaCmd.AssignEFreqMember(gloInterfaceCredentials.COMTermID, gloInterfaceCredentials.AlohaLogin.COMEmployeeID, intTableID, intCheckID, efreqnumber, String.Empty, 0, 0, 0)
                TimeBegining = Date.Now()
                'Poll the assignment status for up to 60 seconds
                Do While Date.Now.Subtract(TimeBegining).TotalSeconds < 60
                    ' Waits 3000 ms before each status read, so the 60-second window allows about
                    ' 20 reads.
                    System.Threading.Thread.Sleep(3000)
                    status = gloAlohaCmd.GetEFreqStatus(gloInterfaceCredentials.COMTermID, intCheckID)

                    ' Status 4 or 5 ends polling without error, 3 ends it with errorFlag set; any
                    ' other status keeps polling.
                    Select Case status
                        Case 4, 5
                            Exit Do
                        Case 3
                            errorFlag = True
                            Exit Do
                    End Select
                Loop
                ' After the loop, a status other than 3, 4 or 5 means the window ran out; it gets
                ' a message and the error flag. Status 3 has its flag already and no message.
                Select Case status
                    Case 3, 4, 5
                    Case Else
                        errmsg = "EFreq Assignment Failed; Last Status = " & status.ToString
                        errorFlag = True
                End Select
            End If
        Else
            ' A bad format only produces a debug message; errorFlag stays False, so no error item
            ' is added to the check.
            errmsg = "Bad Loyalty Data Format"
        End If

ReportResult:
        If errmsg <> String.Empty Then
            ' Messages go through reportDebug at level 10, so they are recorded only when
            ' gloDebugLevel is 10 or more.
            reportDebug(10, errmsg)
        End If
        If errorFlag Then
            AddEFreqErrorMsgToCheck(efreqnumber)
        End If
        Exit Sub

ErrorHandler:
        errorFlag = True
        errmsg = "clsAlohaCheck.ProcessEFreqRequest() " & Err.Description & "#" & Hex(currRawErrNum)
        WriteMessage("Error Assigning E Freq Member:" & errmsg.ToString)
        ' Resuming at ReportResult means a thrown error also ends with the error item on the
        ' check.
        Resume ReportResult

    End Sub

    ''' <summary>
    ''' Adds a separate item on the contact menu item carrying "Unable To Assign", the number when
    ''' there is one, and "LOYALTY # INVALID", then sends it with its own OrderItems call. Failures
    ''' are reported and not passed back to the caller.
    ''' </summary>
    Private Sub AddEFreqErrorMsgToCheck(ByVal efreqnumber As String)
        Try
            Dim currEntryID As Integer

            currEntryID = gloAlohaCmd.BeginItem(gloInterfaceCredentials.COMTermID, intCheckID, gloContactMenuItemID, "", 0)
            gloAlohaCmd.EndItem(gloInterfaceCredentials.COMTermID)
            gloAlohaCmd.ApplySpecialMessage(gloInterfaceCredentials.COMTermID, intCheckID, currEntryID, "Unable To Assign")
            If Not String.IsNullOrEmpty(efreqnumber) Then
                gloAlohaCmd.ApplySpecialMessage(gloInterfaceCredentials.COMTermID, intCheckID, currEntryID, efreqnumber)
            End If
            gloAlohaCmd.ApplySpecialMessage(gloInterfaceCredentials.COMTermID, intCheckID, currEntryID, "LOYALTY # INVALID")
            ' This OrderItems call is needed because the EFreq step runs after the main OrderItems
            ' call in AddCheckToQS.
            gloAlohaCmd.OrderItems(gloInterfaceCredentials.COMTermID, intTableID, gloInterfaceCredentials.orderMode)
        Catch ex As Exception
            reportErr(9, "Aloha Order Bridge: AddEFreqErrorMsgToCheck:" & Err.Description)
        End Try

    End Sub

#Region "Main QS Record Routine"
    ''' <summary>
    ''' Creates or reopens one check from checkRequest and returns the overall status. Each later
    ''' stage runs only while addCheckSucceeded is True, and most failures before the check exists
    ''' log out and return False at once. The response ADDCHECK element is appended before anything
    ''' can fail, so counters and errors reach the caller on every path.
    ''' </summary>
    Public Function AddCheckToQS(ByVal checkRequest As XmlElement, _
     ByVal currTableID As Integer, _
     ByVal currCheckID As Integer, _
     ByVal inFOHMode As Boolean) As Boolean

        Dim loginResult As Boolean
        Dim orderNumber As String
        Dim attrValue As String = String.Empty
        Dim checkBalance As Double
        Dim balanceAfterPayments As Double
        Dim checkSubTotal, checkTax, checkTotal As Double
        Dim retry As Integer

        Dim ContactList As XmlNodeList
        Dim DeliveryList As XmlNodeList
        Dim MemberInfoList As XmlNodeList
        Dim itemRequestsList As XmlNodeList = Nothing
        Dim PaymentRequestList As XmlNodeList
        Dim currOrderIDStr As String = String.Empty
        Dim preOrderMode As Integer
        Dim paymentMsg As String
        Dim checkoutPrompt As String
        Dim readyTimeNote As String
        Dim orderNote As String
        Dim checkoutNote As String
        Dim currCheckIDStr As String = String.Empty
        Dim tableDesc As String
        Dim fileName As String
        Dim tmpLockFileName As String

        Dim xdoc As XmlDocument = Nothing

        Dim xeltCustomChitItemRequests As XmlElement = Nothing
        Dim xeltCustomChitChecksList As XmlElement = Nothing
        Dim xeltCustomChitCheck As XmlElement = Nothing
        Dim xeltImportedContact As XmlElement

        checkBalance = 0
        balanceAfterPayments = 0

        ' Shared flags are reset for each request so values from the previous check do not leak
        ' into this one.
        gloHasDeliveryElem = False
        gloHasContactElem = False
        gloHasMemberElem = False

        ' gloItems gets a fresh list for every check.
        gloItems = New ArrayList
        Dim errLine As Integer

        ' ErrorHandler reports the errLine step reached; errLine starts again at 1 once the check
        ' exists, so the same step number means different places before and after that point.
        On Error GoTo ErrorHandler
        errLine = 1

        ' The custom chit document exists only for gloCustomChit "ACTIVE" or "SYRERIO1" in any
        ' letter case; later code tests xdoc for Nothing to decide whether to fill it.
        If UCase(gloCustomChit) = "ACTIVE" Or UCase(gloCustomChit) = "SYRERIO1" Then
            xdoc = New XmlDocument
            xeltCustomChitChecksList = xdoc.CreateElement("CHECKREQUESTS")
            xdoc.AppendChild(xeltCustomChitChecksList)
        End If

        errLine = 2

        loginResult = False

        FOHMode = inFOHMode


        ' Counters start at 0 so ItemErrors, TenderErrors and GenErrors parse cleanly from the
        ' start.
        checkResponseElement = gloPOSResponse.CreateElement("ADDCHECK")
        checkResponseElement.SetAttribute("SYSTEMERRORS", 0)
        checkResponseElement.SetAttribute("ITEMERRORS", 0)
        checkResponseElement.SetAttribute("TENDERERRORS", 0)
        ' Appended immediately, so even an early Return False leaves this check's element, with
        ' its errors, in the response.
        gloPOSResponseElem.AppendChild(checkResponseElement)

        'Create and add Error element
        checkErrorsElement = gloPOSResponse.CreateElement("ERRORS")

        checkLogsElement = gloPOSResponse.CreateElement("LOGS")
        checkDebugsElement = gloPOSResponse.CreateElement("DEBUGS")
        ' Child order is LOGS, DEBUGS, ERRORS.
        checkResponseElement.AppendChild(checkLogsElement)
        checkResponseElement.AppendChild(checkDebugsElement)
        checkResponseElement.AppendChild(checkErrorsElement)


        checkErrorsElement.SetAttribute("COUNT", 0)
        checkDebugsElement.SetAttribute("COUNT", 0)
        checkLogsElement.SetAttribute("COUNT", 0)

        pricingResponseElement = gloPOSResponse.CreateElement("ITEMREQUESTS")


        errLine = 3

        If Not xdoc Is Nothing Then
            xeltCustomChitCheck = xdoc.CreateElement("ADDCHECK")
            xeltCustomChitChecksList.AppendChild(xeltCustomChitCheck)
            errLine = 4
            xeltCustomChitCheck.SetAttribute("EXTCHECKID", checkRequest.GetAttribute("EXTCHECKID"))
            errLine = 5
            xeltCustomChitCheck.SetAttribute("READY", checkRequest.GetAttribute("READYTIME"))
            errLine = 6
            On Error GoTo OrderModeErrorHandler
            ' A missing or non-numeric ORDERMODE fails here only in the chit path, through
            ' OrderModeErrorHandler, before any login happens.
            xeltCustomChitCheck.SetAttribute("ORDERMODE", GetOrderModeDescription(CInt(checkRequest.GetAttribute("ORDERMODE"))))
            On Error GoTo ErrorHandler
            errLine = 7
            xeltCustomChitCheck.SetAttribute("ORDERID", checkRequest.GetAttribute("ORDERID"))
            xeltCustomChitItemRequests = xdoc.CreateElement("ITEMREQUESTS")
            xeltCustomChitCheck.AppendChild(xeltCustomChitItemRequests)
        Else
            xeltCustomChitChecksList = Nothing
        End If
        errLine = 8
        Dim loginEmployeeNode As XmlNode
        ' The attribute node tests whether LOGINEMPLOYEE is present; when it is absent or empty,
        ' gloInterfaceCredentials.AlohaLogin keeps whatever login the previous request left.
        loginEmployeeNode = checkRequest.SelectSingleNode("@LOGINEMPLOYEE")
        Dim currLoginEmpStr As String

        If Not loginEmployeeNode Is Nothing Then
            errLine = 9

            currLoginEmpStr = checkRequest.GetAttribute("LOGINEMPLOYEE")
            If Len(currLoginEmpStr) > 0 Then


                errLine = 10
                ' Logins are cached per employee string in gloAlohaLoginDictionary, so the
                ' ClockedIn state of an employee persists across checks.
                If gloAlohaLoginDictionary.ContainsKey(currLoginEmpStr) Then
                    gloInterfaceCredentials.AlohaLogin = DirectCast(gloAlohaLoginDictionary.Item(currLoginEmpStr), clsAlohaLogin)
                Else


                    errLine = 11
                    Dim tmpAlohaCredentials As New clsAlohaLogin

                    ' A new login takes its employee id from LOGINEMPLOYEE and its job code from
                    ' LOGINJOBCODE, both parsed with CIntSafe.
                    tmpAlohaCredentials.COMEmployeeID = Helpers.CIntSafe(currLoginEmpStr, m_report, "clsAlohaCheck.AddCheckToQS-loginEmployeeID")
                    tmpAlohaCredentials.COMEmployeeJobCode = Helpers.CIntSafe(checkRequest.GetAttribute("LOGINJOBCODE"), m_report, "clsAlohaCheck.AddCheckToQS-JobCode")

                    ' dont set "Clocked" until we actually add this Op to Aloha Check
                    gloAlohaLoginDictionary.Add(currLoginEmpStr, tmpAlohaCredentials)
                    gloInterfaceCredentials.AlohaLogin = tmpAlohaCredentials

                End If
            End If
        End If


        ' Errors while reading EXTCHECKID and ORDERID go to ExtCheckIDErrorHandler, which logs out
        ' and returns False.
        On Error GoTo ExtCheckIDErrorHandler
        attrValue = checkRequest.GetAttribute("EXTCHECKID")

        If Len(attrValue) > 0 Then

            orderNumber = attrValue
        Else
            orderNumber = ""
        End If
        checkResponseElement.SetAttribute("EXTCHECKID", orderNumber)
        strExtSysCheckID = orderNumber
        currOrderIDStr = checkRequest.GetAttribute("ORDERID")
        currOrderID = currOrderIDStr
        ' ORDERID is also copied to the shared gloOnlineOrderID and to currOrderID, which the
        ' notice chits print.
        gloOnlineOrderID = currOrderIDStr

        If VarType(currOrderIDStr) = vbString Then
            checkResponseElement.SetAttribute("ORDERID", currOrderIDStr)
        End If
        On Error GoTo OrderModeAttributeErrorHandler
        attrValue = checkRequest.GetAttribute("ORDERMODE")

        If Len(attrValue) > 0 Then
            ' An empty ORDERMODE means order mode 0; a non-numeric one fails through
            ' OrderModeAttributeErrorHandler.
            preOrderMode = CInt(attrValue)
        Else
            preOrderMode = 0
        End If
        gloInterfaceCredentials.orderMode = preOrderMode

        ' Resume Next covers the optional attributes from here until the login handler is
        ' installed.
        On Error Resume Next
        attrValue = ""
        attrValue = checkRequest.GetAttribute("PRICEONLY")
        gloInterfaceCredentials.PriceOnly = False
        ' Any non-empty PRICEONLY value, "N" included, turns on price-only mode.
        If Len(attrValue) > 0 Then
            ' The response gets the pricing element only in price-only mode; later stages skip
            ' contact, kitchen, payment and printing work and void the check at the end.
            gloInterfaceCredentials.PriceOnly = True
            checkResponseElement.AppendChild(pricingResponseElement)
        End If
        gloOrderOrigin = checkRequest.GetAttribute("ORIGINATINGDEVICE")
        On Error Resume Next
        orderNote = ""
        orderNote = checkRequest.GetAttribute("NOTE")
        checkoutNote = ""
        checkoutNote = checkRequest.GetAttribute("CHECKOUTNOTE")
        If checkoutNote.Length > 0 Then
            'Note we filter this to allow only exact change msg to be set for 3rd party check into Aloha
            checkoutPrompt = checkRequest.GetAttribute("CHECKOUTNOTEPOSPROMPT")
            ' The prompt is joined in front of the note with one space: prompt "P" and note "N"
            ' give "P N"; a missing prompt leaves a leading space.
            checkoutNote = checkoutPrompt & " " & checkoutNote
        End If
        Dim promotiontext As String = String.Empty
        promotiontext = checkRequest.GetAttribute("PROMOTIONS")
        If promotiontext.Length > 0 Then
            ' VB string literals have no escapes, so each "\n" here is a backslash followed by n,
            ' not a line break.
            checkoutNote = checkoutNote & "\n*********" & promotiontext & "\n*********"
        End If

        readyTimeNote = ""
        readyTimeNote = checkRequest.GetAttribute("READYTIME")

        Dim addCheckSucceeded As Boolean = False
        Dim addDeliverySucceeded As Boolean = False
        addCheckSucceeded = True
        addDeliverySucceeded = True 'This is never changed to false 

        ' addCheckSucceeded is the overall status from here on. Delivery, member info, items and
        ' payments all overwrite it, and each later block runs only while it is True.
        If addCheckSucceeded AndAlso addDeliverySucceeded Then
            ' Login failures are handled by LoginErrorHandler, which may resume and retry the
            ' LogIn call.
            On Error GoTo LoginErrorHandler
            ' The login password is passed only when one is configured for the employee; otherwise
            ' an empty string is sent.
            If Len(gloInterfaceCredentials.AlohaLogin.COMEmployeeLoginPassword) > 0 Then
                gloAlohaCmd.LogIn(gloInterfaceCredentials.COMTermID, gloInterfaceCredentials.AlohaLogin.COMEmployeeID, gloInterfaceCredentials.AlohaLogin.COMEmployeeLoginPassword, "")
            Else
                gloAlohaCmd.LogIn(gloInterfaceCredentials.COMTermID, gloInterfaceCredentials.AlohaLogin.COMEmployeeID, "", "")
            End If
            Call Sleep(0)
            ' loginResult gates the normal LogOut at the end; the error handlers log out whether
            ' or not login happened.
            loginResult = True

            ' ClockIn errors go to ClockInFatalErrorHandler; the handler's code 8 case continues
            ' as if the clock-in had succeeded.
            On Error GoTo ClockInFatalErrorHandler ' If any error occurs go to this error handler.

            If Not gloInterfaceCredentials.AlohaLogin.ClockedIn Then
                'If not previously clocked in as evidenced by the persisted AlohaLogin array - then Clock In
                gloAlohaCmd.ClockIn(gloInterfaceCredentials.COMTermID, gloInterfaceCredentials.AlohaLogin.COMEmployeeJobCode)
                Call Sleep(0)
            End If

            'It is always best practice to set TableNum in aloha.ini to an existing Table Name, but we will make a new table if it does not exist.
            'Default tableNum is 1 so this isn't absolutely necessary

            tableDesc = orderNumber
            ' With a non-empty prefix the table description becomes prefix, space, order number:
            ' prefix "X" and order "A17" give "X A17".
            If gloAddExtOrderID Then
                ' From here until the next handler is set, errors go to
                ' BeginItemForDelPrintWithOrderMode, which reports them and resumes; without
                ' gloAddExtOrderID the clock-in handler stays active instead.
                On Error GoTo BeginItemForDelPrintWithOrderMode
                If Len(gloExtOrderAlohaItemDescPrefix) > 0 Then
                    tableDesc = gloExtOrderAlohaItemDescPrefix & " " & orderNumber
                End If
            End If

            Dim closeCheckCommand As Boolean = False
            Dim intTableNum As String
            ' closeCheckCommand becomes True when either TABLENUMBER or INTCHECKID is present and
            ' numeric.
            If checkRequest.HasAttribute("TABLENUMBER") Then
                intTableNum = checkRequest.GetAttribute("TABLENUMBER")
                If Not String.IsNullOrEmpty(intTableNum) _
                AndAlso IsNumeric(intTableNum) Then
                    ' The TABLENUMBER attribute should only be sent if one needs
                    ' to open a previously existing check instance in Aloha POS.
                    ' It is required to add payment to a check previously locked
                    ' by a mobile device anyway.
                    closeCheckCommand = True
                End If
            End If
            If checkRequest.HasAttribute("INTCHECKID") Then
                Dim intCheck As String
                intCheck = checkRequest.GetAttribute("INTCHECKID")
                If Not String.IsNullOrEmpty(intCheck) _
                AndAlso IsNumeric(intCheck) Then
                    ' The CHECKID is a unique identifier distinguishing each check
                    ' in Aloha POS. Unlike the TABLENUMBER it is guaranteed to be
                    ' unique. If included in XML request we just need to close it
                    closeCheckCommand = True
                End If
            End If

            On Error GoTo AddTableErrorHandler
            ' Table choice: a non-zero currTableID is used as is; otherwise a numeric TABLENUMBER
            ' opens that table, a CLOSECHECK without TABLENUMBER closes the check and returns, and
            ' a plain new order opens the configured table.
            If currTableID = 0 Then
                If closeCheckCommand Then
                    Dim varTableID As String
                    If checkRequest.HasAttribute("TABLENUMBER") Then
                        varTableID = checkRequest.GetAttribute("TABLENUMBER")
                        If Not String.IsNullOrEmpty(varTableID) _
                        AndAlso IsNumeric(varTableID) Then
                            ' Need to add this table to assign check to either 
                            ' a new empty or previously existing closed ONLINE
                            ' check.
                            If tableDesc.Trim.Length = 0 Then
                                ' An empty description becomes "Table " plus the table number, a
                                ' colon and the order id, such as "Table 12:98765".
                                tableDesc = String.Format("Table {0}:{1}", varTableID, currOrderIDStr)
                            End If
                            Me.intTableID = gloAlohaCmd.AddTable(gloInterfaceCredentials.COMTermID, gloInterfaceCredentials.QueueID, varTableID, tableDesc, 1)
                        End If
                    Else
                        If checkRequest.HasAttribute("CLOSECHECK") Then
                            On Error GoTo CloseCheckError
                            ' In this branch closeCheckCommand can only have come from a numeric
                            ' INTCHECKID, so the CInt here succeeds.
                            intCheckID = CInt(checkRequest.GetAttribute("INTCHECKID"))
                            ' It is not neccessary to create a complete proper check in Aloha POS
                            ' so just break processing and close check. 
                            ' This is the last Aloha call to commit our changes to the check and it closes it which is what we want. 
                            gloAlohaCmd.CloseCheck(gloInterfaceCredentials.COMTermID, intCheckID)
                            checkResponseElement.SetAttribute("INTCHECKID", intCheckID.ToString)

                            GetCheckDetailsElement = checkResponseElement.OwnerDocument.CreateElement("GETCHECKDETAILS")
                            GetCheckDetailsElement.SetAttribute("INTCHECKID", intCheckID.ToString)
                            checkResponseElement.AppendChild(GetCheckDetailsElement)

                            If loginResult Then
                                On Error GoTo LogoutErrorHandler
                                gloAlohaCmd.LogOut(gloInterfaceCredentials.COMTermID)
                            End If
                            ' This early return skips totals, payments, printing, the terminal
                            ' reset and the lock-file removal.
                            Return True
                        End If
                    End If
                Else
                    If tableDesc.Trim.Length = 0 Then
                        ' An empty description becomes "ONLINE:" plus the order id, and the table
                        ' number comes from the credentials rather than the request.
                        tableDesc = String.Format("ONLINE:{0}", currOrderIDStr)
                    End If
                    Me.intTableID = gloAlohaCmd.AddTable(gloInterfaceCredentials.COMTermID, gloInterfaceCredentials.QueueID, gloInterfaceCredentials.TableNum, tableDesc, 1)
                End If
            Else
                Me.intTableID = currTableID
            End If
            Call Sleep(0)

            If checkRequest.HasAttribute("INTCHECKID") AndAlso IsNumeric(checkRequest.GetAttribute("INTCHECKID")) Then
                ' the current check that we (may) already know about would/should
                ' match the one from incoming XML request
                currCheckID = CInt(checkRequest.GetAttribute("INTCHECKID"))
                If (Me.intTableID = 0) Then
                    ' we have a legacy or mobile order but we need to fetch its table number
                    ' from the '.csv' transaction file, given the current check id.
                    Me.intTableID = Helpers.LookupAlohaInternalTableIdFromInternalCheckId(currCheckID)
                End If
            End If

            On Error GoTo AddCheckErrorHandler
            ' A check id of 0 means a new check is added to the chosen table; otherwise the
            ' existing check is reused.
            If currCheckID = 0 Then
                intCheckID = gloAlohaCmd.AddCheck(gloInterfaceCredentials.COMTermID, Me.intTableID)
                ' The shared gloCheckID mirrors intCheckID in both branches.
                gloCheckID = intCheckID
            Else
                intCheckID = currCheckID
                gloCheckID = intCheckID
            End If
            On Error GoTo ErrorHandler

            errLine = 1
            reportLog("Order ID:" & currOrderID.ToString & " Order Name:" & tableDesc & " is Aloha Check ID:" & getExternalCheckID(intCheckID), True)
            Call Sleep(0)

            currCheckIDStr = getExternalCheckID(intCheckID)

            currCheckIDString = currCheckIDStr

            If closeCheckCommand Then
                ' The response INTCHECKID is the raw internal id when the request named an
                ' existing check, and the external id string otherwise.
                checkResponseElement.SetAttribute("INTCHECKID", intCheckID.ToString)
            Else
                checkResponseElement.SetAttribute("INTCHECKID", currCheckIDStr)
            End If
            GetCheckDetailsElement = checkResponseElement.OwnerDocument.CreateElement("GETCHECKDETAILS")
            GetCheckDetailsElement.SetAttribute("INTCHECKID", intCheckID.ToString)
            GetCheckDetailsElement.SetAttribute("ORDERID", getExternalCheckID(intCheckID))

            checkResponseElement.AppendChild(GetCheckDetailsElement)

            checkResponseElement.SetAttribute("ORDERID", getExternalCheckID(intCheckID))

            ' READYTIME, ORDERID and, when present, ORIGIN are stored on the check object itself.
            gloAlohaCmd.SetObjectAttribute(INTERNAL_CHECKS, intCheckID, "READYTIME", readyTimeNote)
            'This is necessary so OrderItems internal Algorithms can calculate when to print backup receipts.  Each backup receipt has it's own independent 
            'ready time. 
            gloAlohaCmd.SetObjectAttribute(INTERNAL_CHECKS, intCheckID, "ORDERID", checkRequest.GetAttribute("ORDERID"))
            If Not String.IsNullOrEmpty(gloOrderOrigin) Then
                gloAlohaCmd.SetObjectAttribute(INTERNAL_CHECKS, intCheckID, "ORIGIN", gloOrderOrigin)
            End If

            ' The chit copy always carries the external check id string.
            If Not xdoc Is Nothing Then xeltCustomChitCheck.SetAttribute("INTCHECKID", currCheckIDStr)
        End If

        If addCheckSucceeded And addDeliverySucceeded Then
            errLine = 2

            ' Contact data is handled here unless gloAddContactLast asks for it after OrderItems;
            ' price-only requests skip it either way.
            If Not gloInterfaceCredentials.PriceOnly And Not gloAddContactLast Then
                ContactList = checkRequest.GetElementsByTagName("CONTACT")
                If ContactList.Count > 0 Then

                    ' Only the first CONTACT element is used, and its read result becomes the
                    ' overall status.
                    addCheckSucceeded = readContactElem(ContactList(0))

                    If Not String.IsNullOrEmpty(gloContactFirstName) Then
                        gloAlohaCmd.SetObjectAttribute(INTERNAL_CHECKS, intCheckID, "FNAME", gloContactFirstName)
                    End If

                    If Not String.IsNullOrEmpty(gloContactLastName) Then
                        gloAlohaCmd.SetObjectAttribute(INTERNAL_CHECKS, intCheckID, "LNAME", gloContactLastName)
                    End If

                    If Not xdoc Is Nothing Then
                        ' ImportNode copies the request's contact element into the chit document,
                        ' since a node from one document cannot be appended to another.
                        xeltImportedContact = xeltCustomChitCheck.OwnerDocument.ImportNode(ContactList(0), True)
                        xeltCustomChitCheck.AppendChild(xeltImportedContact)
                    End If

                    If gloHasContactElem Then
                        If Not gloInterfaceCredentials.PriceOnly Then
                            ' The result of addContactDataToCheck is not used; its failures appear
                            ' only in the error counters and the ERRORS list.
                            addContactDataToCheck(intCheckID, orderNote, readyTimeNote, currOrderIDStr, checkoutNote)
                        End If
                    End If
                End If
            End If
        End If

        If addCheckSucceeded And addDeliverySucceeded Then
            errLine = 3

            DeliveryList = checkRequest.GetElementsByTagName("DELIVERY")
            If DeliveryList.Count > 0 Then
                ' Delivery results are stored in addCheckSucceeded; addDeliverySucceeded stays
                ' True throughout.
                addCheckSucceeded = readDeliveryElem(DeliveryList(0))

                ' Delivery data is added to the check only when gloAddDelDataToCheck is set and
                ' reading the DELIVERY element set gloHasDeliveryElem; its result overwrites the
                ' status.
                If Not gloInterfaceCredentials.PriceOnly And gloHasDeliveryElem Then
                    If gloAddDelDataToCheck Then
                        addCheckSucceeded = addDeliveryDataToCheck(intCheckID)
                    End If
                End If
            End If
        End If
        If addCheckSucceeded And addDeliverySucceeded Then
            errLine = 4
            MemberInfoList = checkRequest.GetElementsByTagName("MEMBERINFO")

            If MemberInfoList.Count > 0 Then
                ' Only the first MEMBERINFO element is read, and its result becomes the overall
                ' status.
                addCheckSucceeded = readMemberInfoElem(MemberInfoList(0))
            End If
        End If
        If addCheckSucceeded And addDeliverySucceeded Then
            errLine = 5
            itemRequestsList = checkRequest.GetElementsByTagName("ITEMREQUESTS")

            If itemRequestsList.Count > 0 Then
                ' xeltCustomChitItemRequests is Nothing when no chit document was built.
                addCheckSucceeded = processItemRequests(itemRequestsList(0), xeltCustomChitItemRequests)

                If addCheckSucceeded = False Then
                    gloAlohaCmd.GetCheckTotal(intCheckID, checkSubTotal, checkTax)
                    ' A failed item request is forgiven when the check already has a positive
                    ' subtotal: one item failing and one at 12.50 succeeding leaves 12.50 and
                    ' continues, while all items failing leaves 0 and stops.
                    If checkSubTotal > 0 Then
                        addCheckSucceeded = True
                    End If
                End If
            End If
        End If

        If addCheckSucceeded And Not FOHMode Then
            If Not gloInterfaceCredentials.PriceOnly _
            AndAlso Not itemRequestsList Is Nothing _
            AndAlso itemRequestsList.Count > 0 Then
                ' An OrderItems error sets addCheckSucceeded to False and resumes. Totals,
                ' payments and printing are then skipped and the result is False, though the items
                ' stay on the check.
                On Error GoTo OrderItemsErrorHandler
                ' OrderItems runs only outside FOH mode, outside price-only mode, and only when
                ' the request had an ITEMREQUESTS element.
                gloAlohaCmd.OrderItems(gloInterfaceCredentials.COMTermID, Me.intTableID, gloInterfaceCredentials.orderMode)
                On Error GoTo ErrorHandler
            End If
        End If
        If addCheckSucceeded And addDeliverySucceeded Then
            errLine = 6
            ' In contact-last mode the contact item is added after OrderItems has already run for
            ' the check.
            If Not gloInterfaceCredentials.PriceOnly And gloAddContactLast Then
                ContactList = checkRequest.GetElementsByTagName("CONTACT")
                If ContactList.Count > 0 Then
                    addCheckSucceeded = readContactElem(ContactList(0))

                    If Not xdoc Is Nothing Then
                        xeltImportedContact = xeltCustomChitCheck.OwnerDocument.ImportNode(ContactList(0), True)
                        xeltCustomChitCheck.AppendChild(xeltImportedContact)
                    End If

                    If gloHasContactElem Then
                        If Not gloInterfaceCredentials.PriceOnly Then
                            addContactDataToCheck(intCheckID, orderNote, readyTimeNote, currOrderIDStr, checkoutNote)
                        End If
                    End If
                End If
            End If
        End If


        If addCheckSucceeded And addDeliverySucceeded Then
            errLine = 7
            ' EFreq runs only when it is enabled and a loyalty value exists; addContactDataToCheck
            ' skips the loyalty message in that case.
            If gloEFreqEnabled AndAlso Len(gloContactLoyalty) > 0 Then
                ProcessEFreqRequest()
            End If
        End If

        errLine = 8
        If addCheckSucceeded Then
            checkBalance = gloAlohaCmd.GetCheckBalance(gloInterfaceCredentials.COMTermID, intCheckID)
        End If

        errLine = 9
        If addCheckSucceeded Then
            ' Same derivation as setCheckTotalsInResponse: subtotal plus tax, each written with
            ' two decimals.
            Call gloAlohaCmd.GetCheckTotal(intCheckID, checkSubTotal, checkTax)
            checkTotal = checkSubTotal + checkTax
            checkResponseElement.SetAttribute("POSCHECKSUBTOTAL", String.Format("{0:0.00}", checkSubTotal))
            checkResponseElement.SetAttribute("POSCHECKTAX", String.Format("{0:0.00}", checkTax))
            checkResponseElement.SetAttribute("POSCHECKTOTAL", String.Format("{0:0.00}", checkTotal))
        End If

        If gloInterfaceCredentials.PriceOnly Then
            checkResponseElement.SetAttribute("PRICEONLY", "Y")
        End If
        paymentMsg = String.Empty
        If addCheckSucceeded And addDeliverySucceeded Then


            If Not gloInterfaceCredentials.PriceOnly Then

                errLine = 10
                PaymentRequestList = checkRequest.GetElementsByTagName("PAYMENTREQUESTS")
                If PaymentRequestList.Count > 0 Then
                    ' The payment result overwrites the overall status.
                    addCheckSucceeded = processPaymentRequests(PaymentRequestList(0), paymentMsg)

                    ' The balance is read even when payments failed, so a check paid before a
                    ' later failure can still be closed.
                    balanceAfterPayments = gloAlohaCmd.GetCheckBalance(gloInterfaceCredentials.COMTermID, intCheckID)

                    errLine = 11

                    ' Close check if fully paid
                    If balanceAfterPayments > 0 Then

                    Else ' check is fully paid - so close - no more adding items.
                        ' A total of 19.44 paid with 19.44 leaves 0 and the check closes; paying
                        ' 10.00 leaves 9.44 and the check stays open.
                        gloAlohaCmd.CloseCheck(gloInterfaceCredentials.COMTermID, intCheckID)
                    End If
                End If
            End If

        End If
        If addCheckSucceeded And addDeliverySucceeded Then


            errLine = 12

            If Not gloInterfaceCredentials.PriceOnly Then
                If gloHasDeliveryElem Then
                    ' The delivery ticket prints only when a DELIVERY element was read.
                    printDeliveryTicket(orderNote, checkoutNote)
                End If
            End If
        End If
        If addCheckSucceeded And addDeliverySucceeded Then
            errLine = 13
            ' Only "SYRERIO1" sends a chit from here; "ACTIVE" builds the chit document but
            ' nothing in this method sends it.
            Select Case UCase(gloCustomChit)
                Case "SYRERIO1"
                    Dim MySyrerioChit As New clsSyreRioChit1
                    Call MySyrerioChit.CreateAndSend(currCheckIDStr, xeltCustomChitCheck, checkSubTotal, checkTax, checkTotal)
            End Select
        End If

        errLine = 14
        If addCheckSucceeded And Not gloInterfaceCredentials.PriceOnly Then
            ' PrintCheck runs only when gloPrintCheck is set and the request is not price-only.
            If gloPrintCheck Then
                Call gloAlohaCmd.PrintCheck(gloInterfaceCredentials.COMTermID, intCheckID)
            End If
        End If

        errLine = 15
        If addCheckSucceeded And gloInterfaceCredentials.PriceOnly Then
            ' A price-only check is voided and closed once its totals are in the response, so no
            ' priced check is left open.
            voidCheck(intCheckID)
        End If


        If loginResult Then
            ' A failed LogOut goes to LogoutErrorHandler, which returns False and skips the
            ' terminal reset and the lock-file removal.
            On Error GoTo LogoutErrorHandler
            gloAlohaCmd.LogOut(gloInterfaceCredentials.COMTermID)
        End If
        'Bug fix SF-10384: the order bridge puts a non-ascii character in the order number to clear the screen.
        If FOHMode Then
            ' The terminal is reset only in FOH mode.
            gloAlohaCmd.ResetTerminal(gloInterfaceCredentials.COMTermID)
        End If

        'Remove the lock file
        If Len(currCheckIDStr) > 0 Then
            tmpLockFileName = getLockFileName(currCheckIDStr)
            ' With IBERDIR "C:\X" and the lock file name "0020000F.OLK", the path is
            ' "C:\X\DATA\0020000F.OLK".
            fileName = Environ("IBERDIR") & "\DATA\" & tmpLockFileName

            On Error GoTo lockFileDeleteErrHandler

            If IO.File.Exists(fileName) Then
                ' A missing lock file is not an error; a failed delete is reported and processing
                ' resumes.
                IO.File.Delete(fileName)
            Else
            End If
        End If


        Return (addCheckSucceeded)

' The handlers below each count a system error, report it, and mostly log out before returning
' False, even if login never took place.
ExtCheckIDErrorHandler:
        currRawErrNum = Err.Number
        GenErrors = GenErrors + 1
        reportErr(9, "clsAlohaCheck.AddCheckToQS() - EXTCHECKID:" & Err.Description _
          & "#" & Hex(currRawErrNum))
        gloAlohaCmd.LogOut(gloInterfaceCredentials.COMTermID)
        Return False
OrderModeAttributeErrorHandler:
        currRawErrNum = Err.Number
        GenErrors = GenErrors + 1
        reportErr(9, "clsAlohaCheck.AddCheckToQS() - ORDERMODE:" & Err.Description _
          & "#" & Hex(currRawErrNum))
        gloAlohaCmd.LogOut(gloInterfaceCredentials.COMTermID)
        Return False
LoginErrorHandler:
        currRawErrNum = Err.Number
        Select Case getAlohaErrorNum(currRawErrNum)
            Case 2
                gloAlohaCmd.LogOut(gloInterfaceCredentials.COMTermID)
                ' Code 2 logs out and resumes at the LogIn call; this path has no retry counter.
                Resume
            Case 6
                ' Code 6 retries up to conMaxAttemptsToLogin times, sleeping
                ' conTimeToWaitBetweenLoginAttempts before each try, then reports and gives up.
                If retry < conMaxAttemptsToLogin Then
                    Sleep(conTimeToWaitBetweenLoginAttempts)
                    retry = retry + 1
                    Resume
                End If
                reportErr(9, "Employee:" & gloInterfaceCredentials.AlohaLogin.COMEmployeeID & _
                    " is logged on at another terminal. All Retries Failed.")
                GenErrors = GenErrors + 1
                gloAlohaCmd.LogOut(gloInterfaceCredentials.COMTermID)
                Return False
            Case 7
                GenErrors = GenErrors + 1
                reportErr(9, "ERROR: CANNOT LOGIN.  IS TERMINAL READY?: " & gloInterfaceCredentials.AlohaLogin.COMEmployeeID)
                gloAlohaCmd.LogOut(gloInterfaceCredentials.COMTermID)
                Return False
            Case Else
                GenErrors = GenErrors + 1
                reportErr(9, "clsAlohaCheck.AddCheckToQS() - Login:" & getAlohaErrNumAndText(currRawErrNum))
                gloAlohaCmd.LogOut(gloInterfaceCredentials.COMTermID)
                Return False
        End Select
ClockInFatalErrorHandler:
        currRawErrNum = Err.Number
        Select Case getAlohaErrorNum(currRawErrNum)
            Case 8
                ' Code 8 resumes at the statement after ClockIn and carries on normally.
                Resume Next
            Case 9
                reportErr(9, "FATAL ERROR: CANNOT CLOCK IN.  TOO MANY SHIFTS FOR EMPLOYEE: " & gloInterfaceCredentials.AlohaLogin.COMEmployeeID)
                GenErrors = GenErrors + 1
                gloAlohaCmd.LogOut(gloInterfaceCredentials.COMTermID)
                Return False
            Case 10
                reportErr(9, "FATAL ERROR: CANNOT CLOCK IN.  EMPLOYEE: " & gloInterfaceCredentials.AlohaLogin.COMEmployeeID & " NOT AUTHORIZED FOR JOB CODE: " & gloInterfaceCredentials.AlohaLogin.COMEmployeeJobCode)
                GenErrors = GenErrors + 1
                gloAlohaCmd.LogOut(gloInterfaceCredentials.COMTermID)
                Return False
            Case Else
                GenErrors = GenErrors + 1
                reportErr(9, "clsAlohaCheck.AddCheckToQS() - Clock In:" & getAlohaErrNumAndText(currRawErrNum))
                gloAlohaCmd.LogOut(gloInterfaceCredentials.COMTermID)
                Return False
        End Select
OrderModeErrorHandler:
        GenErrors = GenErrors + 1
        reportErr(9, "clsAlohaCheck.AddCheckToQS(): ORDER MODE MISSING OR NOT NUMERIC")
        gloAlohaCmd.LogOut(gloInterfaceCredentials.COMTermID)
        Return False

AddTableErrorHandler:
        currRawErrNum = Err.Number
        GenErrors = GenErrors + 1
        reportErr(9, "clsAlohaCheck.AddCheckToQS() - Add Table:" & getAlohaErrNumAndText(currRawErrNum))
        gloAlohaCmd.LogOut(gloInterfaceCredentials.COMTermID)
        Return False

AddCheckErrorHandler:
        currRawErrNum = Err.Number
        GenErrors = GenErrors + 1
        reportErr(9, "clsAlohaCheck.AddCheckToQS() - Add Check:" & getAlohaErrNumAndText(currRawErrNum))
        gloAlohaCmd.LogOut(gloInterfaceCredentials.COMTermID)
        Return False

CloseCheckError:
        currRawErrNum = Err.Number
        GenErrors = GenErrors + 1
        reportErr(9, "clsAlohaCheck.AddCheckToQS() - Close Check:" & getAlohaErrNumAndText(currRawErrNum))
        gloAlohaCmd.LogOut(gloInterfaceCredentials.COMTermID)
        Return False
LogoutErrorHandler:
        currRawErrNum = Err.Number
        GenErrors = GenErrors + 1
        reportErr(9, "clsAlohaCheck.AddCheckToQS() - Logout:" & getAlohaErrNumAndText(currRawErrNum))

        Return False

OrderItemsErrorHandler:
        GenErrors = GenErrors + 1
        currRawErrNum = Err.Number
        ' The items stay on the check; the status turns False so the later stages skip, and Resume
        ' Next continues after OrderItems.
        addCheckSucceeded = False
        reportErr(9, "clsAlohaCheck.AddCheckToQS() - ORDER ITEMS :" & getAlohaErrNumAndText(currRawErrNum) & ". ORDER ON ALOHA POS BUT NOT SENT TO KITCHEN.")
        Resume Next
BeginItemForDelPrintWithOrderMode:
        currRawErrNum = Err.Number
        Select Case getAlohaErrorNum(currRawErrNum)
            ' Code 33 counts as an item error rather than a system error; both cases resume.
            Case 33
                reportErr(9, "ORDER ID ITEM IS INVALID: " & gloExtOrderIDAlohaMenuItem & " - IGNORED.")
                ItemErrors = ItemErrors + 1
                Resume Next
            Case Else
                GenErrors = GenErrors + 1
                reportErr(8, "clsAlohaCheck.AddCheckToQS() - BEGIN ITEM (ORDER ID ITEM):" & getAlohaErrNumAndText(currRawErrNum))
                Resume Next
        End Select
lockFileDeleteErrHandler:
        reportErr(9, "clsAlohaCheck.AddCheckToQS() Lock File Delete:" & Err.Description)

        ' A failed delete only adds an error; the method still returns the result computed before.
        Resume Next

ErrorHandler:
        currRawErrNum = Err.Number
        GenErrors = GenErrors + 1
        reportErr(9, "clsAlohaCheck.AddCheckToQS() - General Error: STEP:" & errLine & "; " & Err.Description)
        gloAlohaCmd.LogOut(gloInterfaceCredentials.COMTermID)
        Return False
    End Function
#End Region
    ''' <summary>
    ''' Builds the lock file name from the numeric check id: hex of the ten-thousands part padded to
    ''' three digits, five zeros, then the hex of the remainder in place of as many trailing
    ''' characters. Example: "20015" gives lead 2, "002" and "00200000"; the remainder 20015 Mod
    ''' 20000 is 15, hex "F", so the name is "0020000F.OLK".
    ''' </summary>
    Private Function getLockFileName(ByRef posCheckID As String) As String
        Dim numericPosCheckID, numericLeadInt, numericTrailingInt As Integer
        Dim hexLeadInt, hexTrailingStr As String

        numericPosCheckID = Helpers.CIntSafe(posCheckID, m_report, "clsAlohaCheck.getLockFileName")
        Dim leadZeroFill As Integer


        ' Integer division drops the last four digits: 20015 becomes 2.
        numericLeadInt = numericPosCheckID \ 10000
        hexLeadInt = Hex(numericLeadInt)
        ' Pads the lead to three hex digits: 2 gives "002", 200 (hex "C8") gives "0C8", 256 and
        ' above are left unpadded.
        If numericLeadInt < 256 Then
            If numericLeadInt < 16 Then
                hexLeadInt = "00" & hexLeadInt
            Else
                hexLeadInt = "0" & hexLeadInt
            End If
        End If

        hexLeadInt = hexLeadInt & "00000"
        numericLeadInt = numericLeadInt * 10000

        ' The remainder is taken against the lead times 10000, so it equals the last four decimal
        ' digits: 20015 Mod 20000 = 15.
        numericTrailingInt = numericPosCheckID Mod numericLeadInt 'shorten ID
        numericLeadInt = numericLeadInt * 10
        hexTrailingStr = Hex(numericTrailingInt)

        ' The number of hex digits in the remainder decides how many characters are cut from the
        ' end of the padded lead before the remainder is appended.
        leadZeroFill = Len(hexTrailingStr)

        'Return left of leadint section (LEN 9 - leadZeroFill) followed by the hex trailing part
        Return (hexLeadInt.Substring(0, Len(hexLeadInt) - leadZeroFill) & hexTrailingStr & ".OLK")
    End Function
    ''' <summary>
    ''' Deletes every file in customChitDirectory whose creation time is more than maxAgeDays old:
    ''' with maxAgeDays 2, a file created 2.5 days ago is deleted and one created 1.5 days ago
    ''' stays.
    ''' </summary>
    Private Sub RemoveAgedPrintJobs(ByVal maxAgeDays _
    As Double, ByVal customChitDirectory As String)

        Dim agedFileNames As New ArrayList
        ' Specify folder and file information.
        Dim dirInfo As DirectoryInfo = New DirectoryInfo(customChitDirectory)
        ' Names are collected first and deleted afterwards, so the directory is not modified while
        ' its file list is being walked.
        For Each fi As FileInfo In dirInfo.GetFiles
            Dim fileCreationAge As Double = _
            DateTime.Now.Subtract(fi.CreationTime).TotalDays
            If fileCreationAge > maxAgeDays Then
                agedFileNames.Add(fi.FullName)
            End If
        Next
        If agedFileNames.Count > 0 Then
            For Each agedFileName As String In agedFileNames
                System.IO.File.Delete(agedFileName)
            Next
        End If
    End Sub
#Region "voidCheck"
    ''' <summary>
    ''' Voids every positive entry id in EntryIDs on the given check with the configured void
    ''' reason, then closes the check. The first failure reports the step reached and returns, so
    ''' the remaining entries and the CloseCheck are skipped.
    ''' </summary>
    Public Function voidCheck(ByRef checkID As Integer) As Boolean
        'Note check is still monitored for printing after every void - if total is met and vals are set properly
        'If check has print "Backup Receipts set" then it will autoprint at that time
        On Error GoTo ErrorHandler
        Dim stepNum As Integer
        Dim entryID As Integer
        For i As Integer = 0 To 999
            stepNum = 1
            entryID = EntryIDs(i)
            stepNum = 2
            If entryID > 0 Then
                gloAlohaCmd.VoidItem(gloInterfaceCredentials.COMTermID, checkID, entryID, gloInterfaceCredentials.VoidReasonID)
            End If
        Next
        stepNum = 3
        gloAlohaCmd.CloseCheck(gloInterfaceCredentials.COMTermID, checkID)

        Exit Function
ErrorHandler:
        currRawErrNum = Err.Number
        reportErr(9, "voidCheck: STEP:" & stepNum & "; " & getAlohaErrNumAndText(currRawErrNum))
        Exit Function

    End Function
#End Region


    ''' <summary>
    ''' Sends MsgText as special messages on currEntryID of the current check. Text over 40
    ''' characters is cut into chunks of about 20 to 25 characters, built from the last word
    ''' backwards and sent last chunk first. Errors are reported and return False.
    ''' </summary>
    Public Function addSpecialMessageToEntry(ByVal currEntryID As Integer, ByVal MsgText As String) As Boolean
        Try
            Dim msgResult As String
            Dim Morestring As String
            If Len(MsgText) > 0 Then
                If Len(MsgText) > 40 Then

                    Morestring = String.Empty

                    Dim words() As String = MsgText.Split(" "c)
                    Dim loopctr As Integer = UBound(words)

                    Do While loopctr >= LBound(words)
                        msgResult = ""

                        ' Words are prepended until the chunk reaches 20 characters. For "please
                        ' leave the package at the side door near garage thanks" the chunks are
                        ' "door near garage thanks", "the package at the side" and "please leave",
                        ' sent in that order.
                        Do While loopctr >= LBound(words) AndAlso msgResult.Length < 20
                            Morestring = msgResult
                            msgResult = Trim(words(loopctr) & " " & msgResult)
                            loopctr = loopctr - 1
                        Loop
                        ' A chunk pushed past 25 characters by its last word falls back to the
                        ' previous text, and that word starts the next chunk; a single word cannot
                        ' be rolled back, so progress is always made.
                        If msgResult.Length > 25 AndAlso Morestring.Length > 0 Then
                            msgResult = Morestring
                            loopctr = loopctr + 1
                        End If
                        ' Chunks of 70 or more characters, such as one very long word, are not
                        ' sent.
                        If msgResult.Length > 0 And msgResult.Length < 70 Then
                            gloAlohaCmd.ApplySpecialMessage(gloInterfaceCredentials.COMTermID, checkID, currEntryID, msgResult)
                        End If

                    Loop
                Else
                    If Len(Trim(MsgText)) > 0 Then
                        gloAlohaCmd.ApplySpecialMessage(gloInterfaceCredentials.COMTermID, checkID, currEntryID, MsgText)
                    End If

                End If
            End If
        Catch ex As Exception
            reportErr(9, "clsAlohaCheck.addSpecialMessageToEntry()" & getAlohaErrNumAndText(currRawErrNum) & " TEXT [" & MsgText & "]")
            Return False
        End Try
        Return True

    End Function
    ''' <summary>
    ''' Adds a "DELIVER TO:" item on the contact menu item and attaches the delivery fields as
    ''' messages, from the note through to the account, one call per field; empty fields send
    ''' nothing. Errors are handled by the label below and return False.
    ''' </summary>
    Public Function addDeliveryDataToCheck(ByVal checkID As Integer) As Boolean
        Dim currEntryID As Integer
        Dim beginItemRetryCtr As Integer = 60

RetryBeginItemForDelivery:
        On Error GoTo BeginItemForDeliveryInfo
        currEntryID = gloAlohaCmd.BeginItem(gloInterfaceCredentials.COMTermID, checkID, gloContactMenuItemID, "DELIVER TO:", 0)
        gloAlohaCmd.EndItem(gloInterfaceCredentials.COMTermID)

        ' addSpecialMessageToEntry catches its own errors, so a failed field does not reach the
        ' handler and the remaining fields are still sent.
        addSpecialMessageToEntry(currEntryID, gloDeliveryNote)

        addSpecialMessageToEntry(currEntryID, gloDeliveryCrossStreet)

        addSpecialMessageToEntry(currEntryID, gloDeliveryPostalCode)

        addSpecialMessageToEntry(currEntryID, gloDeliveryState)

        addSpecialMessageToEntry(currEntryID, gloDeliveryCity)

        addSpecialMessageToEntry(currEntryID, gloDeliveryAddr3)

        addSpecialMessageToEntry(currEntryID, gloDeliveryAddr2)

        addSpecialMessageToEntry(currEntryID, gloDeliveryAddr1)

        addSpecialMessageToEntry(currEntryID, gloDeliveryAcct)
        Return True
BeginItemForDeliveryInfo:
        currRawErrNum = Err.Number
        Select Case getAlohaErrorNum(currRawErrNum)
            ' Code 134 retries BeginItem every 500 ms: the counter starts at 60, so there are 60
            ' attempts and about 30 seconds of waiting before the failure is reported and
            ' processing falls through to the general report and False.
            Case 134
                Sleep(500)
                beginItemRetryCtr = beginItemRetryCtr - 1
                If beginItemRetryCtr > 0 Then
                    gloAlohaCmd.LogDeboutMessage(" *** RETRYING CONTACT BEGIN ITEM DUE TO INVALID ORDER NUMBER *** ")
                    Resume RetryBeginItemForDelivery
                End If
                gloAlohaCmd.LogDeboutMessage(" *** BEGIN CONTACT ITEM FAILED DUE TO INVALID ORDER NUMBER AND ALL RETRIES FAILED *** ")
                reportErr(8, "CONTACT BEGIN ITEM FAILED DUE TO INVALID ORDER NUMBER AND ALL RETRIES FAILED: " & gloContactMenuItemID & " - IGNORED.")
            Case 33
                GenErrors = GenErrors + 1
                reportErr(9, "INVALID CONTACT ITEM ID: " & gloContactMenuItemID & " - CANNOT ADD DELIVERY INFO TO CHECK!")
                ' Exit Function without an assignment returns False.
                Exit Function
        End Select

        GenErrors = GenErrors + 1
        reportErr(9, "clsAlohaCheck.addDeliveryDataToCheck()" & getAlohaErrNumAndText(currRawErrNum) & " CONTACT ITEM:" & gloContactMenuItemID)
        Return False
    End Function

    ''' <summary>
    ''' Adds one item on the contact menu item and attaches the contact details as messages in a
    ''' fixed order: loyalty number, email, phones, department, company, order note, checkout note,
    ''' "ONLINE:" plus order id, ready time, and finally the name. It shares the 134 retry scheme
    ''' and error reporting with addDeliveryDataToCheck.
    ''' </summary>
    Public Function addContactDataToCheck(ByVal checkID As Integer, _
                                    ByVal orderNote As String, ByVal readyTimeNote As String, ByVal OrderID As String, ByVal checkoutNote As String) As Boolean
        Dim currEntryID As Integer
        Dim firstAndLast As String
        Dim beginItemRetryCtr As Integer = 60

RetryBeginItemForContact:
        On Error GoTo BeginItemForContactErrorInfo
        currEntryID = gloAlohaCmd.BeginItem(gloInterfaceCredentials.COMTermID, checkID, gloContactMenuItemID, "", 0)
        gloAlohaCmd.EndItem(gloInterfaceCredentials.COMTermID)

        'REGARDLESS we want to add the member ID if we have it.  This allows the POS to recognize the customer reliably and potentially can provide a customer profile
        'but if the Order Mode does not support a member ID the attribute will not be set - only the ITEMID is used.
        If Not gloEFreqEnabled AndAlso Len(gloContactLoyalty) > 0 Then
            ' The loyalty number is added here only when EFreq is disabled; when enabled,
            ' ProcessEFreqRequest assigns it instead.
            gloAlohaCmd.ApplySpecialMessage(gloInterfaceCredentials.COMTermID, checkID, currEntryID, Trim(gloContactLoyalty))

        End If


        If Len(gloContactEmail) > 0 Then
            gloAlohaCmd.ApplySpecialMessage(gloInterfaceCredentials.COMTermID, checkID, currEntryID, Trim(gloContactEmail))

        End If

        If Len(gloContactPhone2) > 0 Then
            gloAlohaCmd.ApplySpecialMessage(gloInterfaceCredentials.COMTermID, checkID, currEntryID, Trim(gloContactPhone2))

        End If
        If Len(gloContactPhone1) > 0 Then
            gloAlohaCmd.ApplySpecialMessage(gloInterfaceCredentials.COMTermID, checkID, currEntryID, Trim(gloContactPhone1))

        End If

        'Try Adding DEPT if new line is required
        If Len(gloContactDept) > 0 Then

            gloAlohaCmd.ApplySpecialMessage(gloInterfaceCredentials.COMTermID, checkID, currEntryID, Trim(gloContactDept))

        End If
        If Len(gloContactCompany) > 0 Then
            gloAlohaCmd.ApplySpecialMessage(gloInterfaceCredentials.COMTermID, checkID, currEntryID, Trim(gloContactCompany))

        End If

        'Try adding firstname/last name to another line,

        firstAndLast = Trim(gloContactFirstName)
        ' Name assembly: first and last names are joined with one space; with only a last name or
        ' only a first name, that name is used alone.
        If Len(gloContactLastName) > 0 Then
            If Len(firstAndLast) > 0 Then

                firstAndLast = firstAndLast & " " & Trim(gloContactLastName)
            Else
                firstAndLast = Trim(gloContactLastName)
            End If
        End If


        If Len(orderNote) > 0 Then
            ' Same word-chunking as addSpecialMessageToEntry, repeated inline for the order note.
            If Len(orderNote) > 40 Then
                Dim Morestring As String = String.Empty
                Dim words() As String = orderNote.Split(" "c)
                Dim loopctr As Integer = UBound(words)
                Dim msgResult As String
                While loopctr >= LBound(words)
                    msgResult = ""
                    Do While loopctr >= LBound(words) AndAlso msgResult.Length < 20
                        Morestring = msgResult
                        msgResult = Trim(words(loopctr) & " " & msgResult)
                        loopctr = loopctr - 1
                    Loop
                    If msgResult.Length > 25 AndAlso Morestring.Length > 0 Then
                        msgResult = Morestring
                        loopctr = loopctr + 1

                    End If
                    If msgResult.Length > 0 And msgResult.Length < 70 Then
                        gloAlohaCmd.ApplySpecialMessage(gloInterfaceCredentials.COMTermID, checkID, currEntryID, msgResult)
                    End If

                End While
            Else
                If Len(Trim(orderNote)) > 0 Then

                    gloAlohaCmd.ApplySpecialMessage(gloInterfaceCredentials.COMTermID, checkID, currEntryID, orderNote)
                End If
            End If
        End If
        If checkoutNote.Length > 0 Then
            gloAlohaCmd.ApplySpecialMessage(gloInterfaceCredentials.COMTermID, checkID, currEntryID, checkoutNote)
        End If

        ' The order id line is always sent, even when OrderID is empty.
        gloAlohaCmd.ApplySpecialMessage(gloInterfaceCredentials.COMTermID, checkID, currEntryID, "ONLINE:" & OrderID)

        If Len(readyTimeNote) > 0 Then
            gloAlohaCmd.ApplySpecialMessage(gloInterfaceCredentials.COMTermID, checkID, currEntryID, readyTimeNote)

        End If

        'And try adding Firstname Lastname to a new line

        If Len(firstAndLast) > 0 Then

            gloAlohaCmd.ApplySpecialMessage(gloInterfaceCredentials.COMTermID, checkID, currEntryID, firstAndLast)
        End If

        Return True

BeginItemForContactErrorInfo:
        currRawErrNum = Err.Number
        Select Case getAlohaErrorNum(currRawErrNum)
            ' Same retry scheme as the delivery item: 60 attempts 500 ms apart, then a report and
            ' the general failure below.
            Case 134
                Sleep(500)
                beginItemRetryCtr = beginItemRetryCtr - 1
                If beginItemRetryCtr > 0 Then
                    gloAlohaCmd.LogDeboutMessage(" *** RETRYING CONTACT BEGIN ITEM DUE TO INVALID ORDER NUMBER *** ")
                    Resume RetryBeginItemForContact
                End If
                gloAlohaCmd.LogDeboutMessage(" *** BEGIN CONTACT ITEM FAILED DUE TO INVALID ORDER NUMBER AND ALL RETRIES FAILED *** ")
                reportErr(8, "CONTACT BEGIN ITEM FAILED DUE TO INVALID ORDER NUMBER AND ALL RETRIES FAILED: " & gloContactMenuItemID & " - IGNORED.")
            Case 33
                GenErrors = GenErrors + 1
                reportErr(9, "INVALID CONTACT ITEM ID: " & gloContactMenuItemID & " - CANNOT ADD PATRON INFO TO CHECK!")
                ' Exit Function without an assignment returns False.
                Exit Function
        End Select

        GenErrors = GenErrors + 1
        reportErr(9, "clsAlohaCheck.addContactDataToCheck()" & getAlohaErrNumAndText(currRawErrNum) & " CONTACT ITEM:" & gloContactMenuItemID)
        Return False
    End Function

End Class
