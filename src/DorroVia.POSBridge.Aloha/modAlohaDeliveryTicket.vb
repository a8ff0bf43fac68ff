' Builds an Aloha print-command XML document for an online delivery order and sends it to each
' printer in the profit-center delivery ticket list. printDeliveryTicket creates the PRINT root in
' the shared gloCurrDoc, splices in optional header and footer command files, and calls
' processCheckDetail and then createCheckFooter to append styled lines to the COMMANDS element.
' Every builder creates its elements from gloCurrDoc, so that document must exist before any of
' them runs. The detail builders read many module globals (contact, delivery, item and check
' fields) plus the current check object, which processCheckDetail fetches before the builders that
' need it and clears afterwards. Comp and promo names are found by scanning Aloha lookup
' enumerations, whose end is detected through raised errors.
Imports IberLib53
Imports System.Xml
Imports System.Linq
Imports System.IO
Imports log4net
Imports DorroVia.POSBridge
Imports DorroVia.POSLink.SecureConfiguration

Module modAlohaDeliveryTicket

    ''' <summary>
    ''' Parses content into xdoc and reports the outcome as a Boolean instead of throwing; any parse
    ''' exception yields False.
    ''' </summary>
    Public Function LoadXML(ByVal xdoc As XmlDocument, ByVal content As String) As Boolean

        LoadXML = True

        Try
            xdoc.LoadXml(content)
        Catch ex As Exception
            LoadXML = False
        End Try

    End Function

    ''' <summary>
    ''' Reads xdoc from a file path with the same pattern as LoadXML. A missing file, an unreadable
    ''' file or malformed XML all return False, and printDeliveryTicket then skips splicing that
    ''' file.
    ''' </summary>
    Public Function Load(ByVal xdoc As XmlDocument, ByVal xdocFilename As String) As Boolean
        '========================================================================================
        'Purpose: Try loading and validate that the output file was uploaded
        '========================================================================================
        Load = True

        Try
            xdoc.Load(xdocFilename)
        Catch ex As Exception
            Load = False
        End Try

    End Function

    ''' <summary>
    ''' Runs only when gloDeliveryTicketPrinterList is non-empty. The ticket document is built once
    ''' and streamed to every listed printer; only the PRINTER element's text changes between sends.
    ''' orderNote is passed by reference down to createContactDetail, which trims it, so the caller
    ''' sees the trimmed note afterwards. Any error jumps to errHandler, which logs the last errStep
    ''' and loop index jj and ends the function, so no further printers are sent to.
    ''' </summary>
    Public Function printDeliveryTicket(ByRef orderNote As String, ByRef CheckoutNote As String) As Boolean
        '=================================================================================
        'Purpose: Print delivery Ticket to the configured printers.
        '=================================================================================
        On Error GoTo errHandler
        Dim PrtDocBase As XmlDocument
        Dim xfooter As XmlDocument
        Dim configFilePath As String
        Dim commandsElem As XmlElement
        Dim nodeElem As XmlElement
        Dim printRootElem As XmlElement
        Dim doctypeElem As XmlElement
        Dim printerElem As XmlElement
        Dim headerElem As XmlElement
        Dim printerArray() As String
        Dim prtDestination As Integer
        Dim ii As Integer
        ' errStep and jj together locate a failure in the header and footer splicing for the error
        ' log; for example "STEP:4:2" means importing the third child node failed.
        Dim errStep As Integer
        Dim jj As Integer
        Dim foundHeader As Boolean

        ' PrtDocBase and xfooter only hold the header and footer files; their nodes are copied
        ' into gloCurrDoc and never sent themselves.
        PrtDocBase = New XmlDocument
        xfooter = New XmlDocument

        'Print to the printers set at the profit center level (Side Station Delivery Ticket)
        If Len(gloDeliveryTicketPrinterList) > 0 Then
            Dim sMsg As String

            'Construct the destination document.
            gloCurrDoc = New XmlDocument
            ' PRINT holds COMMANDS, DOCTYPE and PRINTER. Every ticket line built below goes
            ' into COMMANDS through commandsElem.
            printRootElem = gloCurrDoc.CreateElement("PRINT")
            gloCurrDoc.AppendChild(printRootElem)
            commandsElem = gloCurrDoc.CreateElement("COMMANDS")
            printRootElem.AppendChild(commandsElem)
            doctypeElem = gloCurrDoc.CreateElement("DOCTYPE")
            ' DOCTYPE is set to the kitchen printer type from AlohaPrinterTypes for every
            ' destination in the list.
            doctypeElem.InnerText = AlohaPrinterTypes.Kitchen
            printRootElem.AppendChild(doctypeElem)
            printerElem = gloCurrDoc.CreateElement("PRINTER")
            printRootElem.AppendChild(printerElem)

            ' These command elements are appended first, so they precede the spliced header and
            ' all ticket lines in COMMANDS.
            headerElem = gloCurrDoc.CreateElement("SETCODEPAGE")
            commandsElem.AppendChild(headerElem)
            headerElem = gloCurrDoc.CreateElement("STOPJOURNAL")
            commandsElem.AppendChild(headerElem)
            headerElem = gloCurrDoc.CreateElement("STOPJOURNAL")
            commandsElem.AppendChild(headerElem)

            ' Connect header
            configFilePath = My.Application.Info.DirectoryPath + "\delheader.OuterXml"

            ' The header file is looked up beside the executable under the name built above;
            ' errStep 1 covers this existence check.
            errStep = 1
            If System.IO.File.Exists(configFilePath) = True Then
                ' The file merely existing switches the whole ticket to the custom-header layout,
                ' even when Load below fails and no header nodes are spliced in.
                foundHeader = True
                errStep = 2
                If Load(PrtDocBase, configFilePath) = True Then
                    ' Each child of the header file's root is deep-copied, in document order, to
                    ' the end of COMMANDS; ImportNode is needed because nodes owned by PrtDocBase
                    ' cannot be appended to gloCurrDoc directly.
                    For jj = 0 To PrtDocBase.DocumentElement.ChildNodes.Count - 1
                        errStep = 3
                        ' The cast requires every root child to be an element; a comment or other
                        ' non-element node there raises an error reported as step 3.
                        nodeElem = CType(PrtDocBase.DocumentElement.ChildNodes.Item(jj), XmlElement)
                        errStep = 4
                        commandsElem.AppendChild(gloCurrDoc.ImportNode(nodeElem, True))
                    Next
                End If
            End If

            ' Appends the check header, contact, delivery, items and promos, with foundHeader
            ' choosing their order and layout. If the check cannot be found nothing is appended
            ' here, but the footer file and totals are still added and printed.
            processCheckDetail(commandsElem, foundHeader, orderNote, CheckoutNote)

            ' Connect footer
            configFilePath = My.Application.Info.DirectoryPath + "\delfooter.OuterXml"

            ' The footer file is spliced like the header, but its presence does not affect the
            ' layout; its nodes land after the check detail and before the totals from
            ' createCheckFooter.
            If System.IO.File.Exists(configFilePath) = True Then
                errStep = 2
                If Load(xfooter, configFilePath) = True Then
                    For jj = 0 To xfooter.DocumentElement.ChildNodes.Count - 1
                        errStep = 3
                        nodeElem = CType(xfooter.DocumentElement.ChildNodes.Item(jj), XmlElement)
                        errStep = 4
                        commandsElem.AppendChild(gloCurrDoc.ImportNode(nodeElem, True))
                    Next
                End If
            End If

            ' Totals, balance and the paper cut are appended last, after the spliced footer file
            ' nodes.
            createCheckFooter(commandsElem)
            ' A list such as "3, 7" splits into "3" and " 7"; Trim and assignment to the Integer
            ' turn each entry into a printer number, and each send serialises the whole document
            ' with that number in PRINTER.
            printerArray = Split(gloDeliveryTicketPrinterList, ",")
            For ii = LBound(printerArray) To UBound(printerArray)
                prtDestination = Trim(printerArray(ii))
                printerElem.InnerText = prtDestination
                gloAlohaPrintCmd.PrintStream(gloCurrDoc.OuterXml)
            Next
            ' prtDestination holds the last entry's number here, so the ticket is logged once, and
            ' only when that last entry is positive.
            If prtDestination > 0 Then
                sMsg = "PRINTED DELIVERY TICKET:" & gloCurrDoc.OuterXml
                reportLog(sMsg)
            End If

        End If

        Exit Function
