Imports System.IO
Imports System.Xml
Imports Xunit

''' <summary>
''' Online orders (ADDCHECK) as the polling client hands them to the provider, entered on the POS
''' stand-in; what the POS holds is read back from the reply's GETCHECKDETAILS, what it printed from
''' its print folders (IBERDIR\TMP\PRINT\printer).
''' </summary>
Public Class AddCheckTests

    ''' <summary>
    ''' Item 1001 with modifiers 2002 and 2004 at MODCODE 1, a nested MODMOD 2008 under 2004,
    ''' modifier 2006 at MODCODE 2, and a kitchen message. The tests read these back as Medium,
    ''' Bacon, Extra Crispy, Onions (printed as NO Onions) and "cut in half".
    ''' </summary>
    Private Const Burger As String =
        "<ADDITEM ITEMID=""1001"" FOR=""Ann""><MODITEM ITEMID=""2002"" MODCODE=""1""/>" &
        "<MODITEM ITEMID=""2004"" MODCODE=""1""><MODMOD ITEMID=""2008"" MODCODE=""1""/></MODITEM>" &
        "<MODITEM ITEMID=""2006"" MODCODE=""2""/><KITCHENMSG>cut in half</KITCHENMSG></ADDITEM>"
    ''' <summary>
    ''' Two of item 1003 at 2.95 each, 5.90 in all; several tests' sums build on this figure.
    ''' </summary>
    Private Const Fries As String = "<ADDITEM ITEMID=""1003"" QTY=""2"" FOR=""Bo""/>"

    Private Shared Function Order(attributes As String, children As String) As String
        ' EXTCHECKID W1, ORDERID A77 and ORDERMODE 2 are the same for every order. A77 appears on
        ' the check and on slips as "ONLINE:A77", "ONLINE ORDER A77" and "ONLINE ORDER ID:A77".
        Return "<ADDCHECK EXTCHECKID=""W1"" ORDERID=""A77"" ORDERMODE=""2"" " & attributes & ">" & children & "</ADDCHECK>"
    End Function

    Private Shared Function AddCheck(reply As XmlDocument) As XmlElement
        ' The provider's reply has ADDCHECK directly under POSRESPONSE, with no CHECKRESPONSES
        ' level between them.
        Return DirectCast(reply.SelectSingleNode("/POSRESPONSE/ADDCHECK"), XmlElement)
    End Function

    ''' <summary>The names of the check's entries that are not voided.</summary>
    Private Shared Function Names(reply As XmlDocument) As String()
        ' The entries keep their document order, so Assert.Equal also checks the order in which
        ' the POS holds them. MOD_CODE 8 marks the entries that are skipped.
        Return reply.SelectNodes("//GETCHECKDETAILS/CHECK/ENTRIES/ENTRY").Cast(Of XmlElement).Where(Function(e) e.GetAttribute("MOD_CODE") <> "8").Select(Function(e) e.GetAttribute("DISP_NAME")).ToArray()
    End Function

    ''' <summary>The PRINTCENTERED and PRINTLINE texts of each job printed on the printer.</summary>
    Private Shared Function Printed(site As AlohaSite, printer As Integer) As List(Of String())
        ' Each printer has its own folder, named by its number. If nothing was printed the folder
        ' is absent, and the result is an empty list rather than an exception.
        Dim dir = Path.Combine(site.IberDir, "TMP", "PRINT", printer.ToString())
        If Not Directory.Exists(dir) Then Return New List(Of String())
        ' Jobs are taken in file-name order, and the tests index them as slips(0), slips(1) and
        ' slips(2) in that order.
        Return Directory.GetFiles(dir).OrderBy(Function(f) f).Select(
            Function(f)
                Dim doc As New XmlDocument
                doc.Load(f)
                ' LEFT is included, so a PRINTLEFTRIGHT row adds its left-hand text. Each job's
                ' texts stay in document order.
                Return doc.SelectNodes("//PRINTCENTERED|//PRINTLINE|//LEFT").Cast(Of XmlElement).Select(Function(e) e.InnerText).ToArray()
            End Function).ToList()
    End Function

    <Fact>
    Public Sub AddCheck_EntersContactItemsModifiersMessagesAndTender()
        ' CONTACTMENUITEMID 1010 makes the contact an entry of its own. That is why "ORDER INFO",
        ' the phone number, "ONLINE:A77" and the guest's name come before the burger.
        Using site As New AlohaSite("ALOHAINT/CONTACTMENUITEMID=1010")
            Dim reply = site.Submit(Order("", "<CONTACT FIRSTNAME=""Ann"" LASTNAME=""Lee"" PHONE1=""555-0101""/>" &
                                          "<ITEMREQUESTS>" & Burger & Fries & "</ITEMREQUESTS><PAYMENTREQUESTS><ADDTENDER TENDERID=""1""/></PAYMENTREQUESTS>"))
            ' The tax is 8% of 16.15, which is 1.292 and is rounded to 1.29.
            Dim check = AddCheck(reply)
            ' The three error counts are joined into one string, so a single "000" check covers
            ' all three, and a failure prints the whole ADDCHECK.
            Assert.True(check.GetAttribute("SYSTEMERRORS") & check.GetAttribute("ITEMERRORS") & check.GetAttribute("TENDERERRORS") = "000", check.OuterXml)
            ' 8.50 + 1.50 bacon + 0.25 extra crispy + 2 x 2.95, and 8% tax
            Assert.Equal({"16.15", "1.29", "17.44"}, {check.GetAttribute("POSCHECKSUBTOTAL"), check.GetAttribute("POSCHECKTAX"), check.GetAttribute("POSCHECKTOTAL")})
            Assert.NotEmpty(check.GetAttribute("INTCHECKID"))
            Assert.Equal({"ORDER INFO", "555-0101", "ONLINE:A77", "Ann Lee", "Cheeseburger", "Medium", "Bacon", "Extra Crispy", "Onions", "cut in half", "French Fries", "French Fries"}, Names(reply))
            ' Extra Crispy's PARENTENTRY must be Bacon's entry ID. This shows the MODMOD is
            ' entered under its MODITEM and not under the burger.
            Dim crispy = reply.SelectSingleNode("//ENTRY[@DISP_NAME='Extra Crispy']/@PARENTENTRY").Value
            Assert.Equal(reply.SelectSingleNode("//ENTRY[@DISP_NAME='Bacon']/@ID").Value, crispy)
            ' The ADDTENDER has no AMOUNT, yet it pays the whole 17.44 (compared to 2 decimals),
            ' and the CLOSETIME shows the check was closed.
            Assert.Equal(17.44, CDbl(reply.SelectSingleNode("//PAYMENTS/PAYMENT/@AMOUNT").Value), 2)
            Assert.NotEmpty(reply.SelectSingleNode("//GETCHECKDETAILS/CHECK/@CLOSETIME").Value)
        End Using
    End Sub

    <Fact>
    Public Sub PriceOnly_PricesEachItemAndVoidsTheCheck()
        Using site As New AlohaSite()
            Dim reply = site.Submit(Order("PRICEONLY=""Y""", "<ITEMREQUESTS>" & Burger & Fries & "</ITEMREQUESTS>"))
            Dim check = AddCheck(reply)
            ' With PRICEONLY=Y each ADDITEM in the reply gets a unit PRICE. The burger's 10.25 is
            ' 8.50 + 1.50 + 0.25, and the fries are 2.95 at QTY 2, so 10.25 + 5.90 = 16.15.
            Assert.Equal({"Y", "16.15"}, {check.GetAttribute("PRICEONLY"), check.GetAttribute("POSCHECKSUBTOTAL")})
            Assert.Equal({"1001:1:10.25", "1003:2:2.95"}, check.SelectNodes("ITEMREQUESTS/ADDITEM").Cast(Of XmlElement).Select(
                         Function(e) e.GetAttribute("ITEMID") & ":" & e.GetAttribute("QTY") & ":" & e.GetAttribute("PRICE")))
            ' The POS check itself ends with SUBTOTAL 0 and a CLOSETIME, so pricing leaves no sale
            ' behind.
            Dim details = DirectCast(reply.SelectSingleNode("//GETCHECKDETAILS/CHECK"), XmlElement)
            Assert.Equal(0, CDbl(details.GetAttribute("SUBTOTAL")))
            Assert.NotEmpty(details.GetAttribute("CLOSETIME"))
        End Using
    End Sub

    <Fact>
    Public Sub RefusedItems_ItemErrorsAndSlips_OthersEntered()
        ' MSGPRINTERID 3 sends the slips for refused items to printer 3.
        Using site As New AlohaSite("ALOHAINT/MSGPRINTERID=3")
            ' an item the POS does not know, a modifier its item does not allow, a burger without
            ' its temperature
            Dim reply = site.Submit(Order("", "<ITEMREQUESTS><ADDITEM ITEMID=""9999"" QTY=""2""/>" &
                                          "<ADDITEM ITEMID=""1002""><MODITEM ITEMID=""2009"" MODCODE=""1""/></ADDITEM>" &
                                          "<ADDITEM ITEMID=""1001""><MODITEM ITEMID=""2005"" MODCODE=""3""/></ADDITEM>" & Fries & "</ITEMREQUESTS>"))
            Dim check = AddCheck(reply)
            ' The three refused items count as item errors, not system errors. Only the fries'
            ' 5.90 reach the check.
            Assert.Equal({"3", "0", "5.90"}, {check.GetAttribute("ITEMERRORS"), check.GetAttribute("SYSTEMERRORS"), check.GetAttribute("POSCHECKSUBTOTAL")})
            ' The error for the unknown item keeps the QTY 2 that was ordered.
            Assert.Equal("2", check.SelectSingleNode("ERRORS/ERROR[@ITEMID='9999']/@QTY").Value)
            Assert.Equal({"French Fries", "French Fries"}, Names(reply))

            Dim slips = Printed(site, 3)
            Assert.Equal(3, slips.Count)
            ' Skip(2) passes over the first two texts of the slip, and blank lines are dropped
            ' before the comparison.
            Assert.Equal({"UNAVAILABLE ITEM ORDERED!", "CAN'T FIND ITEM ID: 9999 IN ALOHA!", "QTY ORDERED: 2"}, slips(0).Skip(2).Take(5).Where(Function(t) t <> ""))
            Assert.Contains("CHICKEN SANDWICH", slips(1))
            ' The third slip names the burger and then CHEDDAR, the modifier 2005 sent with
            ' MODCODE 3.
            Assert.Equal({"CHEESEBURGER", "CHEDDAR"}, slips(2).SkipWhile(Function(t) t <> "CHEESEBURGER").Take(2))
        End Using
    End Sub

    <Fact>
    Public Sub DeclinedTender_TenderErrorAndSlip_CheckStaysOpen()
        Using site As New AlohaSite("ALOHAINT/MSGPRINTERID=3")
            Dim reply = site.Submit(Order("", "<CONTACT FIRSTNAME=""Ann"" LASTNAME=""Lee"" PHONE1=""555-0101""/><ITEMREQUESTS>" & Fries & "</ITEMREQUESTS>" &
                                          "<PAYMENTREQUESTS><ADDTENDER TENDERID=""20"" CARDID=""4111111111111112"" EXPDATE=""1299""/></PAYMENTREQUESTS>"))
            ' Tender 20 with this card is declined. That gives one tender error, while the fries
            ' are still entered with no item error.
            Assert.Equal({"1", "0"}, {AddCheck(reply).GetAttribute("TENDERERRORS"), AddCheck(reply).GetAttribute("ITEMERRORS")})
            ' The single slip on printer 3 names the order, the check's internal ID and the
            ' contact, so the declined payment can be followed up.
            Assert.Equal({"PAYMENT DECLINED!", "ONLINE ORDER A77", "CHECK " & AddCheck(reply).GetAttribute("INTCHECKID"), "PATRON INFO", "Ann Lee", "555-0101"},
                         Printed(site, 3).Single().Skip(2).Where(Function(t) t <> ""))
            ' There is no payment and no CLOSETIME, so the check stays open.
            Assert.Null(reply.SelectSingleNode("//GETCHECKDETAILS/CHECK/PAYMENTS/PAYMENT"))
            Assert.Null(reply.SelectSingleNode("//GETCHECKDETAILS/CHECK/@CLOSETIME"))
        End Using
    End Sub

    <Fact>
    Public Sub TwoTenders_BothApplied_CheckClosed()
        Using site As New AlohaSite()
            ' 5.90 and 8% tax: 6.37
            Dim reply = site.Submit(Order("", "<ITEMREQUESTS>" & Fries & "</ITEMREQUESTS><PAYMENTREQUESTS><ADDTENDER TENDERID=""1"" AMOUNT=""3.00""/>" &
                                          "<ADDTENDER TENDERID=""20"" AMOUNT=""3.37"" CARDID=""4111111111111111"" EXPDATE=""1299""/></PAYMENTREQUESTS>"))
            ' 3.00 and 3.37 add up to exactly the 6.37 total. Both payments must appear in the
            ' order they were applied.
            Assert.Equal("0", AddCheck(reply).GetAttribute("TENDERERRORS"))
            Assert.Equal({"1:3.00", "20:3.37"}, reply.SelectNodes("//GETCHECKDETAILS/CHECK/PAYMENTS/PAYMENT").Cast(Of XmlElement).Select(
                         Function(p) p.GetAttribute("TENDERID") & ":" & CDbl(p.GetAttribute("AMOUNT")).ToString("0.00")))
            Assert.NotEmpty(reply.SelectSingleNode("//GETCHECKDETAILS/CHECK/@CLOSETIME").Value)
        End Using
    End Sub

    <Fact>
    Public Sub AddComp_AppliesTheComp_WithoutAmountTheBalance()
        Using site As New AlohaSite()
            Dim reply = site.Submit(Order("", "<ITEMREQUESTS>" & Fries & "</ITEMREQUESTS><PAYMENTREQUESTS><ADDCOMP COMPID=""2""/></PAYMENTREQUESTS>"))
            Assert.Equal("0", AddCheck(reply).GetAttribute("TENDERERRORS"))
            ' 10% of 5.90
            Dim comp = DirectCast(reply.SelectSingleNode("//GETCHECKDETAILS/CHECK/COMPS/COMP"), XmlElement)
            Assert.Equal({"2", "0.59"}, {comp.GetAttribute("COMPTYPE_ID"), CDbl(comp.GetAttribute("AMOUNT")).ToString("0.00")})
            ' SUBTOTAL is what remains after the comp: 5.90 − 0.59 = 5.31.
            Assert.Equal("5.31", reply.SelectSingleNode("//GETCHECKDETAILS/CHECK/@SUBTOTAL").Value)
        End Using
        Using site As New AlohaSite()
            ' 6.37 less 3.00 paid, then 1.00 off: 4.90 and 0.39 tax less 3.00 leaves 2.29
            Dim reply = site.Submit(Order("", "<ITEMREQUESTS>" & Fries & "</ITEMREQUESTS><PAYMENTREQUESTS><ADDTENDER TENDERID=""1"" AMOUNT=""3.00""/>" &
                                          "<ADDCOMP COMPID=""1"" AMOUNT=""1.00""/><ADDCOMP COMPID=""1""/></PAYMENTREQUESTS>"))
            ' The comps are listed in the order they were applied: first the fixed 1.00, then the
            ' one without AMOUNT, which takes the rest of the balance.
            Assert.Equal({"1.00", "2.29"}, reply.SelectNodes("//GETCHECKDETAILS/CHECK/COMPS/COMP").Cast(Of XmlElement).Select(
                         Function(c) CDbl(c.GetAttribute("AMOUNT")).ToString("0.00")))
        End Using
    End Sub

    <Fact>
    Public Sub Delivery_PrintsTheTicketToItsPrinter()
        ' DELTICKETPRINTERID 2 sends the delivery ticket to printer 2; Single below requires
        ' exactly one job there.
        Using site As New AlohaSite("ALOHAINT/DELTICKETPRINTERID=2")
            Dim reply = site.Submit(Order("", "<CONTACT FIRSTNAME=""Ann"" LASTNAME=""Lee"" PHONE1=""555-0101""/>" &
                                          "<DELIVERY ADDRESS1=""1 Elm St"" CITY=""Springfield"" STATE=""IL"" POSTALCODE=""62701""/><ITEMREQUESTS>" & Burger & Fries & "</ITEMREQUESTS>"))
            Assert.Equal("0", AddCheck(reply).GetAttribute("SYSTEMERRORS"))
            Dim ticket = Printed(site, 2).Single()
            Assert.Contains("DELIVERY TICKET", ticket)
            Assert.Contains("CONTACT:Ann Lee", ticket)
            Assert.Contains("Springfield, IL 62701", ticket)
            ' On the ticket the kitchen message is indented two spaces and the modifiers four.
            ' Modifier 2006, sent at MODCODE 2, prints as "NO Onions". The fries print once with a
            ' (2) count, yet ITEM COUNT is 3, the burger plus two fries.
            Assert.Equal({"Cheeseburger", "  cut in half", "    Medium", "    Bacon", "    Extra Crispy", "    NO Onions", "(2) French Fries"}, ticket.SkipWhile(Function(t) t <> "Cheeseburger").Take(7))
            Assert.Contains("ITEM COUNT: 3", ticket)
        End Using
    End Sub

    ''' <summary>The RIGHT text beside a LEFT text in the printer's last job.</summary>
    Private Shared Function RightOf(site As AlohaSite, printer As Integer, left As String) As String
        Dim doc As New XmlDocument
        ' Max takes the greatest file name, which these tests treat as the printer's last job. Its
        ' PRINTLEFTRIGHT row whose LEFT equals the given text supplies the result.
        doc.Load(Directory.GetFiles(Path.Combine(site.IberDir, "TMP", "PRINT", printer.ToString())).Max())
        Return doc.SelectSingleNode(String.Format("//PRINTLEFTRIGHT[LEFT='{0}']/RIGHT", left)).InnerText
    End Function

    <Fact>
    Public Sub Delivery_CustomHeader_PrintsTheCheckoutNote()
        ' The header file is written next to the test binaries. The Finally block deletes it, so
        ' tests that run later do not print this header.
        Dim header = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "delheader.OuterXml")
        File.WriteAllText(header, "<HEADER><PRINTCENTERED>SAMPLE GRILL DELIVERY</PRINTCENTERED></HEADER>")
        Try
            Using site As New AlohaSite("ALOHAINT/DELTICKETPRINTERID=2")
                site.Submit(Order("CHECKOUTNOTE=""Leave at the door""", "<CONTACT FIRSTNAME=""Ann"" LASTNAME=""Lee""/>" &
                                  "<DELIVERY ADDRESS1=""1 Elm St""/><ITEMREQUESTS>" & Fries & "</ITEMREQUESTS>"))
                Dim ticket = Printed(site, 2).Single()
                ' The custom header's centered line comes first on the ticket, before anything
                ' else.
                Assert.Equal("SAMPLE GRILL DELIVERY", ticket(0))
                ' The checkout note is printed between the guest's name and the address line.
                Assert.Equal({"Ann Lee", "Leave at the door", "1 Elm St"}, ticket.SkipWhile(Function(t) t <> "Ann Lee").Take(3))
            End Using
        Finally
            File.Delete(header)
        End Try
    End Sub

    <Fact>
    Public Sub Delivery_NestedModifierPricesCountedOnce()
        Using site As New AlohaSite("ALOHAINT/DELTICKETPRINTERID=2")
            ' a bacon style that takes toppings: modifiers three levels deep
            Dim seed = Path.Combine(site.IberDir, "DATA", "IBERLIB53.XML")
            ' This site's seed data is changed before the order is sent, giving Extra Crispy
            ' MODGROUPS 2 so that it can take modifier 2005 as a MODMOD of its own.
            File.WriteAllText(seed, File.ReadAllText(seed).Replace("LONGNAME=""Extra Crispy""", "LONGNAME=""Extra Crispy"" MODGROUPS=""2"""))
            Dim reply = site.Submit(Order("", "<DELIVERY ADDRESS1=""1 Elm St""/><ITEMREQUESTS><ADDITEM ITEMID=""1001"" PRICE=""8.50""><MODITEM ITEMID=""2002"" MODCODE=""1""/>" &
                                          "<MODITEM ITEMID=""2004"" MODCODE=""1"" PRICE=""1.50""><MODMOD ITEMID=""2008"" MODCODE=""1"" PRICE=""0.25"">" &
                                          "<MODMOD ITEMID=""2005"" MODCODE=""1"" PRICE=""0.75""/></MODMOD></MODITEM></ADDITEM></ITEMREQUESTS>"))
            ' 8.50 + 1.50 + 0.25 + 0.75 = 11.00. The ticket's Cheeseburger line must show the same
            ' $11.00, which counts each nested price once.
            Assert.Equal("11.00", AddCheck(reply).GetAttribute("POSCHECKSUBTOTAL"))
            Assert.Equal("$11.00", RightOf(site, 2, "Cheeseburger"))
        End Using
    End Sub

    <Fact>
    Public Sub Delivery_ToACheckNamedByIntCheckId_TicketOfThatCheck()
        Using site As New AlohaSite("ALOHAINT/DELTICKETPRINTERID=2")
            ' An online order is placed first, so the site already holds a check before the
            ' cashier's check is opened.
            site.Submit(Order("", "<ITEMREQUESTS>" & Fries & "</ITEMREQUESTS>"))
            ' a check opened at the POS by a cashier
            Dim pos = site.Pos()
            ' On terminal 2, employee 101 opens table T1 and a check, rings item 1002 and logs
            ' out, leaving the check open.
            pos.LogIn(2, 101, "", "")
            Dim check = pos.AddCheck(2, pos.AddTable(2, 0, 1, "T1", 2))
            pos.BeginItem(2, check, 1002, "", -999999999)
            pos.EndItem(2)
            pos.LogOut(2)

            ' INTCHECKID names the cashier's check, so the fries are added to it and the ticket
            ' shows both items. The expected number is (check >> 20) × 10000 + the low 16 bits;
            ' for example, check 3145733 (3 × 2^20 + 5) prints as #30005.
            site.Submit(Order("INTCHECKID=""" & check & """", "<DELIVERY ADDRESS1=""1 Elm St""/><ITEMREQUESTS><ADDITEM ITEMID=""1003""/></ITEMREQUESTS>"))
            ' 7.25 + 2.95
            Assert.Equal({"#" & ((check >> 20) * 10000 + (check And &HFFFF)), "$10.20"}, {RightOf(site, 2, "ONLINE ORDER ID:A77"), RightOf(site, 2, "Sub Total")})
        End Using
    End Sub

    <Fact>
    Public Sub CustomChit_PrintsATicketPerGuest_ContactAddedLast()
        ' The chit is printed on printer 2, the contact gets item 1010, and ADDCONTACTLAST moves
        ' the contact entries after the items.
        Using site As New AlohaSite("POSORDERBRIDGE/CUSTOMCHIT=SYRERIO1", "POSORDERBRIDGE/CUSTOMCHITPRINTERLIST=2", "ALOHAINT/ADDCONTACTLAST=True", "ALOHAINT/CONTACTMENUITEMID=1010")
            Dim reply = site.Submit(Order("", "<CONTACT FIRSTNAME=""Ann"" LASTNAME=""Lee"" PHONE1=""555-0101""/><ITEMREQUESTS>" & Burger & Fries & "</ITEMREQUESTS>"))
            Assert.Equal("0", AddCheck(reply).GetAttribute("SYSTEMERRORS"))
            Dim chit = Printed(site, 2).Single()
            ' One chit section is printed per FOR guest. Each section opens with the order name
            ' and ID lines and "n OF 2", then the guest.
            Assert.Equal({"ONLINE ORDER NAME:W1", "ONLINE ORDER ID:A77", "1 OF 2", "FOR:Ann"}, chit.Take(4))
            Assert.Equal({"  Cheeseburger", "  Medium", "  Bacon", "  Extra Crispy", "  NO Onions", "  cut in half", "ONLINE ORDER NAME:W1"}, chit.SkipWhile(Function(t) t <> "  Cheeseburger").Take(7))
            Assert.Equal({"2 OF 2", "FOR:Bo"}, chit.SkipWhile(Function(t) t <> "2 OF 2").Take(2))
            ' The fries print as a single line with their quantity 2 before the name.
            Assert.Equal("  2  French Fries", chit.Last())
            ' Because of ADDCONTACTLAST, the last of the "ORDER INFO" and "French Fries" entries
            ' must be ORDER INFO.
            Assert.Equal("ORDER INFO", Names(reply).Where(Function(n) n = "ORDER INFO" OrElse n = "French Fries").Last())
        End Using
    End Sub

    <Fact>
    Public Sub IntCheckIdWithCloseCheck_ClosesThatCheck()
        Using site As New AlohaSite()
            ' The fries are entered at PRICE 0 and no tender is sent, so the check stays open with
            ' no CLOSETIME.
            Dim opened = site.Submit(Order("", "<ITEMREQUESTS><ADDITEM ITEMID=""1003"" PRICE=""0""/></ITEMREQUESTS>"))
            Dim id = opened.SelectSingleNode("//GETCHECKDETAILS/@INTCHECKID").Value
            Assert.Null(opened.SelectSingleNode("//GETCHECKDETAILS/CHECK/@CLOSETIME"))

            ' The second ADDCHECK has no children. It only names the open check by INTCHECKID and
            ' asks CLOSECHECK=Y, and it must return the same ID with a CLOSETIME set.
            Dim closed = site.Submit(Order("INTCHECKID=""" & id & """ CLOSECHECK=""Y""", ""))
            Assert.Equal({id, "0"}, {AddCheck(closed).GetAttribute("INTCHECKID"), AddCheck(closed).GetAttribute("SYSTEMERRORS")})
            Assert.NotEmpty(closed.SelectSingleNode("//GETCHECKDETAILS/CHECK/@CLOSETIME").Value)
        End Using
    End Sub

    <Fact>
    Public Sub SubmitPrintJobs_EachRequestToItsPrinters_ElseMessagePrinter()
        Using site As New AlohaSite("ALOHAINT/MSGPRINTERID=3")
            Dim reply As New XmlDocument
            ' SubmitPrintJobs is called on the provider directly, with site.Feedback. The first
            ' request names printers 1 and 2, and the second names none.
            reply.LoadXml(site.Provider().SubmitPrintJobs("<PRINTREQUESTS><PRINTREQUEST PRINTERID=""1,2""><PRINTLINE>Hello</PRINTLINE><PRINTLINE>World</PRINTLINE></PRINTREQUEST>" &
                                            "<PRINTREQUEST><PRINTCENTERED>To all</PRINTCENTERED></PRINTREQUEST></PRINTREQUESTS>", site.Feedback))
            ' The reply holds one PRINTREQUEST per request. Each echoes its PRINTERID, empty for
            ' the second one, with 0 system errors.
            Assert.Equal({"1,2:0", ":0"}, reply.SelectNodes("/POSRESPONSE/PRINTREQUEST").Cast(Of XmlElement).Select(Function(p) p.GetAttribute("PRINTERID") & ":" & p.GetAttribute("SYSTEMERRORS")))
            Assert.Equal({"Hello", "World"}, Printed(site, 1).Single())
            Assert.Equal({"Hello", "World"}, Printed(site, 2).Single())
            ' The request with no PRINTERID goes to MSGPRINTERID 3 and nowhere else.
            Assert.Equal({"To all"}, Printed(site, 3).Single())
        End Using
    End Sub
End Class
