' Builds a custom kitchen chit as a PRINT XML document from an ADDCHECK order element and sends it
' through gloAlohaPrintCmd to each printer listed in gloCustomChitPrinterList. CreateAndSend first
' counts the groups of consecutive items ordered for the same person. For each group it then
' writes a header with order name, order ID, "i OF j" position, person, ready time and check ID,
' followed by the item, modifier and message lines. A partial cut separates the groups. AddHeader
' writes a customer header block (name, phone, address, order mode, ready time, special requests)
' into a given commands element, reading contact attributes through ExtractAttrib.
Imports System.Xml

Public Class clsSyreRioChit1
    ''' <summary>
    ''' The whole document is built first and printed only at the end. Any exception, such as a
    ''' printer entry that is not a number, stops the method and is passed to reportErr, so printers
    ''' after the failing one receive nothing.
    ''' </summary>
    Public Sub CreateAndSend(ByVal checkIDString As String, ByVal xeltAddCheck As XmlElement, ByVal subTotal As Double, ByVal tax As Double, ByVal orderTotal As Double)
        Try
            Dim i As Integer, j As Integer, k As Integer
            ' A sentinel that a FOR attribute is not expected to match, so the first item starts a
            ' new person group unless its FOR equals this text.
            Dim lastPerson As String = "ANY VALUE THAT WOULD NOT BE A NAME"
            Dim xeltAddItem As XmlElement, xeltPrint As XmlElement, xeltCommands As XmlElement, xeltItem As XmlElement
            Dim xeltModNode As XmlElement, xeltModTextNode As XmlElement, xeltMsgNode As XmlElement
            Dim xeltStyle As XmlElement, xeltPrinter As XmlElement
            Dim str As String, strPerson As String
            Dim xmldoc As XmlDocument
            Dim xnlItems As XmlNodeList, xnlMods As XmlNodeList, xnlMsg As XmlNodeList
            Dim strHalfText As String, strModCodeString As String, strMod As String, strModText As String, strItem As String

            'xeltAddCheck is the ADDCHECK that was sent to us. 

            xmldoc = New XmlDocument
            '-- Start making the new UpdateChitsToPrint document
            xeltPrint = xmldoc.CreateElement(TAG_PRINT)
            ' The root is PRINT. COMMANDS holds the ordered print steps, DOCTYPE is set to 2, and
            ' PRINTER is left empty here and filled in for each printer just before each send.
            xmldoc.AppendChild(xeltPrint)

            xeltCommands = xmldoc.CreateElement(TAG_COMMANDS)
            xeltPrint.AppendChild(xeltCommands)

            xeltItem = xmldoc.CreateElement(TAG_DOCTYPE)
            xeltItem.InnerText = "2"
            xeltPrint.AppendChild(xeltItem)

            xeltPrinter = xmldoc.CreateElement(TAG_PRINTER)
            xeltPrint.AppendChild(xeltPrinter)

            xeltItem = xmldoc.CreateElement(TAG_SETCODEPAGE)
            xeltCommands.AppendChild(xeltItem)

            xeltItem = xmldoc.CreateElement(TAG_STOPJOURNAL)
            xeltCommands.AppendChild(xeltItem)

            xeltItem = xmldoc.CreateElement(TAG_STOPJOURNAL)
            xeltCommands.AppendChild(xeltItem)

            ' This is the only PRINTSTYLE written (CPI 2, STYLE 1), and it comes ahead of every
            ' item line.
            xeltStyle = xmldoc.CreateElement(TAG_PRINTSTYLE)

            xeltItem = xmldoc.CreateElement(TAG_CPI)
            xeltItem.InnerText = "2"
            xeltStyle.AppendChild(xeltItem)

            xeltItem = xmldoc.CreateElement(TAG_STYLE)
            xeltItem.InnerText = "1"
            xeltStyle.AppendChild(xeltItem)

            xeltCommands.AppendChild(xeltStyle)

            xeltMsgNode = xmldoc.CreateElement(TAG_PRELINEFEEDS)
            xeltMsgNode.InnerText = "1"
            xeltCommands.AppendChild(xeltMsgNode)

            '-- Find out how many items there are so we can tell
            '-- them their position.
            '--=================================================================================
            xnlItems = xeltAddCheck.SelectNodes("ITEMREQUESTS/ADDITEM")
            ' The first pass counts person groups into j. j rises each time the trimmed,
            ' case-insensitive FOR value differs from the previous item's. For FOR values Ann,
            ' ann, Bob, Ann the count is 3, because Ann and ann match but Ann returns after Bob.
            ' Items for the same person that are not adjacent therefore form separate groups.
            For Each xeltAddItem In xnlItems
                strPerson = xeltAddItem.GetAttribute("FOR")
                If UCase(Trim(strPerson)) <> UCase(Trim(lastPerson)) Then
                    lastPerson = strPerson
                    j = j + 1
                End If
            Next
            ' Reset so the second pass finds the same group starts as the first pass, keeping i in
            ' step with j.
            lastPerson = "ANY VALUE THAT WOULD NOT BE A NAME"

            For Each xeltAddItem In xnlItems
                'Loop through each seat and category here
                strHalfText = ""
                strMod = ""

                ' Every item, including the first in a group, starts with one line feed.
                xeltMsgNode = xmldoc.CreateElement(TAG_LINEFEED)
                xeltMsgNode.InnerText = "1"
                xeltCommands.AppendChild(xeltMsgNode)

                strPerson = xeltAddItem.GetAttribute("FOR")
                If UCase(Trim(strPerson)) <> UCase(Trim(lastPerson)) Then
                    lastPerson = strPerson
                    ' i is still 0 for the first group. The 4 line feeds and partial cut therefore
                    ' separate groups without cutting before the first header.
                    If i > 0 Then 'print on line feeds and cut, only after the first one.
                        xeltMsgNode = xmldoc.CreateElement(TAG_LINEFEED)
                        xeltMsgNode.InnerText = "4"
                        xeltCommands.AppendChild(xeltMsgNode)
                        xeltMsgNode = xmldoc.CreateElement(TAG_CUT)
                        xeltMsgNode.InnerText = TEXT_PARTIAL
                        xeltCommands.AppendChild(xeltMsgNode)
                    End If
                    i = i + 1
                    xeltMsgNode = xmldoc.CreateElement(TAG_PRINTLINE)
                    xeltMsgNode.InnerText = "ONLINE ORDER NAME:" & xeltAddCheck.GetAttribute("EXTCHECKID")
                    xeltCommands.AppendChild(xeltMsgNode)

                    xeltMsgNode = xmldoc.CreateElement(TAG_PRINTLINE)
                    xeltMsgNode.InnerText = "ONLINE ORDER ID:" & xeltAddCheck.GetAttribute("ORDERID")
                    xeltCommands.AppendChild(xeltMsgNode)

                    ' i is the 1-based number of this group and j is the total, e.g. "2 OF 3" for
                    ' the second of three groups.
                    xeltMsgNode = xmldoc.CreateElement(TAG_PRINTLINE)            '2 of 4  or some such
                    xeltMsgNode.InnerText = i.ToString & " OF " & j.ToString
                    xeltCommands.AppendChild(xeltMsgNode)

                    xeltMsgNode = xmldoc.CreateElement(TAG_PRINTLINE)            'FOR:  customer name
                    xeltMsgNode.InnerText = "FOR:" & strPerson
                    xeltCommands.AppendChild(xeltMsgNode)

                    xeltMsgNode = xmldoc.CreateElement(TAG_PRINTLINE)            'READY AT 15:40   or ASAP  (or if is a 'hold'?
                    xeltMsgNode.InnerText = xeltAddCheck.GetAttribute("READY")
                    xeltCommands.AppendChild(xeltMsgNode)

                    xeltMsgNode = xmldoc.CreateElement(TAG_PRINTLINE)             'CHECK: 0009
                    xeltMsgNode.InnerText = "CHECK:" & checkIDString
                    xeltCommands.AppendChild(xeltMsgNode)

                    xeltMsgNode = xmldoc.CreateElement(TAG_LINEFEED)
                    xeltMsgNode.InnerText = "1"
                    xeltCommands.AppendChild(xeltMsgNode)
                End If

                str = xeltAddItem.GetAttribute("QTY")

                '-- print item line
                xeltMsgNode = xmldoc.CreateElement(TAG_PRINTLINE)     'We are printing (potentially) a string
                ' A quantity of exactly "1" after trimming is left off the line. Any other text,
                ' including "01" or an empty QTY, is printed before CHITTEXT, so QTY 2 gives "  2
                ' " followed by the item text.
                If Trim(str) <> "1" Then
                    xeltMsgNode.InnerText = "  " & str & "  " & xeltAddItem.GetAttribute("CHITTEXT")
                Else
                    xeltMsgNode.InnerText = "  " & xeltAddItem.GetAttribute("CHITTEXT")
                End If
                xeltCommands.AppendChild(xeltMsgNode)

                '//-- print all MODS
                xnlMods = xeltAddItem.SelectNodes("MODITEM")
                For Each xeltModTextNode In xnlMods             'print all mods
                    '//-- print left/center/rt messages
                    xnlMsg = xeltModTextNode.SelectNodes("KITCHENMSG")
                    ' The result of whichHalfChitText is used as the half heading for this mod. An
                    ' empty string means no heading is printed and the mod keeps the usual
                    ' two-space indent.
                    strHalfText = whichHalfChitText(xnlMsg)
                    If gloPizzaModeEnabled And strHalfText.Length > 0 Then
                        ' strMod holds the last half heading printed for this item and is reset
                        ' for each item. A run of mods on the same half therefore prints its
                        ' heading once: mods on left, left, right print the left heading once and
                        ' then the right one.
                        If strHalfText <> strMod Then
                            xeltMsgNode = xmldoc.CreateElement(TAG_PRINTLINE)     'We are printing (potentially) a string
                            xeltMsgNode.InnerText = "  " & strHalfText
                            xeltCommands.AppendChild(xeltMsgNode)
                            strMod = strHalfText             'don't print the mod again that already printed
                        End If
                    End If


                    xeltMsgNode = xmldoc.CreateElement(TAG_PRINTLINE)
                    strModCodeString = ""
                    strModText = ""
                    strModCodeString = xeltModTextNode.GetAttribute("MODCODE")   'en most cases this will be 1.
                    ' MODCODE picks a prefix for the mod text. Code 1 and any code not listed
                    ' leave strModText empty, so only CHITTEXT prints. For example, MODCODE 2 with
                    ' CHITTEXT ONIONS prints "  NO ONIONS".
                    Select Case strModCodeString
                        Case "1"
                            strModText = ""
                        Case "2"
                            strModText = "NO "
                        Case "3"
                            strModText = "EXTRA "
                        Case "4"
                            strModText = "SIDE "
                        Case "14"
                            strModText = "LIGHT "
                        Case "15"
                            strModText = "HEAVY "
                    End Select

                    strItem = ""
                    ' {0,4} right-aligns a single space in a field 4 wide, giving four spaces.
                    ' Mods under a half heading are thus indented two columns deeper than the
                    ' usual two.
                    If strHalfText.Length > 0 Then strItem = String.Format("{0,4}", " ") Else strItem = "  "
                    xeltMsgNode.InnerText = strItem & strModText & xeltModTextNode.GetAttribute("CHITTEXT")
                    xeltCommands.AppendChild(xeltMsgNode)

                    '//-- print all msg for this mod
                    'in most cases there won't be any msgs. go in reverse order to keep msgs in correct sequence.
                    For k = xnlMsg.Count - 1 To 0 Step -1
                        xeltMsgNode = xmldoc.CreateElement(TAG_PRINTLINE)     'We are printing (potentially) a string
                        xeltModNode = CType(xnlMsg.Item(k), XmlElement)
                        str = xeltModNode.GetAttribute("CHITTEXT")
                        'when the mod was a half, the associated msg is waht is printed for the mod.
                        If Globals.gloPizzaModeEnabled Then
                            Select Case Trim(UCase(str))
                                Case conLeftHalfString
                                Case conRightHalfString
                                Case Else
                                    xeltMsgNode.InnerText = strItem & "  " & str  'must indent  '2 spaces
                                    xeltCommands.AppendChild(xeltMsgNode)
                            End Select
                        Else
                            xeltMsgNode.InnerText = strItem & "  " & str  'must indent  '2 spaces
                            xeltCommands.AppendChild(xeltMsgNode)
                        End If
                    Next
                Next

                '//-- print all msg for the whole item
                xnlMsg = xeltAddItem.SelectNodes("KITCHENMSG")
                For k = xnlMsg.Count - 1 To 0 Step -1
                    xeltMsgNode = xmldoc.CreateElement(TAG_PRINTLINE)     'We are printing (potentially) a string
                    xeltModNode = CType(xnlMsg.Item(k), Xml.XmlElement)
                    xeltMsgNode.InnerText = "  " & xeltModNode.GetAttribute("CHITTEXT")  'must indent    2 spaces
                    xeltCommands.AppendChild(xeltMsgNode)
                Next
            Next
            ' After the last item the chit ends with 7 line feeds and a partial cut. The cut
            ' between earlier groups is written when the next group starts.
            xeltItem = xmldoc.CreateElement(TAG_POSTLINEFEEDS)
            xeltItem.InnerText = "7"
            xeltCommands.AppendChild(xeltItem)

            xeltItem = xmldoc.CreateElement(TAG_CUT)
            xeltItem.InnerText = TEXT_PARTIAL
            xeltCommands.AppendChild(xeltItem)

            Dim astr() As String, PrinterNum As Integer

            ' The same document is sent once for each comma-separated entry, and only the PRINTER
            ' text changes between sends. Each entry must convert with CInt after trimming, so "3,
            ' 5" prints to printer 3 and then to printer 5.
            astr = Split(gloCustomChitPrinterList, ",")
            For j = LBound(astr) To UBound(astr)
                PrinterNum = CInt(Trim(astr(j)))
                xeltPrinter.InnerText = CStr(PrinterNum)
                'Call the method to print.
                gloAlohaPrintCmd.PrintStream(xmldoc.OuterXml)
            Next

        Catch ex As Exception
            reportErr(9, "Aloha Order Bridge: CreateAndSend:" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes a customer header into the document that owns xeltCommand. It adds a PRINTSTYLE of
    ''' CPI 1 and STYLE 0, then WEB ORDER, name, phone, address, city/state/zip, order and check
    ''' IDs, order mode, ready time and special requests. intStep records progress so the error
    ''' message names the step that failed.
    ''' </summary>
    Private Sub AddHeader(ByVal xeltCommand As XmlElement, ByVal checkIDString As String, ByVal xeltAddCheck As XmlElement)
        'Add all the preheading and header info to ADDCHECK
        On Error GoTo errhandler
        Dim Name As String, Phone As String, Addr1 As String, CityStateZip As String
        Dim xelt As XmlElement, xeltText As XmlElement, xdoc As XmlDocument
        Dim intStep As Integer
        Dim custSpecialRequest As String, custorder As String, custOrderReady As String, orderId As String

        'get customer name
        intStep = 0
        custOrderReady = xeltAddCheck.GetAttribute("READY")
        orderId = xeltAddCheck.GetAttribute("EXTCHECKID")
        custorder = xeltAddCheck.GetAttribute("ORDERMODE")
        intStep = 1

        Dim xeltContact As XmlElement = CType(xeltAddCheck.SelectSingleNode("CONTACT"), XmlElement)

        If xeltContact Is Nothing Then
            Name = "Unknown Person"
            Phone = "Unknown Phone Number"
            Addr1 = "Unknown Address"
            CityStateZip = "Unknown Address"
            custSpecialRequest = ""
        Else
            intStep = 2
            Name = ExtractAttrib(xeltContact, "FIRSTNAME") & " " & ExtractAttrib(xeltContact, "LASTNAME")
            intStep = 3
            Phone = ExtractAttrib(xeltContact, "PHONE1")
            intStep = 4
            Addr1 = ExtractAttrib(xeltContact, "ADDRESS")
            intStep = 5
            CityStateZip = ExtractAttrib(xeltContact, "CITY") & "," & ExtractAttrib(xeltContact, "STATE") & " " & ExtractAttrib(xeltContact, "ZIP")
            intStep = 6
            custSpecialRequest = ExtractAttrib(xeltContact, "SPECIALREQUEST")
        End If
        intStep = 7

        ' Blank values get placeholders. A contact with no first or last name yields " ", which
        ' trims to empty and so becomes Unknown Person.
        If Len(Trim(Name)) = 0 Then Name = "Unknown Person"
        If Len(Trim(Phone)) = 0 Then Phone = "Unknown Phone Number"
        If Len(Trim(Addr1)) = 0 Then Addr1 = "Unknown Address"
        If Len(Trim(CityStateZip)) = 0 Then CityStateZip = "Unknown Address"
        intStep = 8

        xdoc = xeltCommand.OwnerDocument
        xeltText = xdoc.CreateElement(TAG_PRINTSTYLE)

        xelt = xdoc.CreateElement(TAG_CPI)
        xelt.InnerText = "1"
        xeltText.AppendChild(xelt)

        xelt = xdoc.CreateElement(TAG_STYLE)
        xelt.InnerText = "0"
        xeltText.AppendChild(xelt)

        xeltCommand.AppendChild(xeltText)
        'end print style

        xeltText = xdoc.CreateElement(TAG_PRELINEFEEDS)
        xeltText.InnerText = "1"
        xeltCommand.AppendChild(xeltText)
        intStep = 9
        'begin print header
        xeltText = xdoc.CreateElement(TAG_PRINTLINE)            'We are printing (potentially) a string
        xeltText.InnerText = "WEB ORDER"
        xeltCommand.AppendChild(xeltText)

        xeltText = xdoc.CreateElement(TAG_LINEFEED)
        xeltText.InnerText = "1"
        xeltCommand.AppendChild(xeltText)

        intStep = 10
        'begin printing address
        xeltText = xdoc.CreateElement(TAG_PRINTLINE)
        xeltText.InnerText = Name
        xeltCommand.AppendChild(xeltText)

        xeltText = xdoc.CreateElement(TAG_PRINTLINE)
        xeltText.InnerText = Phone
        xeltCommand.AppendChild(xeltText)

        xeltText = xdoc.CreateElement(TAG_PRINTLINE)
        xeltText.InnerText = Addr1
        xeltCommand.AppendChild(xeltText)

        xeltText = xdoc.CreateElement(TAG_PRINTLINE)
        xeltText.InnerText = CityStateZip
        xeltCommand.AppendChild(xeltText)

        intStep = 11
        xeltText = xdoc.CreateElement(TAG_LINEFEED)
        xeltText.InnerText = "1"
        xeltCommand.AppendChild(xeltText)

        xeltText = xdoc.CreateElement(TAG_PRINTLINE)
        xeltText.InnerText = "Order " & orderId & " / " & checkIDString
        xeltCommand.AppendChild(xeltText)

        intStep = 12
        xeltText = xdoc.CreateElement(TAG_PRINTLINE)
        ' An order mode of delivery, in any letter case, prints uppercased; other modes print
        ' exactly as given.
        If LCase(Trim(custorder)) = "delivery" Then
            xeltText.InnerText = "For: " & UCase(custorder)
        Else
            xeltText.InnerText = "For: " & custorder
        End If
        xeltCommand.AppendChild(xeltText)
        xeltText = xdoc.CreateElement(TAG_PRINTLINE)
        xeltText.InnerText = custOrderReady
        xeltCommand.AppendChild(xeltText)

        xeltText = xdoc.CreateElement(TAG_PRINTLINE)
        xeltText.InnerText = "Special Requests: " & custSpecialRequest
        xeltCommand.AppendChild(xeltText)
        intStep = 13
        xeltText = xdoc.CreateElement(TAG_LINEFEED)
        xeltText.InnerText = "1"
        xeltCommand.AppendChild(xeltText)
        'end ready
        Exit Sub

errhandler:
        reportErr(9, "CustomChit.AddHeader, Step=" & intStep & " Error=" & Err.Description)
    End Sub


    ''' <summary>
    ''' Returns the named attribute, which is an empty string when the attribute is missing. An
    ''' error, such as a Nothing element, also yields an empty string instead of being raised.
    ''' </summary>
    Private Function ExtractAttrib(ByRef xelt As XmlElement, ByVal attribName As String) As String
        'retrieve the named part for the customer making the purchase.
        On Error GoTo errhandler

        ExtractAttrib = xelt.GetAttribute(attribName)
        Exit Function
errhandler:
        ExtractAttrib = ""
        Err.Clear()
    End Function

End Class