errHandler:
        reportErr(9, "Aloha Order Bridge: printDeliveryTicket: STEP:" & CStr(errStep) & ":" & CStr(jj) & ";" & Err.Description)
    End Function

    ''' <summary>
    ''' Fetches the check for gloCheckID into gloCurrCheckObject, which createCheckPromos reads, and
    ''' clears it after all builders have run. createCheckHeader always runs first. Without a custom
    ''' header, the labelled contact and delivery blocks print before items and promos; with one,
    ''' items and promos come first and contact and delivery follow as bare centered lines.
    ''' </summary>
    Public Function processCheckDetail(ByRef cmdElem As XmlElement, ByRef custHeader As Boolean, ByRef orderNote As String, ByRef CheckoutNote As String) As Boolean
        '========================================================================================
        'Purpose: Dump Check Detail.
        '========================================================================================
        On Error GoTo errhandler

        gloCurrCheckObject = getCurrentCheckObj(gloCheckID)
        ' getCurrentCheckObj returns Nothing when the found check's ID differs from a positive
        ' gloCheckID, or when it hits an error; then no detail lines are written at all.
        If gloCurrCheckObject Is Nothing Then
            Exit Function
        End If

        createCheckHeader(cmdElem, custHeader)
        If custHeader = False Then
            createContactDetail(cmdElem, custHeader, orderNote, CheckoutNote)
            createDeliveryDetail(cmdElem, custHeader)

            writeCheckItems(cmdElem)
            createCheckPromos(cmdElem)
        Else
            writeCheckItems(cmdElem)
            createCheckPromos(cmdElem)

            createContactDetail(cmdElem, custHeader, orderNote, CheckoutNote)
            createDeliveryDetail(cmdElem, custHeader)
        End If
        gloCurrCheckObject = Nothing
        Exit Function
errhandler:
        reportErr(9, "Aloha Order Bridge: processCheckDetail:" & Err.Description)
    End Function

    ''' <summary>
    ''' Resets the print style and adds a leading feed. For the standard layout only, it prints the
    ''' unit name, two address lines and the phone centered, followed by a "DELIVERY TICKET" banner
    ''' in STYLE 3 and a return to STYLE 0. Both layouts end with three left/right lines: blank and
    ''' date, check name and time, then online order ID and external check number.
    ''' </summary>
    Public Function createCheckHeader(ByRef cmdElem As XmlElement, ByRef custHeader As Boolean) As Boolean
        '========================================================================================
        'Purpose: Generate Check Header.
        '========================================================================================
        On Error GoTo errHandler
        Dim trgtElem As XmlElement
        Dim lineElem As XmlElement
        Dim sysElem As XmlElement
        Dim styleElem As XmlElement
        Dim cpiElem As XmlElement

        sysElem = gloCurrDoc.CreateElement("PRINTSTYLE")
        cpiElem = gloCurrDoc.CreateElement("CPI")
        cpiElem.InnerText = "1"
        sysElem.AppendChild(cpiElem)
        styleElem = gloCurrDoc.CreateElement("STYLE")
        styleElem.InnerText = "0"
        sysElem.AppendChild(styleElem)
        cmdElem.AppendChild(sysElem)

        lineElem = gloCurrDoc.CreateElement("PRELINEFEEDS")
        lineElem.InnerText = "1"
        cmdElem.AppendChild(lineElem)

        If custHeader = False Then
            'Print Dep Name 
            lineElem = gloCurrDoc.CreateElement("PRINTCENTERED")
            lineElem.InnerText = gloUnitName
            cmdElem.AppendChild(lineElem)

            lineElem = gloCurrDoc.CreateElement("PRINTCENTERED")
            lineElem.InnerText = gloUnitAddress1
            cmdElem.AppendChild(lineElem)

            lineElem = gloCurrDoc.CreateElement("PRINTCENTERED")
            lineElem.InnerText = gloUnitAddress2
            cmdElem.AppendChild(lineElem)

            lineElem = gloCurrDoc.CreateElement("PRINTCENTERED")
            lineElem.InnerText = gloPhoneNumber
            cmdElem.AppendChild(lineElem)

            lineElem = gloCurrDoc.CreateElement("LINEFEED")
            lineElem.InnerText = "1"
            cmdElem.AppendChild(lineElem)

            sysElem = gloCurrDoc.CreateElement("PRINTSTYLE")
            cpiElem = gloCurrDoc.CreateElement("CPI")
            cpiElem.InnerText = "1"
            sysElem.AppendChild(cpiElem)
            styleElem = gloCurrDoc.CreateElement("STYLE")
            styleElem.InnerText = "3"
            sysElem.AppendChild(styleElem)
            cmdElem.AppendChild(sysElem)

            lineElem = gloCurrDoc.CreateElement("PRINTCENTERED")
            lineElem.InnerText = "DELIVERY TICKET"
            cmdElem.AppendChild(lineElem)

            sysElem = gloCurrDoc.CreateElement("PRINTSTYLE")
            cpiElem = gloCurrDoc.CreateElement("CPI")
            cpiElem.InnerText = "1"
            sysElem.AppendChild(cpiElem)
            styleElem = gloCurrDoc.CreateElement("STYLE")
            styleElem.InnerText = "0"
            sysElem.AppendChild(styleElem)
            cmdElem.AppendChild(sysElem)

            lineElem = gloCurrDoc.CreateElement("LINEFEED")
            lineElem.InnerText = "1"
            cmdElem.AppendChild(lineElem)

        End If

        lineElem = gloCurrDoc.CreateElement("PRINTLEFTRIGHT")

        trgtElem = gloCurrDoc.CreateElement("LEFT")
        trgtElem.InnerText = ""
        lineElem.AppendChild(trgtElem)
        trgtElem = gloCurrDoc.CreateElement("RIGHT")
        ' Date and time come from the local clock when the ticket is built; MM/dd/yyyy zero-pads
        ' month and day, and hh:mm tt gives a 12-hour time with an AM/PM designator.
        trgtElem.InnerText = DateTime.Now.ToString("MM/dd/yyyy")
        lineElem.AppendChild(trgtElem)
        cmdElem.AppendChild(lineElem)

        lineElem = gloCurrDoc.CreateElement("PRINTLEFTRIGHT")
        trgtElem = gloCurrDoc.CreateElement("LEFT")
        ' gloCheckName is set by getCurrentCheckObj from the first check category's NAME, so it
        ' holds this check's value only after processCheckDetail has fetched the check.
        trgtElem.InnerText = "CHK NAME:" & gloCheckName
        lineElem.AppendChild(trgtElem)

        trgtElem = gloCurrDoc.CreateElement("RIGHT")
        trgtElem.InnerText = DateTime.Now.ToString("hh:mm tt")
        lineElem.AppendChild(trgtElem)

        cmdElem.AppendChild(lineElem)

        lineElem = gloCurrDoc.CreateElement("PRINTLEFTRIGHT")

        trgtElem = gloCurrDoc.CreateElement("LEFT")
        trgtElem.InnerText = "ONLINE ORDER ID:" & gloOnlineOrderID
        lineElem.AppendChild(trgtElem)

        trgtElem = gloCurrDoc.CreateElement("RIGHT")
        ' The right column shows "#" followed by whatever getExternalCheckID returns for
        ' gloCheckID.
        trgtElem.InnerText = "#" & getExternalCheckID(gloCheckID)
        lineElem.AppendChild(trgtElem)

        cmdElem.AppendChild(lineElem)

        Exit Function
