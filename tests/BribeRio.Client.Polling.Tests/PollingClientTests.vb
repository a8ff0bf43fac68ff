Imports System.IO
Imports System.Xml
Imports Xunit

''' <summary>
''' The polling client's jobs, run as a user runs them: the program started from a store's
''' installation, requests sent with the in-store web service stand-in, the POS provider (007)
''' working on the POS stand-in.
''' </summary>
Public Class PollingClientTests
    Implements IClassFixture(Of PollingClient)

    ''' <summary>
    ''' xUnit builds one PollingClient for the whole class, so every test here talks to the same
    ''' running program, order folder and print folders. Each test that places an order uses its own
    ''' ORDERID and EXTCHECKID so that its checks stay apart from the others'.
    ''' </summary>
    Private ReadOnly client As PollingClient

    Public Sub New(fixture As PollingClient)
        client = fixture
    End Sub

    ''' <summary>
    ''' A reply that begins with "FAIL:" fails the test with that text as the message, before
    ''' LoadXml would throw a parse error on it; any other reply must be well-formed XML.
    ''' </summary>
    Private Shared Function Reply(installation As PollingClient, request As String) As XmlDocument
        Dim text = installation.Send(request)
        Assert.False(text.StartsWith("FAIL:"), text)
        Reply = New XmlDocument
        Reply.LoadXml(text)
    End Function

    ''' <summary>Sends one ADDCHECK order; the ADDCHECK of the reply's CHECKRESPONSES.</summary>
    Private Shared Function PlaceOrder(installation As PollingClient, attributes As String, children As String) As XmlElement
        ' The attributes go straight into the ADDCHECK start tag, so callers pass them already
        ' quoted, for example ORDERID=""5001"" EXTCHECKID=""WEB5001"". EXTTERMID W1, EXTREQUESTID
        ' R1 and ORDERMODE 2 are the same for every order.
        Dim doc = Reply(installation, "<POSREQUEST EXTTERMID=""W1"" EXTREQUESTID=""R1""><CHECKREQUESTS><ADDCHECK ORDERMODE=""2"" " & attributes & ">" & children & "</ADDCHECK></CHECKREQUESTS></POSREQUEST>")
        ' If the reply has no ADDCHECK under CHECKRESPONSES this returns Nothing, and the caller
        ' fails on its first GetAttribute.
        Return CType(doc.SelectSingleNode("/POSRESPONSE/CHECKRESPONSES/ADDCHECK"), XmlElement)
    End Function

    ''' <summary>
    ''' Items 1003 and 1004, one of each; they come back as "French Fries" and "Soda", and with tax
    ''' the polling tests expect a check total of 5.29.
    ''' </summary>
    Private Const FriesAndSoda As String = "<ITEMREQUESTS><ADDITEM ITEMID=""1003"" QTY=""1""/><ADDITEM ITEMID=""1004"" QTY=""1""/></ITEMREQUESTS>"

    ''' <summary>
    ''' The POS's own check ID sits on the GETCHECKDETAILS child of the ADDCHECK reply; tests use it
    ''' to find the check again in later requests.
    ''' </summary>
    Private Shared Function InternalCheckId(addCheck As XmlElement) As String
        Return CType(addCheck.SelectSingleNode("GETCHECKDETAILS"), XmlElement).GetAttribute("INTCHECKID")
    End Function

    <Fact>
    Public Sub PosStatusAnswersReadyWithTheRequestIds()
        ' T7 and R9 differ from the W1 and R1 that PlaceOrder sends, so the assertions show the
        ' IDs are echoed from this request.
        Dim doc = Reply(client, "<POSREQUEST EXTTERMID=""T7"" EXTREQUESTID=""R9""><POSSTATUS>status?</POSSTATUS></POSREQUEST>")

        Assert.Equal("T7", doc.DocumentElement.GetAttribute("EXTTERMID"))
        Assert.Equal("R9", doc.DocumentElement.GetAttribute("EXTREQUESTID"))
        Dim status = CType(doc.SelectSingleNode("/POSRESPONSE/POSSTATUS"), XmlElement)
        Assert.Equal("READY", status.GetAttribute("DESC"))
        Assert.Equal("1", status.GetAttribute("ID"))
    End Sub

    <Fact>
    Public Sub PosMenuAnswersTheMenuExtractedFromThePosData()
        ' The menu reply's root is STOREMENU, not POSRESPONSE. Item 1001's description and price
        ' come from the POS sample data that the fixture copied into IBERDIR.
        Dim doc = Reply(client, "<POSREQUEST><POSMENU>ALL</POSMENU></POSREQUEST>")

        Assert.Equal("STOREMENU", doc.DocumentElement.Name)
        Dim burger = CType(doc.SelectSingleNode("/STOREMENU/MENUITEMS/MENUITEM[@ITEMID='1001']"), XmlElement)
        Assert.Equal("Cheeseburger", burger.GetAttribute("LONGDESC"))
        Assert.Equal("8.5", burger.GetAttribute("PRICE"))
    End Sub

    <Fact>
    Public Sub OrderIsPlacedAndTheSameOrderIdIsAnsweredFromMemory()
        ' The first send must report no system errors, a total of 5.29 and DONOTRESEND TRUE.
        Dim first = PlaceOrder(client, "ORDERID=""5001"" EXTCHECKID=""WEB5001""", FriesAndSoda)
        Assert.Equal("0", first.GetAttribute("SYSTEMERRORS"))
        Assert.Equal("5.29", first.GetAttribute("POSCHECKTOTAL"))
        Assert.Equal("TRUE", first.GetAttribute("DONOTRESEND"))

        ' The same order is sent again. Its reply must match the first one's XML exactly, and the
        ' log must say the order was already processed, which shows it was not placed a second
        ' time.
        Dim again = PlaceOrder(client, "ORDERID=""5001"" EXTCHECKID=""WEB5001""", FriesAndSoda)

        Assert.Equal(first.OuterXml, again.OuterXml)
        Assert.Contains("Online Order 5001 previously successfully processed!", client.Log())
    End Sub

    <Fact>
    Public Sub DeliveryTicketIsLoggedInTheLogsNotTheErrors()
        ' A delivery order with contact and address. The fixture set DELTICKETPRINTERID to 2, so
        ' the ticket is printed and reported once under LOGS while ERRORS keeps a count of 0.
        Dim doc = Reply(client, "<POSREQUEST><CHECKREQUESTS><ADDCHECK ORDERMODE=""2"" ORDERID=""5008"" EXTCHECKID=""WEB5008"">" &
            "<CONTACT FIRSTNAME=""Ann"" LASTNAME=""Lee"" PHONE1=""555-0101""/><DELIVERY ADDRESS1=""1 Elm St"" CITY=""Springfield"" STATE=""IL"" POSTALCODE=""62701""/>" & FriesAndSoda & "</ADDCHECK></CHECKREQUESTS></POSREQUEST>")

        Assert.Equal("0", doc.SelectSingleNode("/POSRESPONSE/ERRORS/@COUNT").Value)
        Assert.Equal("1", doc.SelectSingleNode("/POSRESPONSE/LOGS/@COUNT").Value)
        Assert.Contains("PRINTED DELIVERY TICKET:", doc.SelectSingleNode("/POSRESPONSE/LOGS/LOG/@TEXT").Value)
    End Sub

    <Fact>
    Public Sub PrintRequestGoesToThePrinterItNames()
        Dim doc = Reply(client, "<POSREQUEST><PRINTREQUESTS><PRINTREQUEST PRINTERID=""2""><LINE>Order 5002 is ready</LINE></PRINTREQUEST></PRINTREQUESTS></POSREQUEST>")

        Assert.NotNull(doc.SelectSingleNode("/POSRESPONSE/PRINTRESPONSES"))
        Dim jobs = Directory.GetFiles(Path.Combine(client.IberDir, "TMP", "PRINT", "2"))
        Assert.Contains(jobs, Function(job) File.ReadAllText(job).Contains("<LINE>Order 5002 is ready</LINE>"))
    End Sub

    <Fact>
    Public Sub CheckDetailsListTheEntriesOfTheCheck()
        Dim placed = PlaceOrder(client, "ORDERID=""5003"" EXTCHECKID=""WEB5003""", FriesAndSoda)

        ' The check is looked up by the internal ID from the ADDCHECK reply, and its entries must
        ' come back in the order they were added.
        Dim doc = Reply(client, "<POSREQUEST><GETCHECKDETAILS INTCHECKID=""" & InternalCheckId(placed) & """/></POSREQUEST>")

        Dim names = doc.SelectNodes("/POSRESPONSE/GETCHECKDETAILS/CHECK/ENTRIES/ENTRY/@DISP_NAME").Cast(Of XmlNode).Select(Function(n) n.Value)
        Assert.Equal({"French Fries", "Soda"}, names)
    End Sub

    <Fact>
    Public Sub ActiveEmployeesLeaveOutTheTerminated()
        Dim doc = Reply(client, "<POSREQUEST><GETACTIVEEMPLOYEES/></POSREQUEST>")

        ' Assert.Equal compares the sequences in order, so the reply must list exactly 100, 101
        ' and 102 and no other employee.
        Dim ids = doc.SelectNodes("/POSRESPONSE/GETACTIVEEMPLOYEES/EMPLOYEE/@ID").Cast(Of XmlNode).Select(Function(n) n.Value)
        Assert.Equal({"100", "101", "102"}, ids)
    End Sub

    <Fact>
    Public Sub ForceLogoutFindsNoOneLoggedInAfterTheProvidersOwnLogout()
        Dim doc = Reply(client, "<POSREQUEST><FORCELOGOUT/></POSREQUEST>")

        ' Only the element's inner text is compared, exactly and with case.
        Assert.Equal("No One Logged In", doc.SelectSingleNode("/POSRESPONSE/FORCELOGOUT").InnerText)
    End Sub

    <Fact>
    Public Sub OpenChecksOnTableListTheCheckPlacedThere()
        ' Table 2 is named on the order. Contains is used, so other open checks on that table do
        ' not fail the test.
        Dim placed = PlaceOrder(client, "ORDERID=""5004"" EXTCHECKID=""WEB5004"" TABLENUMBER=""2""", FriesAndSoda)

        Dim doc = Reply(client, "<POSREQUEST><GETOPENCHECKSONTABLE TABLENUMBER=""2""/></POSREQUEST>")

        Dim ids = doc.SelectNodes("/POSRESPONSE/GETOPENCHECKSONTABLE/INTCHECKID").Cast(Of XmlNode).Select(Function(n) n.InnerText)
        Assert.Contains(InternalCheckId(placed), ids)
    End Sub

    <Fact>
    Public Sub ClosedChecksListAPaidCheck()
        ' Tender 1 pays 10.00, more than the order's 5.29 total, so the check can close and show
        ' up among the closed checks.
        Dim placed = PlaceOrder(client, "ORDERID=""5005"" EXTCHECKID=""WEB5005""", FriesAndSoda & "<PAYMENTREQUESTS><ADDTENDER TENDERID=""1"" AMOUNT=""10.00""/></PAYMENTREQUESTS>")

        Dim doc = Reply(client, "<POSREQUEST><GETCLOSEDCHECKS/></POSREQUEST>")

        Dim ids = doc.SelectNodes("/POSRESPONSE/GETCLOSEDCHECKS/INTCHECKID").Cast(Of XmlNode).Select(Function(n) n.InnerText)
        Assert.Contains(InternalCheckId(placed), ids)
    End Sub

    <Fact>
    Public Sub SplitCheckMovesAnEntryToANewCheck()
        Dim placed = PlaceOrder(client, "ORDERID=""5006"" EXTCHECKID=""WEB5006"" TABLENUMBER=""3""", FriesAndSoda)
        ' The soda's entry ID is read from the GETCHECKDETAILS inside the ADDCHECK reply itself,
        ' so no extra details request is needed.
        Dim soda = CType(placed.SelectSingleNode("GETCHECKDETAILS/CHECK/ENTRIES/ENTRY[@ITEMID='1004']"), XmlElement)

        ' The split must return two GETCHECKDETAILS: first the original check, left with only the
        ' fries, then the new check holding the soda.
        Dim doc = Reply(client, "<POSREQUEST><SPLITCHECK INTCHECKID=""" & InternalCheckId(placed) & """ LOGINEMPLOYEE=""101""><ENTRY ID=""" & soda.GetAttribute("ID") & """/></SPLITCHECK></POSREQUEST>")

        Dim checks = doc.SelectNodes("/POSRESPONSE/SPLITCHECK/GETCHECKDETAILS")
        Assert.Equal(2, checks.Count)
        Assert.Equal("French Fries", checks(0).SelectSingleNode("CHECK/ENTRIES/ENTRY/@DISP_NAME").Value)
        Assert.Equal("Soda", checks(1).SelectSingleNode("CHECK/ENTRIES/ENTRY/@DISP_NAME").Value)
    End Sub

    <Fact>
    Public Sub PullOrderPlacesTheServersOrderPublishesAndPostsTheResponse()
        File.WriteAllText(Path.Combine(client.Orders, "OrderP77.xml"),
            "<POSREQUEST EXTTERMID=""WEB"" EXTREQUESTID=""P77""><CHECKREQUESTS><ADDCHECK ORDERID=""5077"" EXTCHECKID=""WEB5077"" ORDERMODE=""2"">" & FriesAndSoda & "</ADDCHECK></CHECKREQUESTS></POSREQUEST>")

        Dim doc = Reply(client, "<PULLORDER>P77</PULLORDER>")

        ' The reply carries the server order's EXTREQUESTID P77, not an ID from the PULLORDER
        ' request. The same text must be published to PubDir as OrderP77.xml.
        Dim placed = CType(doc.SelectSingleNode("/POSRESPONSE[@EXTREQUESTID='P77']/CHECKRESPONSES/ADDCHECK"), XmlElement)
        Assert.Equal("WEB5077", placed.GetAttribute("EXTCHECKID"))
        Assert.Equal(doc.OuterXml, File.ReadAllText(Path.Combine(client.PubDir, "OrderP77.xml")))
        ' The posted copy can arrive after the reply, so the test polls for it for up to 60
        ' seconds. Single then requires exactly one posted file.
        PollingClient.WaitFor(Function() Directory.GetFiles(client.Orders, "Posted*.xml").Length > 0)
        Assert.Equal(doc.OuterXml, File.ReadAllText(Directory.GetFiles(client.Orders, "Posted*.xml").Single()))
    End Sub

    <Fact>
    Public Sub PullOrderOfAnUnknownIdFailsWithTheServersError()
        ' P78 was never written to the orders folder, so the server's not-found message must come
        ' back after the FAIL prefix.
        Assert.Equal("FAIL: Order P78 Not Found", client.Send("<PULLORDER>P78</PULLORDER>"))
    End Sub

    <Fact>
    Public Sub EmptyRequestIsRefused()
        ' Send writes an empty request.xml; the refusal comes back as a FAIL line.
        Assert.Equal("FAIL: Request Is Empty", client.Send(""))
    End Sub

    <Fact>
    Public Sub MalformedRequestGivesTheParserMessage()
        ' The request is left unclosed. Only the prefix is checked, because the parser's own
        ' message follows it.
        Assert.StartsWith("FAIL: Unexpected Exception Caught: ", client.Send("<POSREQUEST><POSSTATUS>"))
    End Sub

    <Fact>
    Public Sub ProgramEndsWhenTheProviderCannotBeLoaded()
        ' This constructor only rewrites the provider type in the .config and starts nothing. The
        ' test starts the program itself, and the program must exit within 60 seconds and log the
        ' failure. Using then kills any leftover process and deletes the folder.
        Using installation As New PollingClient("DorroVia.POSBridge.Aloha.NoSuchProvider")
            Dim program = installation.Run("BribeRio.Client.Polling.exe", "")
            Assert.True(program.WaitForExit(60000))
            Assert.Contains("POS Order Bridge Initialization Failed - Program Ending", installation.Log())
        End Using
    End Sub
End Class
