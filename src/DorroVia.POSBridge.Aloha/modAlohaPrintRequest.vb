Imports System.Xml

Module modAlohaPrintRequest

    ''' <summary>
    ''' A failed request does not stop the ones after it: each gets a PRINTREQUEST in the response
    ''' with its PRINTERID and SYSTEMERRORS (1 when it failed). This handler only covers errors in
    ''' finding or walking the list.
    ''' </summary>
    Public Function processPrintRequests(ByRef printRequestsElem As XmlElement) As Boolean
        On Error GoTo Err_Section
        Dim printRequestElem As XmlElement
        Dim printResponseElem As XmlElement
        Dim printRequestList As XmlNodeList
        Dim loopCount As Integer
        ' Matches PRINTREQUEST elements at any depth below the given element, not only direct
        ' children.
        printRequestList = printRequestsElem.GetElementsByTagName("PRINTREQUEST")
        For loopCount = 0 To printRequestList.Count - 1
            printRequestElem = printRequestList.Item(loopCount)
            printResponseElem = gloPOSResponse.CreateElement("PRINTREQUEST")
            printResponseElem.SetAttribute("PRINTERID", printRequestElem.GetAttribute("PRINTERID"))
            printResponseElem.SetAttribute("SYSTEMERRORS", IIf(processPrintRequest(printRequestElem), 0, 1))
            gloPOSResponseElem.AppendChild(printResponseElem)
        Next
        Return True

' A message box blocks until someone dismisses it.
Err_Section:
        MsgBox("processPrintRequests:" & Err.Description, MsgBoxStyle.Critical, "ALOHA POS ORDER BRIDGE ERROR")
        Return False
    End Function

    Public Function processPrintRequest(ByRef printRequestElem As XmlElement) As Boolean
        Dim commandsElem As XmlElement
        Dim currNode As XmlElement
        Dim printNum As Integer
        Dim loopCount As Integer
        Dim printerList As String
        Dim printerArray() As String
        Dim printRootElem As XmlElement
        Dim printElem As XmlElement
        Dim printerIdStr As String = String.Empty
        On Error GoTo Err_Section
        ' A PRINTERID that is missing or empty falls back to the configured message printer list.
        If printRequestElem.Attributes.Count > 0 Then
            printerIdStr = printRequestElem.GetAttribute("PRINTERID")
        End If

        If Len(printerIdStr) > 0 Then
            printerList = printerIdStr
        Else
            printerList = gloMsgPrinterList
        End If

        ' Each request gets a new document in gloCurrDoc, which replaces the previous one.
        gloCurrDoc = New XmlDocument

        printRootElem = gloCurrDoc.CreateElement("PRINT")
        gloCurrDoc.AppendChild(printRootElem)

        commandsElem = gloCurrDoc.CreateElement("COMMANDS")
        printRootElem.AppendChild(commandsElem)

        currNode = gloCurrDoc.CreateElement("DOCTYPE")
        currNode.InnerText = 2 'checkPaper, kitchenPaper, receiptpaper
        printRootElem.AppendChild(currNode)

        printElem = gloCurrDoc.CreateElement("PRINTER") 'used to pick the printer id and to assign
        printRootElem.AppendChild(printElem)

        currNode = gloCurrDoc.CreateElement("SETCODEPAGE")
        commandsElem.AppendChild(currNode)
        currNode = gloCurrDoc.CreateElement("STOPJOURNAL")
        commandsElem.AppendChild(currNode)
        currNode = gloCurrDoc.CreateElement("STOPJOURNAL")  'Seems to fire twice, solves a problem
        commandsElem.AppendChild(currNode)

        'appending each commands onto the end of a print command in order
        Dim printStyle As XmlElement
        For loopCount = 1 To printRequestElem.ChildNodes.Count
            commandsElem.AppendChild(gloCurrDoc.ImportNode(printRequestElem.ChildNodes(loopCount - 1), True))
        Next

        printStyle = gloCurrDoc.CreateElement("PRINTSTYLE")

        currNode = gloCurrDoc.CreateElement("CPI")
        currNode.InnerText = 1 'Command=  or cpi12=17 cpi10=20
        printStyle.AppendChild(currNode)

        currNode = gloCurrDoc.CreateElement("STYLE")
        currNode.InnerText = 1 '1 = regular print
        printStyle.AppendChild(currNode)
        commandsElem.AppendChild(printStyle)

        currNode = gloCurrDoc.CreateElement("POSTLINEFEEDS")
        currNode.InnerText = 3 'alittle separation between tickets
        commandsElem.AppendChild(currNode)

        currNode = gloCurrDoc.CreateElement("LINEFEED")
        currNode.InnerText = 1 : commandsElem.AppendChild(currNode) 'something was wrong so have to design around bug of no linefeed generated

        currNode = gloCurrDoc.CreateElement("CUT") 'needed to force a cut at end
        currNode.InnerText = "PARTIAL" : commandsElem.AppendChild(currNode)

        currNode = gloCurrDoc.CreateElement("POSTLINEFEEDS")
        currNode.InnerText = 1
        commandsElem.AppendChild(currNode)
        ' The list is comma-separated, and the same document is sent once per printer with only
        ' the PRINTER text changed. An entry that is blank or not a number fails in CInt and jumps
        ' to the handler, so the printers after it get nothing and False is returned. An empty
        ' list splits into one empty entry and fails the same way.
        printerArray = Split(printerList, ",", -1, CompareMethod.Binary)

        For loopCount = LBound(printerArray) To UBound(printerArray)
            printNum = CInt(Trim(printerArray(loopCount)))
            printElem.InnerText = printNum
            gloAlohaPrintCmd.PrintStream(gloCurrDoc.OuterXml)
        Next loopCount
        Return True

Err_Section:
        MsgBox("processPrintRequest:" & Err.Description, MsgBoxStyle.Critical, "ALOHA POS ORDER BRIDGE ERROR")
        Return False

    End Function

End Module