errHandler:
        reportErr(9, "Aloha Order Bridge: createCheckHeader:" & Err.Description)
    End Function

    ''' <summary>
    ''' Both branches print the same fields in the same order: name, company, department, two
    ''' phones, email, the checkout note and the order note, each only when non-empty. The standard
    ''' layout adds a "CONTACT INFORMATION" title and label prefixes on PRINTLINE entries; the
    ''' custom-header layout prints bare values centered. orderNote is trimmed in place in both
    ''' branches, which changes the caller's string through ByRef.
    ''' </summary>
    Public Function createContactDetail(ByRef cmdElem As XmlElement, ByRef custHeader As Boolean, ByRef orderNote As String, ByRef CheckOutNote As String) As Boolean
        '========================================================================================
        'Purpose: Generate Contact Detail.
        '========================================================================================
        On Error GoTo errhandler

        Dim lineDataPrint As XmlElement
        Dim lineElem As XmlElement
        Dim sysElem As XmlElement
        Dim styleElem As XmlElement
        Dim cpiElem As XmlElement

        ' Each block resets PRINTSTYLE to CPI 1 and STYLE 0 and adds a feed first, so it prints
        ' the same way whichever block ran before it, in either layout order.
        sysElem = gloCurrDoc.CreateElement("PRINTSTYLE")
        cpiElem = gloCurrDoc.CreateElement("CPI")
        cpiElem.InnerText = "1"
        sysElem.AppendChild(cpiElem)
        styleElem = gloCurrDoc.CreateElement("STYLE")
        styleElem.InnerText = "0"
        sysElem.AppendChild(styleElem)
        cmdElem.AppendChild(sysElem)

        lineElem = gloCurrDoc.CreateElement("LINEFEED")
        lineElem.InnerText = "1"
        cmdElem.AppendChild(lineElem)

        If custHeader = False Then

            lineDataPrint = gloCurrDoc.CreateElement("PRINTCENTERED")
            lineDataPrint.InnerText = "CONTACT INFORMATION"
            cmdElem.AppendChild(lineDataPrint)

            ' Printed when either name part is non-empty; with only a last name the line reads
            ' "CONTACT:", a space, then the last name, because the empty first name still precedes
            ' the separating space.
            If Len(gloContactFirstName) > 0 Or Len(gloContactLastName) > 0 Then
                lineDataPrint = gloCurrDoc.CreateElement("PRINTLINE")
                lineDataPrint.InnerText = "CONTACT:" & Trim(gloContactFirstName)

                If Len(gloContactLastName) > 0 Then
                    lineDataPrint.InnerText = lineDataPrint.InnerText & " " & Trim(gloContactLastName)
                End If

                cmdElem.AppendChild(lineDataPrint)
            End If

            If Len(gloContactCompany) > 0 Then
                lineDataPrint = gloCurrDoc.CreateElement("PRINTLINE")
                lineDataPrint.InnerText = "COMPANY:" & Trim(gloContactCompany)
                cmdElem.AppendChild(lineDataPrint)
            End If

            If Len(gloContactDept) > 0 Then
                lineDataPrint = gloCurrDoc.CreateElement("PRINTLINE")
                lineDataPrint.InnerText = "DEPT...:" & Trim(gloContactDept)
                cmdElem.AppendChild(lineDataPrint)
            End If

            If Len(gloContactPhone1) > 0 Then
                lineDataPrint = gloCurrDoc.CreateElement("PRINTLINE")
                lineDataPrint.InnerText = "PHONE..:" & Trim(gloContactPhone1)
                cmdElem.AppendChild(lineDataPrint)
            End If

            If Len(gloContactPhone2) > 0 Then
                lineDataPrint = gloCurrDoc.CreateElement("PRINTLINE")
                lineDataPrint.InnerText = "PHONE2.:" & Trim(gloContactPhone2)
                cmdElem.AppendChild(lineDataPrint)
            End If

            If Len(gloContactEmail) > 0 Then
                lineDataPrint = gloCurrDoc.CreateElement("PRINTLINE")
                lineDataPrint.InnerText = "EMAIL..:" & Trim(gloContactEmail)
                cmdElem.AppendChild(lineDataPrint)
            End If

            ' Print Carryout Note
            If Len(CheckOutNote) > 0 Then
                lineDataPrint = gloCurrDoc.CreateElement("PRINTCENTERED")
                lineDataPrint.InnerText = Trim(CheckOutNote)
                cmdElem.AppendChild(lineDataPrint)
            End If

            ' a starts at 0, as VB initialises locals, and is the start index of the next
            ' 40-character slice.
            Dim a As Integer
            Dim IsDone As Boolean
            Dim thisChunk As Integer

            orderNote = Trim(orderNote)
            If Len(orderNote) > 0 Then

                ' Notes shorter than 40 characters print on one line; longer ones are sliced into
                ' centered 40-character lines with the remainder last. For example, 95 characters
                ' print as 40, 40 and 15; exactly 80 prints as two lines of 40, because the
                ' remaining length then reaches 0 and ends the loop.
                If Len(orderNote) < 40 Then
                    lineDataPrint = gloCurrDoc.CreateElement("PRINTCENTERED")
                    lineDataPrint.InnerText = orderNote
                    cmdElem.AppendChild(lineDataPrint)
                Else
                    IsDone = False
                    thisChunk = 40
                    Do While IsDone = False
                        lineDataPrint = gloCurrDoc.CreateElement("PRINTCENTERED")
                        lineDataPrint.InnerText = orderNote.Substring(a, thisChunk)
                        cmdElem.AppendChild(lineDataPrint)

                        a = a + thisChunk

                        ' thisChunk shrinks only when fewer than 40 characters remain, so
                        ' Substring never reads past the end; when nothing remains the loop stops.
                        If (Len(orderNote) - a) > 0 Then
                            If (Len(orderNote) - a) < 40 Then
                                thisChunk = Len(orderNote) - a
                            End If
                        Else
                            IsDone = True
                        End If

                    Loop
                End If
            End If

        Else
            ' Same name rule as the labelled branch but without the "CONTACT:" prefix, so a last
            ' name alone prints with a leading space.
            If Len(gloContactFirstName) > 0 Or Len(gloContactLastName) > 0 Then
                lineDataPrint = gloCurrDoc.CreateElement("PRINTCENTERED")
                lineDataPrint.InnerText = Trim(gloContactFirstName)

                If Len(gloContactLastName) > 0 Then
                    lineDataPrint.InnerText = lineDataPrint.InnerText & " " & Trim(gloContactLastName)
                End If

                cmdElem.AppendChild(lineDataPrint)
            End If

            If Len(gloContactCompany) > 0 Then
                lineDataPrint = gloCurrDoc.CreateElement("PRINTCENTERED")
                lineDataPrint.InnerText = Trim(gloContactCompany)
                cmdElem.AppendChild(lineDataPrint)
            End If

            If Len(gloContactDept) > 0 Then
                lineDataPrint = gloCurrDoc.CreateElement("PRINTCENTERED")
                lineDataPrint.InnerText = Trim(gloContactDept)
                cmdElem.AppendChild(lineDataPrint)
            End If

            If Len(gloContactPhone1) > 0 Then
                lineDataPrint = gloCurrDoc.CreateElement("PRINTCENTERED")
                lineDataPrint.InnerText = Trim(gloContactPhone1)
                cmdElem.AppendChild(lineDataPrint)
            End If

            If Len(gloContactPhone2) > 0 Then
                lineDataPrint = gloCurrDoc.CreateElement("PRINTCENTERED")
                lineDataPrint.InnerText = Trim(gloContactPhone2)
                cmdElem.AppendChild(lineDataPrint)
            End If

            If Len(gloContactEmail) > 0 Then
                lineDataPrint = gloCurrDoc.CreateElement("PRINTCENTERED")
                lineDataPrint.InnerText = Trim(gloContactEmail)
                cmdElem.AppendChild(lineDataPrint)
            End If

            ' Print Carryout Note
            If Len(CheckOutNote) > 0 Then
                lineDataPrint = gloCurrDoc.CreateElement("PRINTCENTERED")
                lineDataPrint.InnerText = Trim(CheckOutNote)
                cmdElem.AppendChild(lineDataPrint)
            End If

            ' This branch uses its own counters; the slicing below is identical to the labelled
            ' branch, giving 40-character pieces and a shorter final piece.
            Dim a1 As Integer
            Dim IsDone1 As Boolean
            Dim thisChunk1 As Integer

            orderNote = Trim(orderNote)
            If Len(orderNote) > 0 Then

                If Len(orderNote) < 40 Then
                    lineDataPrint = gloCurrDoc.CreateElement("PRINTCENTERED")
                    lineDataPrint.InnerText = orderNote
                    cmdElem.AppendChild(lineDataPrint)
                Else
                    IsDone1 = False
                    thisChunk1 = 40
                    Do While IsDone1 = False
                        lineDataPrint = gloCurrDoc.CreateElement("PRINTCENTERED")
                        lineDataPrint.InnerText = orderNote.Substring(a1, thisChunk1)
                        cmdElem.AppendChild(lineDataPrint)

                        a1 = a1 + thisChunk1

                        If (Len(orderNote) - a1) > 0 Then
                            If (Len(orderNote) - a1) < 40 Then
                                thisChunk1 = Len(orderNote) - a1
                            End If
                        Else
                            IsDone1 = True
                        End If

                    Loop
                End If
            End If

        End If

        Exit Function
errhandler:
        reportErr(9, "Aloha Order Bridge: createContactDetail:" & Err.Description)
    End Function

    ''' <summary>
    ''' The standard layout prints a "DELIVERY ADDRESS" title, then account, three address lines,
    ''' cross street, delivery note and the city line as left-aligned PRINTLINE entries, with
    ''' ACCOUNT:, CROSS ST: and NOTE: labels. The custom-header layout prints the same fields
    ''' centered without labels. Each field is skipped when empty.
    ''' </summary>
    Public Function createDeliveryDetail(ByRef cmdElem As XmlElement, ByRef custHeader As Boolean) As Boolean
        '========================================================================================
        'Purpose: Generate Delivery Detail.
        '========================================================================================
        On Error GoTo errhandler

        Dim lineDataPrint As XmlElement
        Dim lineElem As XmlElement
        Dim sysElem As XmlElement
        Dim styleElem As XmlElement
        Dim cpiElem As XmlElement

        sysElem = gloCurrDoc.CreateElement("PRINTSTYLE")
        cpiElem = gloCurrDoc.CreateElement("CPI")
        cpiElem.InnerText = "1"
        sysElem.AppendChild(cpiElem)
        styleElem = gloCurrDoc.CreateElement("STYLE")
        styleElem.InnerText = "0"
        sysElem.AppendChild(styleElem)
        cmdElem.AppendChild(sysElem)

        lineElem = gloCurrDoc.CreateElement("LINEFEED")
        lineElem.InnerText = "1"
        cmdElem.AppendChild(lineElem)

        If custHeader = False Then
            lineDataPrint = gloCurrDoc.CreateElement("PRINTCENTERED")
            lineDataPrint.InnerText = "DELIVERY ADDRESS"
            cmdElem.AppendChild(lineDataPrint)

            'Check for Account
            If Len(gloDeliveryAcct) > 0 Then
                lineDataPrint = gloCurrDoc.CreateElement("PRINTLINE")
                lineDataPrint.InnerText = "ACCOUNT:" & Trim(gloDeliveryAcct)
                cmdElem.AppendChild(lineDataPrint)
            End If

            If Len(gloDeliveryAddr1) > 0 Then
                lineDataPrint = gloCurrDoc.CreateElement("PRINTLINE")
                lineDataPrint.InnerText = Trim(gloDeliveryAddr1)
                cmdElem.AppendChild(lineDataPrint)
            End If

            If Len(gloDeliveryAddr2) > 0 Then
                lineDataPrint = gloCurrDoc.CreateElement("PRINTLINE")
                lineDataPrint.InnerText = Trim(gloDeliveryAddr2)
                cmdElem.AppendChild(lineDataPrint)
            End If

            If Len(gloDeliveryAddr3) > 0 Then
                lineDataPrint = gloCurrDoc.CreateElement("PRINTLINE")
                lineDataPrint.InnerText = Trim(gloDeliveryAddr3)
                cmdElem.AppendChild(lineDataPrint)
            End If

            If Len(gloDeliveryCrossStreet) > 0 Then
                lineDataPrint = gloCurrDoc.CreateElement("PRINTLINE")
                lineDataPrint.InnerText = "CROSS ST:" & Trim(gloDeliveryCrossStreet)
                cmdElem.AppendChild(lineDataPrint)
            End If

            'Check for Note
            If Len(gloDeliveryNote) > 0 Then
                lineDataPrint = gloCurrDoc.CreateElement("PRINTLINE")
                lineDataPrint.InnerText = "NOTE:" & Trim(gloDeliveryNote)
                cmdElem.AppendChild(lineDataPrint)
            End If

            ' The city line needs only a non-empty city; the state is trimmed and the postal code
            ' printed as is, so an empty state gives the city, a comma, two spaces and the postal
            ' code.
            If Len(gloDeliveryCity) > 0 Then
                lineDataPrint = gloCurrDoc.CreateElement("PRINTLINE")
                lineDataPrint.InnerText = gloDeliveryCity & ", " & Trim(gloDeliveryState) & " " & gloDeliveryPostalCode
                cmdElem.AppendChild(lineDataPrint)
            End If
        Else
            If Len(gloDeliveryAcct) > 0 Then
                lineDataPrint = gloCurrDoc.CreateElement("PRINTCENTERED")
                lineDataPrint.InnerText = Trim(gloDeliveryAcct)
                cmdElem.AppendChild(lineDataPrint)
            End If

            If Len(gloDeliveryAddr1) > 0 Then
                lineDataPrint = gloCurrDoc.CreateElement("PRINTCENTERED")
                lineDataPrint.InnerText = Trim(gloDeliveryAddr1)
                cmdElem.AppendChild(lineDataPrint)
            End If

            If Len(gloDeliveryAddr2) > 0 Then
                lineDataPrint = gloCurrDoc.CreateElement("PRINTCENTERED")
                lineDataPrint.InnerText = Trim(gloDeliveryAddr2)
                cmdElem.AppendChild(lineDataPrint)
            End If

            If Len(gloDeliveryAddr3) > 0 Then
                lineDataPrint = gloCurrDoc.CreateElement("PRINTCENTERED")
                lineDataPrint.InnerText = Trim(gloDeliveryAddr3)
                cmdElem.AppendChild(lineDataPrint)
            End If

            If Len(gloDeliveryCrossStreet) > 0 Then
                lineDataPrint = gloCurrDoc.CreateElement("PRINTCENTERED")
                lineDataPrint.InnerText = Trim(gloDeliveryCrossStreet)
                cmdElem.AppendChild(lineDataPrint)
            End If

            'Check for Note
            If Len(gloDeliveryNote) > 0 Then
                lineDataPrint = gloCurrDoc.CreateElement("PRINTCENTERED")
                lineDataPrint.InnerText = Trim(gloDeliveryNote)
                cmdElem.AppendChild(lineDataPrint)
            End If

            If Len(gloDeliveryCity) > 0 Then
                lineDataPrint = gloCurrDoc.CreateElement("PRINTCENTERED")
                lineDataPrint.InnerText = gloDeliveryCity & ", " & Trim(gloDeliveryState) & " " & gloDeliveryPostalCode
                cmdElem.AppendChild(lineDataPrint)
            End If

        End If

        Exit Function
errhandler:
        reportErr(9, "createDeliveryDetail:" & Err.Description)
    End Function

    ''' <summary>
    ''' Scans every Promotion object in the depot until one has an ID equal to promoID, returning
    ''' its NAME, or "" when none matches. The enumeration signals its end by raising an error:
    ''' lastObj sets Isvalid False and resumes at the following statement, so the loop exits at its
    ''' next test. Errors while reading an object go to errhandler instead, which logs them and
    ''' returns "".
    ''' </summary>
    Public Function getPromoName(ByRef promoID As Integer) As String
        '=================================================================================
        'Purpose: Based on the Promo ID, find the back office Promo Name.
        '=================================================================================
        Dim thisPromoID As Integer
        Dim promoEnum As IberEnum
        Dim foundPromoObj As IberObject = Nothing
        Dim Isvalid As Boolean = True

        getPromoName = ""
        On Error GoTo lastObj
        ' If GetEnum itself fails, Isvalid turns False, First is skipped and the loop never runs.
        promoEnum = alohaDepot.GetEnum(AlohaObjectTypes.Promotion)
        If Isvalid = True Then
            foundPromoObj = promoEnum.First
        End If

        Do While Isvalid = True
            ' The handler is switched per statement: reading fields uses errhandler, while
            ' advancing with Next uses lastObj so the end of the list just stops the loop.
            On Error GoTo errhandler
            thisPromoID = foundPromoObj.GetLongVal("ID")
            If thisPromoID = promoID Then
                getPromoName = foundPromoObj.GetStringVal("NAME")
                Exit Do
            End If
            On Error GoTo lastObj
            foundPromoObj = promoEnum.Next
        Loop
        promoEnum = Nothing
        foundPromoObj = Nothing
        Exit Function
