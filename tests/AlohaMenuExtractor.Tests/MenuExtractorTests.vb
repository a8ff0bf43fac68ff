Imports System.IO
Imports System.Threading
Imports System.Xml.Linq
Imports Xunit

''' <summary>
''' Runs AlohaMenuExtractor.exe as a user does (mono, on the test run's display) from a copy of the
''' installation folder bin/, on a copy of the POS sample data stubs/Aloha/DATA, writing the menu to
''' a temporary file, and reads the STOREMENU it writes.
''' </summary>
Public Class MenuExtractorTests
    Implements IDisposable

    ' the tests build into tests/AlohaMenuExtractor.Tests/bin/Debug/
    Private Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))
    ''' <summary>
    ''' Each test instance gets its own folder under the system temp path, named with a GUID in "N"
    ''' form (32 hex digits, no hyphens), so no test sees another's copies or output; xUnit builds a
    ''' new instance for each test, and Dispose deletes the folder.
    ''' </summary>
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "extractor-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Install As String = Path.Combine(Folder, "bin")
    Private ReadOnly Data As String = Path.Combine(Folder, "DATA")
    Private ReadOnly MenuFile As String = Path.Combine(Folder, "menu.xml")
    ''' <summary>
    ''' The last program started by Start, kept so that Dispose can kill one still running when a
    ''' test fails before its form or message box is closed.
    ''' </summary>
    Private extractor As Process

    Public Sub New()
        Directory.CreateDirectory(Install)
        Directory.CreateDirectory(Data)
        ' the programs' logs of earlier runs stay behind
        For Each f In Directory.GetFiles(Path.Combine(Root, "bin")).Where(Function(name) Not name.EndsWith(".log"))
            ' Log() reads the log from Install, so an older log copied here could let a Contains
            ' assertion pass on text from another run.
            File.Copy(f, Path.Combine(Install, Path.GetFileName(f)))
        Next
        For Each f In Directory.GetFiles(Path.Combine(Root, "stubs", "Aloha", "DATA"))
            File.Copy(f, Path.Combine(Data, Path.GetFileName(f)))
        Next
    End Sub

    ''' <summary>Starts the program with these switches, and the output file and data folder unless only.</summary>
    Private Function Start(ByVal switches As String, Optional ByVal only As Boolean = False) As Process
        ' When only is True the switches go as given, so a test can leave out the output file or
        ' the data folder (the /XMLPATH and /? tests).
        If Not only Then switches &= " /XMLFULLPATH " & MenuFile & " /ALOHAPATH " & Data & "/"
        ' The exe path is quoted and the switches follow it. The working directory is the copied
        ' bin folder, where Log() looks for the program's log.
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(Install, "AlohaMenuExtractor.exe") & """ " & switches) With {
            .UseShellExecute = False, .WorkingDirectory = Install}
        extractor = Process.Start(info)
        Return extractor
    End Function

    ''' <summary>A silent run (/S) with these switches; the STOREMENU element written.</summary>
    Private Function Extract(ByVal switches As String) As XElement
        ' WaitForExit returns False if the program still runs after 60 s; the assertion then fails
        ' and Dispose kills it. /S keeps the program from showing its form and waiting for a
        ' click.
        Assert.True(Start("/S " & switches).WaitForExit(60000), "still running")
        ' This throws when no file was written, so the tests that expect no output check
        ' File.Exists instead.
        Return XDocument.Load(MenuFile).Root
    End Function

    Private Function Log() As String
        Return File.ReadAllText(Path.Combine(Install, "AlohaMenuExtractor.log"))
    End Function

    ''' <summary>The attribute's values of the elements at this path, joined with ",".</summary>
    Private Shared Function Values(ByVal parent As XElement, ByVal path As String, ByVal attribute As String) As String
        ' Each path segment steps one level down to all children of that name, keeping document
        ' order. For example "MENUS/MENU" over two MENU elements gives "1,2".
        Dim elements As IEnumerable(Of XElement) = {parent}
        For Each name In path.Split("/"c)
            elements = elements.Elements(name)
        Next
        ' CStr of a missing attribute gives Nothing, which joins as an empty place. So ",5," means
        ' the first and third elements lack the attribute.
        Return String.Join(",", elements.Select(Function(e) CStr(e.Attribute(attribute))))
    End Function

    Private Shared Function Item(ByVal menu As XElement, ByVal id As String) As XElement
        ' Single throws on zero or on several matches, so each lookup also checks that the ITEMID
        ' is unique.
        Return menu.Element("MENUITEMS").Elements("MENUITEM").Single(Function(e) e.@ITEMID = id)
    End Function

    ''' <summary>Blanks a field of the first record of a table in the data copy, as dBASE keeps a null.</summary>
    Private Sub BlankField(ByVal table As String, ByVal field As String)
        Dim dbf = Path.Combine(Data, table)
        Dim bytes = File.ReadAllBytes(dbf)
        ' records follow the header; each starts with its deletion flag
        Dim offset = BitConverter.ToInt16(bytes, 8) + 1
        ' Field descriptors are 32 bytes each and start right after the 32-byte file header. Each
        ' begins with an 11-byte name padded with NULs, hence the TrimEnd.
        Dim descriptor = 32
        While Text.Encoding.ASCII.GetString(bytes, descriptor, 11).TrimEnd(ChrW(0)) <> field
            ' Byte 16 of a descriptor is the field's length, and the lengths of all earlier fields
            ' are added to reach the wanted one. For example, a header length of 161 with two
            ' 5-byte fields before MOD2 gives 162 + 5 + 5 = 172.
            offset += bytes(descriptor + 16)
            descriptor += 32
        End While
        ' Every byte of the field is overwritten with a space.
        For i = 0 To bytes(descriptor + 16) - 1
            bytes(offset + i) = AscW(" "c)
        Next
        File.WriteAllBytes(dbf, bytes)
    End Sub

    ''' <summary>
    ''' Polls the condition every 200 ms and fails the test once 60 s have passed. A condition
    ''' already true returns at once.
    ''' </summary>
    Private Shared Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim until = Now.AddSeconds(60)
        While Not condition()
            Assert.True(Now < until, "timed out")
            Thread.Sleep(200)
        End While
    End Sub

    <Fact>
    Public Sub SilentExportWritesTheWholeMenu()
        Dim menu = Extract("/SUBSCRIBERID 7 /LOCATIONID 1001 /MENUFILTER ALL")
        Assert.Equal({"03/14/2025", "7", "1001", "17", "Sample Grill"}, {menu.@DOB, menu.@SUBSCRIBERID, menu.@LOCATIONID, menu.@UNITNUMBER, menu.@UNITNAME})
        ' menus with their times from Events.cfg, and their submenus
        Assert.Equal("1,2", Values(menu, "MENUS/MENU", "MENUID"))
        ' The ...<SELECTED> axis collects the schedules of every menu in document order. Here
        ' there is one per menu.
        Assert.Equal("DAILY 11:00,FRIDAY 17:00", String.Join(",", menu...<SELECTED>.Select(Function(e) e.@PERIOD & " " & e.@STARTTIME)))
        Assert.Equal("1,3,2", Values(menu, "MENUS/MENU/SUBMENU", "SUBMENUID"))
        ' submenu prices: in hundredths (PRMETHOD 0), the item's (1), the price level's (2); none
        Assert.Equal("1001,1002,1004,1006,1003", Values(menu, "SUBMENUS/SUBMENU/MENUITEM", "ITEMID"))
        Assert.Equal("8.99,7.25,1.95,,2.95", Values(menu, "SUBMENUS/SUBMENU/MENUITEM", "PRICE"))
        ' Only the entry priced by a price level (item 1004's, PRMETHOD 2) carries a PRICELEVELID.
        Assert.Equal(",,1,,", Values(menu, "SUBMENUS/SUBMENU/MENUITEM", "PRICELEVELID"))
        ' items: one without any description is left out
        Assert.Equal("1001,1002,1003,1004,1006,2004,2005,2006", Values(menu, "MENUITEMS/MENUITEM", "ITEMID"))
        ' 1005 is the item left out. 1001 keeps its own 8.5 here, not the submenu's 8.99, unless
        ' /SUBMENUOVERRIDEITEM is given (see SubmenuAndPriceLevelPricesBecomeItemPrices).
        Assert.Equal("8.5,7.25,2.95,,4,1.5,0.75,", Values(menu, "MENUITEMS/MENUITEM", "PRICE"))
        Assert.Equal("1", Item(menu, "1004").@PRICELEVELID)
        Assert.Equal("2", Item(menu, "1006").@TAXID2)
        ' NullModColumnAddsNoGroupAgain relies on this one group of item 1001.
        Assert.Equal("2", Item(menu, "1001").<MENUITEMMODIFIERS>.<MENUITEMMODGRP>.@MODGRPID)
        ' modifier groups of the items only; modifier prices by PRMETHOD 0, 1 and 2
        Assert.Equal("2", Values(menu, "MODIFIERGROUPS/MODIFIERGROUP", "MODGRPID"))
        Assert.Equal({"5", "1"}, {menu.<MODIFIERGROUPS>.<MODIFIERGROUP>.@MAXIMUM, menu.<MODIFIERGROUPS>.<MODIFIERGROUP>.@FREE})
        Assert.Equal("2005,2004,2006", Values(menu, "MODIFIERGROUPS/MODIFIERGROUP/MODIFIERS/MODIFIER", "ITEMID"))
        ' Modifier prices keep two decimals ("1.50"), while the same value as an item price reads
        ' "1.5".
        Assert.Equal("0.75,1.50,", Values(menu, "MODIFIERGROUPS/MODIFIERGROUP/MODIFIERS/MODIFIER", "PRICE"))
        Assert.Equal(",,2", Values(menu, "MODIFIERGROUPS/MODIFIERGROUP/MODIFIERS/MODIFIER", "PRICELEVELID"))
        Assert.Equal("1.95,0.5", Values(menu, "PRICELEVELS/PRICELEVEL", "PRICE"))
        Assert.Equal("0.08,0.1", Values(menu, "MENUTAXES/MENUTAX", "TAXRATE"))
        Assert.Equal(",1", Values(menu, "MENUTAXES/MENUTAX", "SECONDARYTAX"))
        ' order modes: a percentage, a fixed charge
        Assert.Equal(",5,", Values(menu, "ORDERMODES/ORDERMODE", "ADDLPERCENTAGE"))
        Assert.Equal(",,2.5", Values(menu, "ORDERMODES/ORDERMODE", "ADDLCHARGE"))
        ' tenders: one reported as another is left out
        Assert.Equal("1,20,21", Values(menu, "TENDERS/TENDER", "TENDERID"))
        Assert.Equal(",VISA,MASTERCARD", Values(menu, "TENDERS/TENDER", "CREDITCARDTYPE"))
    End Sub

    ''' <summary>
    ''' With only:=True there is no /XMLFULLPATH, so the program names the file itself: STOREMENU_
    ''' followed by the date of the DOB attribute, with no separators.
    ''' </summary>
    <Fact>
    Public Sub XmlPathWritesTheDatedFileInThatFolder()
        Dim outDir = Path.Combine(Folder, "out")
        Directory.CreateDirectory(outDir)
        Assert.True(Start("/S /XMLPATH " & outDir & "/ /ALOHAPATH " & Data & "/", only:=True).WaitForExit(60000), "still running")
        Assert.Equal({"STOREMENU_03142025.xml"}, Directory.GetFiles(outDir).Select(AddressOf Path.GetFileName))
    End Sub

    <Fact>
    Public Sub MenuFilterKeepsTheListedMenusAndTheirItems()
        Dim menu = Extract("/MENUFILTER 2")
        Assert.Equal("2", Values(menu, "MENUS/MENU", "MENUID"))
        Assert.Equal("2", Values(menu, "SUBMENUS/SUBMENU", "SUBMENUID"))
        Assert.Equal("1004,1006,2004,2005,2006", Values(menu, "MENUITEMS/MENUITEM", "ITEMID"))
        ' SELECTEDMENUS on MENUITEMS echoes the filter's value.
        Assert.Equal("2", menu.<MENUITEMS>.@SELECTEDMENUS)
    End Sub

    <Fact>
    Public Sub SubMenuFilterKeepsTheListedSubmenus()
        Dim menu = Extract("/SUBMENUFILTER 3")
        ' A submenu filter writes no MENUS element at all.
        Assert.Empty(menu.<MENUS>)
        Assert.Equal("3", menu.<SUBMENUS>.@SELECTEDSUBMENUS)
        Assert.Equal("3", Values(menu, "SUBMENUS/SUBMENU", "SUBMENUID"))
        Assert.Equal("1003,2004,2005,2006", Values(menu, "MENUITEMS/MENUITEM", "ITEMID"))
    End Sub

    <Fact>
    Public Sub CategoryFilterListsTheCategoriesItemsInOrder()
        Dim menu = Extract("/CATFILTER 1,2")
        Assert.Equal("1,2", menu.<MENUCATEGORIES>.@SELECTEDCATEGORIES)
        ' Categories come out in the order listed in the switch, each with the items it holds.
        Assert.Equal("FOOD,DRINKS", Values(menu, "MENUCATEGORIES/MENUCATEGORY", "DESC"))
        Assert.Equal("1001,1002,1004,1006", Values(menu, "MENUCATEGORIES/MENUCATEGORY/MENUITEM", "ITEMID"))
        Assert.Equal("1001,1002,1004,1006,2004,2005,2006", Values(menu, "MENUITEMS/MENUITEM", "ITEMID"))
    End Sub

    <Fact>
    Public Sub AsSubMenuMakesCategoriesSubmenusOfOneMenu()
        ' The categories become submenus 1, 2 and 3 of one generated menu, with the category
        ' descriptions as their DESC.
        Dim menu = Extract("/CATFILTER ALL /ASSUBMENU")
        Dim generated = menu.Elements().First()
        Assert.Equal("MENUS", generated.Name.LocalName)
        ' The generated MENUS must be the first child of STOREMENU.
        Assert.Equal({"1", "SYSTEM GENERATED"}, {generated.<MENU>.@MENUID, generated.<MENU>.@DESC})
        Assert.Equal("1,2,3", Values(generated, "MENU/SUBMENU", "SUBMENUID"))
        Assert.Equal("FOOD,DRINKS,SIDES", Values(menu, "SUBMENUS/SUBMENU", "DESC"))
        Assert.Equal("ALL", menu.<MENUITEMS>.@SELECTEDSUBMENUS)
    End Sub

    <Fact>
    Public Sub UsePriceChangesAppliesTheListedAndTheScheduledChanges()
        Dim menu = Extract("/USEPRICECHANGES 2")
        ' 1001 and 1003: change 2 (listed); 1002: change 1, set by Events.cfg, which change 2 overrides for 1003
        Assert.Equal("7.99,6.95,3", String.Join(",", {"1001", "1002", "1003"}.Select(Function(id) Item(menu, id).@PRICE)))
    End Sub

    <Fact>
    Public Sub SubmenuAndPriceLevelPricesBecomeItemPrices()
        Dim menu = Extract("/MENUFILTER ALL /SUBMENUOVERRIDEITEM Y /USEPRICELVLASITEMPRICE")
        ' /SUBMENUOVERRIDEITEM Y puts the submenu price 8.99 in place of the item's 8.5.
        Assert.Equal("8.99", Item(menu, "1001").@PRICE)
        ' /USEPRICELVLASITEMPRICE gives 1004 the price of level 1 (1.95) and drops its
        ' PRICELEVELID.
        Assert.Equal({"1.95", Nothing}, {Item(menu, "1004").@PRICE, Item(menu, "1004").@PRICELEVELID})
        ' Modifier 2006, which referred to level 2, takes that level's price 0.5 in the same way.
        Assert.Equal("0.5", menu...<MODIFIER>.Single(Function(m) m.@ITEMID = "2006").@PRICE)
    End Sub

    <Fact>
    Public Sub IgnoreBlankShortDescLeavesOutItemsWithoutOne()
        Dim menu = Extract("/IGNOREBLANKSHORTDESC")
        ' Against the full list, only 1006 is left out, the item with a blank short description.
        Assert.Equal("1001,1002,1003,1004,2004,2005,2006", Values(menu, "MENUITEMS/MENUITEM", "ITEMID"))
    End Sub

    <Fact>
    Public Sub NullModColumnAddsNoGroupAgain()
        ' 1001: MOD1 = 2, MOD2 null
        BlankField("ITM.DBF", "MOD2")
        ' The check is that item 1001 lists exactly one group, so a blank MOD2 adds no second
        ' entry for a group already listed.
        Dim menu = Extract("/MENUFILTER ALL")
        Assert.Equal("2", Values(Item(menu, "1001"), "MENUITEMMODIFIERS/MENUITEMMODGRP", "MODGRPID"))
    End Sub

    <Fact>
    Public Sub MenuWithoutEventsIsSelectedDailyFromMidnight()
        Dim events = Path.Combine(Data, "Events.cfg")
        ' The line that schedules menu 2 is removed, so only menu 2 falls back to a daily start at
        ' midnight, while menu 1 keeps 11:00.
        File.WriteAllLines(events, File.ReadAllLines(events).Where(Function(line) Not line.EndsWith("SETBARMENU 2")))
        Dim menu = Extract("/MENUFILTER ALL")
        Assert.Equal("1 DAILY 11:00,2 DAILY 00:00", String.Join(",", menu.<MENUS>.<MENU>.Select(Function(m) m.@MENUID & " " & m.<MENUTIMES>.<SELECTED>.@PERIOD & " " & m.<MENUTIMES>.<SELECTED>.@STARTTIME)))
    End Sub

    <Fact>
    Public Sub TenderTableThatCannotBeOpenedEndsTheRun()
        File.Delete(Path.Combine(Data, "TDR.DBF"))
        ' Without TDR.DBF the run logs the failing step and stops before the menu file is saved.
        Assert.True(Start("/S /MENUFILTER ALL").WaitForExit(60000), "still running")
        Assert.Contains("buildTenders() STEP:1", Log())
        Assert.False(File.Exists(MenuFile))
    End Sub

    <Fact>
    Public Sub TwoFiltersAreRefused()
        ' More than one of the menu, submenu and category filters is an error, and nothing is
        ' written.
        Assert.True(Start("/S /CATFILTER 1 /MENUFILTER 1").WaitForExit(60000), "still running")
        Assert.Contains("Invalid Command Options.", Log())
        Assert.False(File.Exists(MenuFile))
    End Sub

    <Fact>
    Public Sub InteractiveRunShowsTheFormUntilClose()
        ' Without /S the program writes the file, then shows its form and keeps running until its
        ' CLOSE button is clicked.
        Start("/SUBMENUFILTER 1")
        ' The title must match exactly.
        WaitFor(Function() X11.Shown("Aloha XML Menu Extractor, Copyright 2015, Northwind Software"))
        ' The file is already complete while the form is shown.
        Assert.Equal("1", Values(XDocument.Load(MenuFile).Root, "SUBMENUS/SUBMENU", "SUBMENUID"))
        Assert.False(extractor.HasExited)
        X11.Shown("Aloha XML Menu Extractor, Copyright 2015, Northwind Software", click:=True)
        Assert.True(extractor.WaitForExit(30000), "CLOSE did not end the program")
    End Sub

    <Fact>
    Public Sub HelpShowsTheSwitchesAndEnds()
        ' /? shows the switches in a message box and writes nothing. Clicking its OK button ends
        ' the program.
        Start("/?", only:=True)
        WaitFor(Function() X11.Shown("ALOHA MENU EXTRACTOR COMMAND LINE ARGUMENTS"))
        X11.Shown("ALOHA MENU EXTRACTOR COMMAND LINE ARGUMENTS", click:=True)
        Assert.True(extractor.WaitForExit(30000), "OK did not end the program")
        Assert.False(File.Exists(MenuFile))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' A program left running by a failed wait is killed before its folder is deleted.
        If extractor IsNot Nothing AndAlso Not extractor.HasExited Then extractor.Kill()
        ' Deletes the folder recursively: the copies, the program's log and the menu written.
        Directory.Delete(Folder, True)
    End Sub
End Class
