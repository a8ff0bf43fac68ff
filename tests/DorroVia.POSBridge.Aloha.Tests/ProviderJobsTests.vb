Imports System.IO
Imports System.Xml
Imports DorroVia.POSLink.SecureConfiguration
Imports Xunit

''' <summary>
''' The provider's jobs as the polling client calls them, on the POS stand-in. The POS state they
''' read is made at the POS by a cashier (employee 101 on the counter terminal 2).
''' </summary>
Public Class ProviderJobsTests

    ''' <summary>Opens a check on a new table of the definition with one item per ID; its internal ID.</summary>
    Private Shared Function OpenCheck(site As AlohaSite, tabledef As Integer, ParamArray items() As Integer) As Integer
        ' OpenCheck logs employee 101 into terminal 2 and logs out in the Finally, so a failure
        ' while adding items still leaves terminal 2 free for the next OpenCheck or for a test's
        ' own LogIn(2, ...).
        Dim pos = site.Pos()
        pos.LogIn(2, 101, "", "")
        Try
            ' AddTable's result feeds AddCheck, and the table is named "T" plus the definition, so
            ' definition 2 gives "T2"; GetTables later reports these tables as
            ' TABLEDEF_ID:NAME:NUM_GUESTS "1:T1:2" and "2:T2:2".
            Dim check = pos.AddCheck(2, pos.AddTable(2, 0, tabledef, "T" & tabledef, 2))
            For Each item In items
                ' Each ID is begun and ended as its own entry, so three IDs give three ENTRY
                ' elements in GetCheckDetails, in the order given.
                pos.BeginItem(2, check, item, "", -999999999)
                pos.EndItem(2)
            Next
            Return check
        Finally
            pos.LogOut(2)
        End Try
    End Function

    ''' <summary>
    ''' Collects every INTCHECKID element anywhere in the reply, in document order, as integers; a
    ''' reply with none gives an empty array, so the callers' Assert.Equal fails instead of
    ''' throwing.
    ''' </summary>
    Private Shared Function CheckIds(reply As XmlDocument) As Integer()
        Return reply.SelectNodes("//INTCHECKID").Cast(Of XmlElement).Select(Function(e) CInt(e.InnerText)).ToArray()
    End Function

    <Fact>
    Public Sub IsTerminalReady_WritesPathAndVersion_ResetsTerminal_FalseWithoutPos()
        Using site As New AlohaSite()
            ' Terminal 99 is the provider's TERMID from AlohaSite; logging employee 102 in there
            ' first lets the test see that IsTerminalReady resets the terminal, as the final
            ' LogIn's comment notes.
            site.Pos().LogIn(99, 102, "", "")
            Assert.True(site.Provider().IsTerminalReady(site.Feedback), String.Join(vbLf, site.Feedback.Errors))
            ' IsTerminalReady writes the program path and a three-part version into the store's
            ' POSORDERBRIDGE section, read back here through AuthorizedInternalOpen.
            Dim store = AppSettings.AuthorizedInternalOpen()
            Assert.EndsWith(".exe", store.GetValue("POSORDERBRIDGE", "PGMPATH"))
            Assert.Matches("^\d+\.\d+\.\d+$", store.GetValue("POSORDERBRIDGE", "VERSION"))
            site.Pos().LogIn(99, 101, "", "") ' the reset logged 102 out
        End Using
        Using site As New AlohaSite()
            ' Without this file in the fresh IBERDIR copy, IsTerminalReady is expected to return
            ' False.
            File.Delete(Path.Combine(site.IberDir, "DATA", "IBERLIB53.XML"))
            Assert.False(site.Provider().IsTerminalReady(site.Feedback))
        End Using
    End Sub

    <Fact>
    Public Sub GetSiteProperties_KeysAndUnitFromAlohaIni()
        Using site As New AlohaSite()
            ' The reply is '&'-prefixed key=value pairs in URL form: spaces become '+' and the
            ' comma in addr2 becomes '%2c'.
            Assert.Equal("&k1=4811&k2=2093&k3=7730&k4=1568&k5=9042&k6=3375&uname=Sample+Grill&unum=17&addr1=1+Main+St&addr2=Springfield%2c+IL+62701&phone1=555-0100",
                         site.Provider().GetSiteProperties(site.Feedback))
        End Using
    End Sub

    <Fact>
    Public Sub ForceLogout_LogsTerminalOut_NoOneLoggedIn()
        Using site As New AlohaSite()
            site.Pos().LogIn(99, 101, "", "")
            ' The first FORCELOGOUT finds 101 on terminal 99 and logs it out; the second, on the
            ' same terminal, finds nobody, so the two replies differ only by the state the first
            ' left.
            Assert.Equal("Terminal Logout Successful", site.Submit("<POSRESPONSE><FORCELOGOUT/></POSRESPONSE>").SelectSingleNode("//FORCELOGOUT").InnerText)
            Assert.Equal("No One Logged In", site.Submit("<POSRESPONSE><FORCELOGOUT/></POSRESPONSE>").SelectSingleNode("//FORCELOGOUT").InnerText)
        End Using
    End Sub

    <Fact>
    Public Sub GetActiveEmployees_LeavesOutTerminated()
        Using site As New AlohaSite()
            Dim employees = site.Submit("<POSRESPONSE><GETACTIVEEMPLOYEES/></POSRESPONSE>").SelectNodes("//GETACTIVEEMPLOYEES/EMPLOYEE").Cast(Of XmlElement)
            ' Exactly three IDs are expected, in ID order; employees(1) is 101, whose job codes
            ' come back comma-joined.
            Assert.Equal({"100", "101", "102"}, employees.Select(Function(e) e.GetAttribute("ID")))
            Assert.Equal("3,7", employees(1).GetAttribute("JOBCODES"))
            Assert.Equal("Lopez", employees(1).GetAttribute("LASTNAME"))
        End Using
    End Sub

    <Fact>
    Public Sub GetOpenChecksOnTable_ChecksOfThatTableDefinition()
        Using site As New AlohaSite()
            ' Both checks use the same item but different table definitions, so TABLENUMBER
            ' separates them: 1 returns only onOne, and 0 returns both in the order they were
            ' opened.
            Dim onOne = OpenCheck(site, 1, 1003), onTwo = OpenCheck(site, 2, 1003)
            Assert.Equal({onOne}, CheckIds(site.Submit("<POSRESPONSE><GETOPENCHECKSONTABLE TABLENUMBER=""1""/></POSRESPONSE>")))
            Assert.Equal({onOne, onTwo}, CheckIds(site.Submit("<POSRESPONSE><GETOPENCHECKSONTABLE TABLENUMBER=""0""/></POSRESPONSE>")))
        End Using
    End Sub

    <Fact>
    Public Sub GetTables_EveryOpenTable_OpensNothing()
        Using site As New AlohaSite()
            Dim checks = {OpenCheck(site, 1, 1003), OpenCheck(site, 2, 1003)}
            ' GETTABLES lists both open tables; the distinct IDs show each AddTable made its own
            ' table, and re-reading the open checks afterwards shows the request opened no new
            ' check.
            Dim tables = site.Submit("<POSRESPONSE><GETTABLES /></POSRESPONSE>").SelectNodes("/POSRESPONSE/GETTABLES/TABLE").Cast(Of XmlElement).ToList()
            Assert.Equal({"1:T1:2", "2:T2:2"}, tables.Select(Function(t) t.GetAttribute("TABLEDEF_ID") & ":" & t.GetAttribute("NAME") & ":" & t.GetAttribute("NUM_GUESTS")))
            Assert.NotEqual(tables(0).GetAttribute("ID"), tables(1).GetAttribute("ID"))
            Assert.Equal(checks, CheckIds(site.Submit("<POSRESPONSE><GETOPENCHECKSONTABLE TABLENUMBER=""0""/></POSRESPONSE>")))
        End Using
    End Sub

    <Fact>
    Public Sub GetClosedChecks_OnlyClosedOnes()
        Using site As New AlohaSite()
            Dim paid = OpenCheck(site, 1, 1003)
            OpenCheck(site, 2, 1003)
            Dim pos = site.Pos()
            pos.LogIn(2, 101, "", "")
            ' Paying exactly the balance GetCheckBalance reports and then closing leaves one
            ' closed check and one open one, so GETCLOSEDCHECKS with 0 must return only the paid
            ' check.
            pos.ApplyPayment(2, paid, 1, pos.GetCheckBalance(2, paid), 0, "", "", "", "")
            pos.CloseCheck(2, paid)
            pos.LogOut(2)
            Assert.Equal({paid}, CheckIds(site.Submit("<POSRESPONSE><GETCLOSEDCHECKS TABLENUMBER=""0""/></POSRESPONSE>")))
        End Using
    End Sub

    <Fact>
    Public Sub GetCheckDetails_OneCheck_AllOpenChecksForZero()
        Using site As New AlohaSite()
            Dim check = OpenCheck(site, 1, 1002, 1003)
            Dim other = OpenCheck(site, 2, 1004)
            Dim pos = site.Pos()
            pos.LogIn(2, 101, "", "")
            ' Adds a second sandwich to the same check and attaches modifier 2005 through the
            ' entry ID BeginItem returned; GetCheckDetails then reports that ID as the modifier's
            ' PARENTENTRY.
            Dim sandwich = pos.BeginItem(2, check, 1002, "", -999999999)
            pos.ModItem(2, sandwich, 2005, "", -999999999, 1)
            pos.EndItem(2)
            pos.LogOut(2)

            Dim details = site.Submit(String.Format("<POSRESPONSE><GETCHECKDETAILS INTCHECKID=""{0}""/></POSRESPONSE>", check))
            Dim checkEl = DirectCast(details.SelectSingleNode("//GETCHECKDETAILS/CHECK"), XmlElement)
            Assert.True(checkEl IsNot Nothing, String.Join(vbLf, site.Feedback.Errors))
            ' 7.25 + 2.95 + 7.25 + 0.75, and 8% tax
            Assert.Equal(18.2, CDbl(checkEl.GetAttribute("SUBTOTAL")), 2)
            ' 8% of 18.20 is 1.456, which rounds to 1.46 at two places.
            Assert.Equal(1.46, CDbl(checkEl.GetAttribute("TAX")), 2)
            Assert.Equal("DINE IN", checkEl.GetAttribute("ORDERMODESTR"))
            Dim entries = checkEl.SelectNodes("ENTRIES/ENTRY").Cast(Of XmlElement).ToList()
            ' Entries come in the order they were added: the two items from OpenCheck, then the
            ' sandwich and its modifier added here.
            Assert.Equal({"Chicken Sandwich", "French Fries", "Chicken Sandwich", "Cheddar"}, entries.Select(Function(e) e.GetAttribute("DISP_NAME")))
            Assert.Equal(sandwich.ToString(), entries(3).GetAttribute("PARENTENTRY"))

            ' INTCHECKID 0 asks for every open check: one GETCHECKDETAILS per check, in opening
            ' order, each with its own CHECK.
            Dim all = site.Submit("<POSRESPONSE><GETCHECKDETAILS INTCHECKID=""0""/></POSRESPONSE>")
            Assert.Equal({check.ToString(), other.ToString()}, all.SelectNodes("/POSRESPONSE/GETCHECKDETAILS").Cast(Of XmlElement).Select(Function(e) e.GetAttribute("INTCHECKID")))
            Assert.Equal(2, all.SelectNodes("//GETCHECKDETAILS/CHECK").Count)
        End Using
    End Sub

    <Fact>
    Public Sub SplitCheck_MovesEntriesToNewCheck_ReturnsBoth()
        Using site As New AlohaSite()
            Dim check = OpenCheck(site, 1, 1002, 1003, 1004)
            Dim before = site.Submit(String.Format("<POSRESPONSE><GETCHECKDETAILS INTCHECKID=""{0}""/></POSRESPONSE>", check))
            ' SPLITCHECK names entries by ID, so they are read from the check first; ids(0) to
            ' ids(2) follow the order the items were added.
            Dim ids = before.SelectNodes("//ENTRY").Cast(Of XmlElement).Select(Function(e) e.GetAttribute("ID")).ToArray()

            ' Moves the second and third entries, with 101 given as LOGINEMPLOYEE.
            Dim reply = site.Submit(String.Format("<POSRESPONSE><SPLITCHECK INTCHECKID=""{0}"" LOGINEMPLOYEE=""101""><ENTRY ID=""{1}""/><ENTRY ID=""{2}""/></SPLITCHECK></POSRESPONSE>", check, ids(1), ids(2)))
            ' The reply holds the original check first, left with only ids(0), then a new check
            ' holding the moved entries in the order named.
            Dim parts = reply.SelectNodes("/POSRESPONSE/SPLITCHECK/GETCHECKDETAILS").Cast(Of XmlElement).ToList()
            Assert.True(parts.Count = 2, String.Join(vbLf, site.Feedback.Errors))
            Assert.Equal(check.ToString(), parts(0).GetAttribute("INTCHECKID"))
            Assert.NotEqual(check.ToString(), parts(1).GetAttribute("INTCHECKID"))
            Assert.Equal({ids(0)}, parts(0).SelectNodes("CHECK/ENTRIES/ENTRY").Cast(Of XmlElement).Select(Function(e) e.GetAttribute("ID")))
            Assert.Equal({ids(1), ids(2)}, parts(1).SelectNodes("CHECK/ENTRIES/ENTRY").Cast(Of XmlElement).Select(Function(e) e.GetAttribute("ID")))
        End Using
    End Sub
End Class