lastObj:
        Isvalid = False
        Resume Next
errhandler:
        reportErr(9, "Aloha Order Bridge: getPromoName:" & Err.Description)
    End Function

    ''' <summary>
    ''' Uses the same scan-until-error pattern as getPromoName over AlohaCompType objects, matching
    ''' ID against CompID and returning NAME, or "" when none matches.
    ''' </summary>
    Public Function getCompName(ByRef CompID As Integer) As String
        '=================================================================================
        'Purpose: Based on the comp ID, Find the back office Comp Name.
        '=================================================================================
        Dim thiscompID As Integer
        Dim compEnum As IberEnum
        Dim foundcompobj As IberObject = Nothing
        Dim Isvalid As Boolean = True

        getCompName = ""
        On Error GoTo lastObj
        compEnum = alohaDepot.GetEnum(AlohaObjectTypes.AlohaCompType)
        If Isvalid = True Then
            foundcompobj = compEnum.First
        End If

        Do While Isvalid = True
            On Error GoTo errhandler
            thiscompID = foundcompobj.GetLongVal("ID")
            If thiscompID = CompID Then
                getCompName = foundcompobj.GetStringVal("NAME")
                Exit Do
            End If
            On Error GoTo lastObj
            foundcompobj = compEnum.Next
        Loop

        compEnum = Nothing
        foundcompobj = Nothing
        Exit Function
lastObj:
        Isvalid = False
        Resume Next
errhandler:
        reportErr(9, "Aloha Order Bridge: getCompName:" & Err.Description)
    End Function

    ''' <summary>
    ''' Appends one left/right line per comp on the current check, then one per promo, each with the
    ''' looked-up name on the left and the amount shown as a deduction on the right. Requires
    ''' gloCurrCheckObject to be set by processCheckDetail. Both enumerations end through the shared
    ''' lastprom label, which clears Isvalid and resumes at the next statement.
    ''' </summary>
    Public Function createCheckPromos(ByRef cmdElem As XmlElement) As Boolean
        '=================================================================================
        'Purpose:Write Check Promos and Comps.
        '=================================================================================
        On Error GoTo errHandler

        Dim thisAmt As Double
        Dim thisName As String
        Dim dLineElem As XmlElement
        Dim lineElem As XmlElement
        Dim sysElem As XmlElement
        Dim styleElem As XmlElement
        Dim cpiElem As XmlElement

        Dim thisCode As Integer
        Dim compEnum As IberEnum
        Dim foundcompobj As IberObject = Nothing
        Dim promoEnum As IberEnum
        Dim foundPromoObj As IberObject = Nothing
        Dim Isvalid As Boolean

        sysElem = gloCurrDoc.CreateElement("PRINTSTYLE")
        cpiElem = gloCurrDoc.CreateElement("CPI")
        cpiElem.InnerText = "1"
        sysElem.AppendChild(cpiElem)
        styleElem = gloCurrDoc.CreateElement("STYLE")
        styleElem.InnerText = "0"
        sysElem.AppendChild(styleElem)
        cmdElem.AppendChild(sysElem)

        lineElem = gloCurrDoc.CreateElement("LINEFEED")
        lineElem.InnerText = "1"
        cmdElem.AppendChild(lineElem)

        Isvalid = True
        On Error GoTo lastprom
        compEnum = gloCurrCheckObject.GetEnum(AlohaObjectTypes.CheckComp)
        If Isvalid = True Then
            foundcompobj = compEnum.First
        End If
        On Error GoTo errHandler
        Do While Isvalid = True
            thisAmt = foundcompobj.GetDoubleVal("AMOUNT")
            thisCode = foundcompobj.GetLongVal("COMPTYPE_ID")

            ' Each comp costs a full scan of the comp types in getCompName; a type with no match
            ' prints with an empty left column.
            thisName = getCompName(thisCode)
            lineElem = gloCurrDoc.CreateElement("PRINTLEFTRIGHT")

            dLineElem = gloCurrDoc.CreateElement("LEFT")
            dLineElem.InnerText = thisName
            lineElem.AppendChild(dLineElem)

            dLineElem = gloCurrDoc.CreateElement("RIGHT")
            ' Amounts get a literal minus sign and two decimals; for example 2.5 prints as
            ' "-2.50".
            dLineElem.InnerText = String.Format("-{0:0.00}", thisAmt)
            lineElem.AppendChild(dLineElem)

            cmdElem.AppendChild(lineElem)
            On Error GoTo lastprom
            foundcompobj = compEnum.Next
        Loop
        compEnum = Nothing
        foundcompobj = Nothing

        ' Isvalid is reset because the comp loop ended by clearing it; without this the promo loop
        ' would never start.
        Isvalid = True
        On Error GoTo lastprom
        promoEnum = gloCurrCheckObject.GetEnum(AlohaObjectTypes.CheckPromo)
        If Isvalid = True Then
            foundPromoObj = promoEnum.First
        End If
        Do While Isvalid = True
            On Error GoTo errHandler
            thisAmt = foundPromoObj.GetDoubleVal("AMOUNT")
            thisCode = foundPromoObj.GetLongVal("PROMOTION_ID")
            thisName = getPromoName(thisCode)

            lineElem = gloCurrDoc.CreateElement("PRINTLEFTRIGHT")

            dLineElem = gloCurrDoc.CreateElement("LEFT")
            dLineElem.InnerText = thisName
            lineElem.AppendChild(dLineElem)

            dLineElem = gloCurrDoc.CreateElement("RIGHT")
            dLineElem.InnerText = String.Format("-{0:0.00}", thisAmt)
            lineElem.AppendChild(dLineElem)

            cmdElem.AppendChild(lineElem)
            On Error GoTo lastprom
            foundPromoObj = promoEnum.Next
        Loop
        promoEnum = Nothing
        foundPromoObj = Nothing

        Exit Function
lastprom:
        Isvalid = False
        Resume Next
errHandler:
        reportErr(9, "Aloha Order Bridge: createcheckpromos:" & Err.Description)
    End Function

    ''' <summary>
    ''' Gets the subtotal and tax for gloCheckID from Aloha, sums them into the total, and reads the
    ''' balance due separately. Prints Sub Total, Tax, Total and Balance Due lines, then feeds and a
    ''' partial cut close the ticket. It must run after the body is appended, because its elements
    ''' go to the end of COMMANDS.
    ''' </summary>
    Public Function createCheckFooter(ByRef cmdElem As XmlElement) As Boolean
        '========================================================================================
        'Purpose: Write out the Check Footer.
        '========================================================================================
        On Error GoTo errhandler
        Dim balAmt As Double
        Dim lineElem As XmlElement
        Dim dLineElem As XmlElement
        Dim sysElem As XmlElement
        Dim styleElem As XmlElement
        Dim cpiElem As XmlElement

        Dim rnd As Integer
        Dim total As Double
        Dim chkTotal As Double
        Dim chkTax As Double

        ' The total is the sum of the two values filled in here; for example 12.00 plus 0.96 gives
        ' 12.96, printed as "$12.96".
        gloAlohaCmd.GetCheckTotal(gloCheckID, chkTotal, chkTax)
        total = chkTax + chkTotal

        rnd = CInt(total)
        ' The balance comes from its own Aloha call, keyed by the interface's COM terminal ID and
        ' the check ID, not from the total computed above.
        balAmt = gloAlohaCmd.GetCheckBalance(gloInterfaceCredentials.COMTermID, gloCheckID)

        sysElem = gloCurrDoc.CreateElement("PRINTSTYLE")
        cpiElem = gloCurrDoc.CreateElement("CPI")
        cpiElem.InnerText = "1"
        sysElem.AppendChild(cpiElem)
        styleElem = gloCurrDoc.CreateElement("STYLE")
        styleElem.InnerText = "0"
        sysElem.AppendChild(styleElem)
        cmdElem.AppendChild(sysElem)

        lineElem = gloCurrDoc.CreateElement("LINEFEED")
        lineElem.InnerText = "1"
        cmdElem.AppendChild(lineElem)

        lineElem = gloCurrDoc.CreateElement("PRINTLEFTRIGHT")

        dLineElem = gloCurrDoc.CreateElement("LEFT")
        dLineElem.InnerText = "Sub Total"
        lineElem.AppendChild(dLineElem)

        dLineElem = gloCurrDoc.CreateElement("RIGHT")
        dLineElem.InnerText = Format(chkTotal, "$0.00")
        lineElem.AppendChild(dLineElem)
        cmdElem.AppendChild(lineElem)

        lineElem = gloCurrDoc.CreateElement("PRINTLEFTRIGHT")
        dLineElem = gloCurrDoc.CreateElement("LEFT")
        dLineElem.InnerText = "Tax"
        lineElem.AppendChild(dLineElem)

        dLineElem = gloCurrDoc.CreateElement("RIGHT")
        dLineElem.InnerText = Format(chkTax, "$0.00")
        lineElem.AppendChild(dLineElem)
        cmdElem.AppendChild(lineElem)

        lineElem = gloCurrDoc.CreateElement("LINEFEED")
        lineElem.InnerText = "1"
        cmdElem.AppendChild(lineElem)

        lineElem = gloCurrDoc.CreateElement("PRINTLEFTRIGHT")
        dLineElem = gloCurrDoc.CreateElement("LEFT")
        dLineElem.InnerText = "Total"
        lineElem.AppendChild(dLineElem)

        dLineElem = gloCurrDoc.CreateElement("RIGHT")
        dLineElem.InnerText = Format(total, "$0.00")
        lineElem.AppendChild(dLineElem)
        cmdElem.AppendChild(lineElem)

        lineElem = gloCurrDoc.CreateElement("LINEFEED")
        lineElem.InnerText = "1"
        cmdElem.AppendChild(lineElem)

        ' Balance Due prints in STYLE 2, unlike the STYLE 0 totals above it; STYLE 1 is set
        ' afterwards, before the closing feeds.
        sysElem = gloCurrDoc.CreateElement("PRINTSTYLE")
        cpiElem = gloCurrDoc.CreateElement("CPI")
        cpiElem.InnerText = "1"
        sysElem.AppendChild(cpiElem)
        styleElem = gloCurrDoc.CreateElement("STYLE")
        styleElem.InnerText = "2"
        sysElem.AppendChild(styleElem)
        cmdElem.AppendChild(sysElem)

        lineElem = gloCurrDoc.CreateElement("PRINTLEFTRIGHT")

        dLineElem = gloCurrDoc.CreateElement("LEFT")
        dLineElem.InnerText = "Balance Due"
        lineElem.AppendChild(dLineElem)

        dLineElem = gloCurrDoc.CreateElement("RIGHT")
        dLineElem.InnerText = Format(balAmt, "$0.00")
        lineElem.AppendChild(dLineElem)
        cmdElem.AppendChild(lineElem)

        sysElem = gloCurrDoc.CreateElement("PRINTSTYLE")
        cpiElem = gloCurrDoc.CreateElement("CPI")
        cpiElem.InnerText = "1"
        sysElem.AppendChild(cpiElem)
        styleElem = gloCurrDoc.CreateElement("STYLE")
        styleElem.InnerText = "1"
        sysElem.AppendChild(styleElem)
        cmdElem.AppendChild(sysElem)

        lineElem = gloCurrDoc.CreateElement("POSTLINEFEEDS")
        lineElem.InnerText = "3"
        cmdElem.AppendChild(lineElem)

        lineElem = gloCurrDoc.CreateElement("LINEFEED")
        lineElem.InnerText = "1"
        cmdElem.AppendChild(lineElem)

        ' The partial cut follows one feed, and one more post-feed is queued after it.
        lineElem = gloCurrDoc.CreateElement("CUT")
        lineElem.InnerText = "PARTIAL"
        cmdElem.AppendChild(lineElem)

        lineElem = gloCurrDoc.CreateElement("POSTLINEFEEDS")
        lineElem.InnerText = "1"
        cmdElem.AppendChild(lineElem)

        Exit Function
errhandler:
        reportErr(9, "Aloha Order Bridge: createCheckFooter:" & Err.Description)

    End Function

    ''' <summary>
    ''' Looks the check up by ID and keeps the first result. The name comes from the first category
    ''' of the first check section in the depot. Both are stored in gloCheckID and gloCheckName. A
    ''' positive ID is returned only if it matches the found check's ID; a zero or negative ID
    ''' returns whatever object was found. stepNum tags the log message with the last stage reached,
    ''' and any error returns Nothing.
    ''' </summary>
    Public Function getCurrentCheckObj(ByVal thisCheckID As Integer) As IberObject
        '================================================================================================
        'Purpose: Retrieve the current check object.
        '================================================================================================
        Dim stepNum As Integer = 1

        On Error GoTo errhandler
        Dim outchkEnum As IberEnum
        Dim outchkObject As IberObject
        Dim checkSectionEnum As IberEnum
        Dim checkSectionObject As IberObject
        Dim thisCatEnum As IberEnum
        Dim thisCatObject As IberObject

        outchkEnum = alohaDepot.FindObjectFromId(AlohaObjectTypes.CurrentCheck, thisCheckID)
        outchkObject = outchkEnum.First()
        stepNum = 2

        checkSectionEnum = alohaDepot.GetEnum(AlohaObjectTypes.ChkSctn)
        checkSectionObject = checkSectionEnum.First()

        stepNum = 4
        ' The category is taken from the first check section in the whole depot, not from
        ' outchkObject.
        thisCatEnum = checkSectionObject.GetEnum(AlohaObjectTypes.CheckCtgy)
        thisCatObject = thisCatEnum.First()
        stepNum = 5
        ' These globals are overwritten on every call, before the ID test below; a mismatch puts
        ' the requested ID back, so the footer's totals stay those of the requested check.
        gloCheckID = outchkObject.GetLongVal("ID")
        gloCheckName = thisCatObject.GetStringVal("NAME")
        If thisCheckID > 0 Then
            If gloCheckID = thisCheckID Then
                stepNum = 6
                getCurrentCheckObj = outchkObject
            Else
                gloCheckID = thisCheckID
                getCurrentCheckObj = Nothing
            End If
        Else
            getCurrentCheckObj = outchkObject
        End If

        checkSectionEnum = Nothing
        checkSectionObject = Nothing
        outchkEnum = Nothing
        outchkObject = Nothing
        thisCatEnum = Nothing
        thisCatObject = Nothing
        Exit Function

errhandler:
        reportErr(9, "Aloha Order Bridge: getCurrentCheckObj(): STEP:" & stepNum.ToString & "; " & Err.Description)
    End Function

    ''' <summary>
    ''' Merges duplicate lines in gloItems in place. For each live item (Qty above 0), every other
    ''' live item with the same ItemID and an identical ModList string has its Qty added in, and is
    ''' then zeroed with an empty ModList. For example, three entries of one item with the same
    ''' modifiers and Qty 1, 2 and 1 become one line of Qty 4 and two lines of Qty 0. Items are told
    ''' apart by EntryID, so two entries sharing an EntryID never merge.
    ''' </summary>
    Public Function condenseCheckItems() As Boolean
        '========================================================================================
        'Purpose: For all the items in the Item Array, condense if matched based on Item ID
        'and matched modifier lists. ORDERED Qty was already condensed as it was pulled in.
        '========================================================================================
        On Error GoTo errhandler
        Dim curritem As clsItem
        Dim nextitem As clsItem
        For Each curritem In gloItems
            If curritem.Qty > 0 Then
                For Each nextitem In gloItems
                    ' A zeroed item fails the Qty test, so it is never absorbed twice, and when
                    ' the outer loop reaches it, it does not act as a merge target.
                    If Not curritem.EntryID = nextitem.EntryID And nextitem.Qty > 0 Then
                        If curritem.ItemID = nextitem.ItemID Then
                            If curritem.ModList = nextitem.ModList Then
                                curritem.Qty = curritem.Qty + nextitem.Qty
                                nextitem.Qty = 0
                                nextitem.ModList = ""
                            End If
                        End If
                    End If
                Next
            End If
        Next
        Exit Function
errhandler:
        reportErr(9, "Aloha Order Bridge: condenseCheckItems:" & Err.Description)
    End Function

    ''' <summary>
    ''' Returns True without writing anything, not even the item count, when gloItems is empty.
    ''' Otherwise it condenses duplicates, then prints every item with Qty above 0 except the
    ''' contact menu item, followed by that item's messages and modifiers, and finally an ITEM COUNT
    ''' line.
    ''' </summary>
    Public Function writeCheckItems(ByRef cmdElem As XmlElement) As Boolean
        '========================================================================================
        'Purpose: Loop through all visible Items and write to the check.
        '========================================================================================
        On Error GoTo errhandler
        Dim curritem As clsItem
        Dim f As Double
        Dim i As Integer

        Dim MsgArray As String()
        Dim ModArray As String()
        Dim cnItemCnt As Integer

        If gloItems.Count = 0 Then Return True
        condenseCheckItems()

        Dim trgtElem As XmlElement
        Dim lineElem As XmlElement
        Dim sysElem As XmlElement
        Dim styleElem As XmlElement
        Dim cpiElem As XmlElement

        lineElem = gloCurrDoc.CreateElement("LINEFEED")
        lineElem.InnerText = "1"
        cmdElem.AppendChild(lineElem)

        sysElem = gloCurrDoc.CreateElement("PRINTSTYLE")
        cpiElem = gloCurrDoc.CreateElement("CPI")
        cpiElem.InnerText = "1"
        sysElem.AppendChild(cpiElem)
        styleElem = gloCurrDoc.CreateElement("STYLE")
        styleElem.InnerText = "0"
        sysElem.AppendChild(styleElem)
        cmdElem.AppendChild(sysElem)

        For Each curritem In gloItems
            If Not curritem.ItemID = gloContactMenuItemID And curritem.Qty > 0 Then
                ' Counts quantities, not lines: a line of Qty 3 adds 3, while the skipped contact
                ' item and zeroed duplicates add nothing.
                cnItemCnt += curritem.Qty

                lineElem = gloCurrDoc.CreateElement("PRINTLEFTRIGHT")

                trgtElem = gloCurrDoc.CreateElement("LEFT")
                ' The quantity prefix appears only above 1; for example Qty 2 gives "(2) " before
                ' the description.
                If curritem.Qty > 1 Then
                    trgtElem.InnerText = "(" & curritem.Qty & ") " & curritem.Desc
                Else
                    trgtElem.InnerText = curritem.Desc
                End If
                lineElem.AppendChild(trgtElem)

                trgtElem = gloCurrDoc.CreateElement("RIGHT")
                f = curritem.Price * curritem.Qty
                ' The extended price is Price times Qty; a zero or negative result leaves the
                ' right column empty.
                If f > 0 Then trgtElem.InnerText = Format(f, "$0.00")
                lineElem.AppendChild(trgtElem)

                cmdElem.AppendChild(lineElem)
                ' Write out the Item Message.
                If Len(curritem.MsgList) > 0 Then
                    ' Element 0 of the split is skipped, so text before the first "%" never
                    ' prints; "%NO ICE%EXTRA" gives the lines "NO ICE" and "EXTRA".
                    MsgArray = Split(curritem.MsgList, "%")
                    For i = (LBound(MsgArray) + 1) To UBound(MsgArray)
                        lineElem = gloCurrDoc.CreateElement("PRINTLINE")
                        lineElem.InnerText = MsgArray(i)
                        cmdElem.AppendChild(lineElem)
                    Next
                End If
                If Len(curritem.ModList) > 0 Then
                    ' Unlike messages, every non-empty piece of ModList prints, indented two
                    ' spaces with an empty right column; empty pieces from a leading or doubled
                    ' "%" are dropped.
                    ModArray = Split(curritem.ModList, "%")

                    For i = LBound(ModArray) To UBound(ModArray)
                        ' Modifier Handling
                        If Len(ModArray(i)) > 0 Then
                            lineElem = gloCurrDoc.CreateElement("PRINTLEFTRIGHT")
                            trgtElem = gloCurrDoc.CreateElement("LEFT")
                            trgtElem.InnerText = "  " & ModArray(i)
                            lineElem.AppendChild(trgtElem)
                            trgtElem = gloCurrDoc.CreateElement("RIGHT")
                            lineElem.AppendChild(trgtElem)
                            cmdElem.AppendChild(lineElem)
                        End If
                    Next i
                End If
            End If
        Next

        lineElem = gloCurrDoc.CreateElement("LINEFEED")
        lineElem.InnerText = "1"
        cmdElem.AppendChild(lineElem)

        lineElem = gloCurrDoc.CreateElement("PRINTLINE")
        lineElem.InnerText = "ITEM COUNT: " & cnItemCnt.ToString
        cmdElem.AppendChild(lineElem)

        Return True
errhandler:
        reportErr(9, "Aloha Order Bridge: writeCheckItems:" & Err.Description)
    End Function

End Module
