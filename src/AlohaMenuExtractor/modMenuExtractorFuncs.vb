' Builds one XML store-menu document from a point-of-sale database folder and saves it to a file.
' buildmenu drives the run: it loads menu items into shared collections and ID arrays, then builds
' each section as an element of the shared DOM gloAlohaMenu and appends it under one root. The
' sections are submenus, menus, categories, menu items, modifier groups, price levels, taxes,
' order modes and tenders. Most tables are read through the ADO connection gloConnLTT, while
' modifier groups and taxes are read through DAO as dBASE tables under gloDatabasePath. The
' filters, flags and lookup collections declared here are shared state, so later builders depend
' on earlier ones having filled them, and each builder logs its own errors through WriteEvent
' instead of raising them.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Module modMenuExtractorFuncs

    ''' <summary>
    ''' Connection string stored by setConnectionPath from the template below.
    ''' </summary>
    Public gloLTTConnStr As String = String.Empty
    Public Const maxItemSize As Short = 10000
    Public Const maxModSize As Short = 10000
    Public Const maxPriceLvlSize As Short = 10000
    ''' <summary>
    ''' The %1 placeholder is replaced by the database folder path in getLTTConnStr.
    ''' </summary>
    Public Const conLTTConnStrTemplate As String = "Driver={Microsoft Visual FoxPro Driver};SourceType=DBF;SourceDB=%1;Exclusive=No"

    ''' <summary>
    ''' ADO connection used by every ADO table reader in this module; nothing here opens it, so it
    ''' must be open before buildmenu runs.
    ''' </summary>
    Public gloConnLTT As ADODB.Connection
    ''' <summary>
    ''' Menu item objects loaded by loadMenuItems, keyed "K" plus ItemID. The prefix makes every
    ''' lookup a key lookup, because an Integer passed to a Collection is read as a 1-based position
    ''' instead of a key.
    ''' </summary>
    Public gloMenuItems As New Collection
    Public gloCategoryNames As New Collection
    Public gloPriceChanges As New Collection
    ''' <summary>
    ''' gloSubMenuItems is keyed by item ID text. gloSubMenuList holds the submenu IDs that
    ''' buildMenuList found in the selected menus.
    ''' </summary>
    Public gloSubMenuItems As New Collection
    Public gloSubMenuList As New Collection
    ''' <summary>
    ''' Filled by buildPriceLevel and keyed by price level ID as text. Submenu and modifier pricing
    ''' look levels up here, so buildPriceLevels must run before them.
    ''' </summary>
    Public gloPriceLevelRecords As New Collection
    Public gloSubMenusElem As MSXML2.IXMLDOMElement
    Public gloMenuElem As MSXML2.IXMLDOMElement
    ''' <summary>
    ''' The single DOM that every element is created from and that buildmenu finally saves.
    ''' </summary>
    Public gloAlohaMenu As New MSXML2.DOMDocument30

    ''' <summary>
    ''' ID lists used as sets. Slots are filled in order from 1 and the first 0 marks the end, so
    ''' slot 0 is never used and an ID of 0 cannot be stored. The arrays have upper bound 10000, but
    ''' the add loops stop after slot 9999.
    ''' </summary>
    Public gloFilteredItems(maxItemSize) As Integer
    Public gloModifiers(maxModSize) As Integer
    Public gloPriceLevels(maxPriceLvlSize) As Integer

    ''' <summary>
    ''' Filters hold a comma list of IDs or "ALL". An empty string turns that kind of selection off
    ''' in buildmenu.
    ''' </summary>
    Public gloCatFilter As String = String.Empty
    Public gloMenuFilter As String = String.Empty
    Public gloSubMenuFilter As String = String.Empty
    Public gloAsSubMenu As Boolean = False
    Public gloDatabasePath As String = String.Empty
    Public gloXMLOutputPath As String = String.Empty
    Public gloXMLFullOutputPath As String = String.Empty
    Public gloDOBStr As String = String.Empty
    Public gloModifiersUsed As Boolean = False
    Public gloPriceLevelsUsed As Boolean = False
    ''' <summary>
    ''' Read only by buildMenuItemList, which needs it above zero before it restricts items to the
    ''' referenced set.
    ''' </summary>
    Public filterCount As Short
    Public gloSilentMode As Boolean = False
    Public gloOutputFileName As String = String.Empty
    Public gloSubscriberID As String = String.Empty
    Public gloLocationID As String = String.Empty

    Public gloTaxRate As String = String.Empty
    Public gloOverRideItemPriceWithSubMenuPrice As Boolean = False
    ''' <summary>
    ''' IDs of items that something in the document points to, keyed "K" plus ID. buildMenuItemList
    ''' emits only these when it filters.
    ''' </summary>
    Public gloReferencedMenuItems As New Collection
    Public gloReferencedModifierGroups As New Collection
    Public gloCorpPriceChanges As New Collection
    ''' <summary>
    ''' Switched on by buildmenu only around the first modifier-group pass, so that items used as
    ''' modifiers become referenced.
    ''' </summary>
    Public gloAddReferencedModItems As Boolean = False
    Public gloUsePriceLevelsAsItemPrice As Boolean = False
    Public gloIgnoreItemsWithNoShortDesc As Boolean = False
    Public gloUseCorpPriceChanges As Boolean = False
    Public gloPriceChangeIDs As String = String.Empty
    Public gloBOHNAME As String = String.Empty
    Public gloDebug As Boolean = False
    Public gloPriceChangeID As Integer

    ''' <summary>
    ''' Example: a folder path D:\POS yields "...SourceDB=D:\POS;Exclusive=No".
    ''' </summary>
    Public Function getLTTConnStr(ByRef sourceDBPath As String) As String
        Dim thisStr As String = conLTTConnStrTemplate
        thisStr = Replace(thisStr, "%1", sourceDBPath)
        getLTTConnStr = thisStr
    End Function

    ''' <summary>
    ''' Stores the string and returns True in every case; it opens no connection.
    ''' </summary>
    Public Function setConnectionPath(ByRef sourceDBPath As String) As Boolean
        gloLTTConnStr = getLTTConnStr(sourceDBPath)
        setConnectionPath = True
    End Function
    ''' <summary>
    ''' Adding an ID that is already present raises a duplicate-key error, and Resume Next swallows
    ''' it. The collection therefore stays a set in which the first add wins.
    ''' </summary>
    Public Sub addToReferencedMenuItems(ByRef ItemID As Integer)
        On Error Resume Next
        gloReferencedMenuItems.Add(ItemID, "K" & ItemID)
    End Sub
    ''' <summary>
    ''' Same set rule as addToReferencedMenuItems, applied to modifier group IDs.
    ''' </summary>
    Public Sub addToReferencedModifierGroups(ByRef ModGrpID As Integer)
        On Error Resume Next
        gloReferencedModifierGroups.Add(ModGrpID, "K" & ModGrpID)
    End Sub
    ''' <summary>
    ''' Turns one submenu row into a SUBMENU element with one MENUITEM per filled slot, records
    ''' prices on the matched items and in gloSubMenuItems, and marks each item as referenced. step1
    ''' records progress so the log at L1 names the failing stage, and after an error the function
    ''' returns Nothing.
    ''' </summary>
    Public Function BuildSubMenuItemList(ByRef submenu As ADODB.Recordset) As MSXML2.IXMLDOMElement
        On Error GoTo L1
        Dim retElem As MSXML2.IXMLDOMElement = gloAlohaMenu.createElement("SUBMENU")
        Dim submenuID As Integer = submenu.Fields("ID").Value
        Dim thisDesc As String = submenu.Fields("SHORTNAME").Value
        Dim thisItemID As Integer
        Dim thisPrice As Double
        Dim thisPriceLvlID As Integer
        Dim thisPriceLvl As clsPriceLevel
        Dim ndxStr As String
        Dim thisPRMeth As Short
        Dim thisMenuItem2 As clsMenuItem
        Dim found As Boolean
        Dim thisMenuItem As clsMenuItem
        Dim thisItemElem As MSXML2.IXMLDOMElement
        Dim step1 As Short

        retElem.setAttribute("SUBMENUID", submenuID)
        retElem.setAttribute("DESC", thisDesc)
        step1 = 1
        ' Slots 1 to 48 map to columns Item01 to Item48 and to the matching PRMETHOD, Price and
        ' PriceLvl columns through the two-digit format; recCtr 5 reads Item05.
        For recCtr As Short = 1 To 48
            ndxStr = VB6.Format(recCtr, "0#")
            thisItemID = submenu.Fields("Item" & ndxStr).Value
            ' A slot holding 0 is empty.
            If (thisItemID > 0) Then
                step1 = 2
                found = False
                On Error Resume Next
                ' Only items that loadMenuItems kept count here. A missing key raises error 5, and
                ' the slot is then skipped entirely, so the item is neither referenced nor
                ' emitted.
                thisMenuItem = gloMenuItems("K" & thisItemID)
                found = (Err.Number <> 5)
                On Error GoTo L1
                If found = False Then
                    GoTo skip1
                End If
                step1 = 3
                addToReferencedMenuItems(thisItemID)
                thisPRMeth = submenu.Fields("PRMETHOD" & ndxStr).Value
                thisItemElem = gloAlohaMenu.createElement("MENUITEM")
                thisItemElem.setAttribute("ITEMID", thisItemID)
                retElem.appendChild(thisItemElem)
                thisPrice = submenu.Fields("Price" & ndxStr).Value
                thisPriceLvlID = submenu.Fields("PriceLvl" & ndxStr).Value
                ' Price method 0 uses the submenu's own price stored in cents, method 1 uses the
                ' item's base price, and method 2 points to a price level.
                Select Case thisPRMeth
                    Case 0
                        step1 = 4
                        thisPrice = submenu.Fields("Price" & ndxStr).Value
                        If thisPrice > 0 Then
                            step1 = 5
                            ' Converts cents to currency units: 395 becomes 3.95 and is written as
                            ' "3.95".
                            thisPrice = thisPrice / 100
                            thisMenuItem.SubMenuPrice = thisPrice
                            thisItemElem.setAttribute("PRICE", VB6.Format(thisPrice, "0.00"))
                        End If
                    Case 1
                        step1 = 6
                        On Error Resume Next
                        thisMenuItem = gloMenuItems("K" & thisItemID)

                        found = (Err.Number <> 5)
                        On Error GoTo L1
                        If found = True Then
                            If thisMenuItem.Price > 0 Then
                                step1 = 7
                                thisPrice = thisMenuItem.Price
                                thisMenuItem.SubMenuPrice = thisMenuItem.Price
                                thisItemElem.setAttribute("PRICE", VB6.Format(thisMenuItem.Price, "0.00"))
                            End If
                        End If
                    Case 2
                        step1 = 8
                        If thisPriceLvlID > 0 Then
                            ' CStr forces a key lookup. If buildPriceLevels never registered this
                            ' level, the lookup error jumps to L1 and this submenu returns
                            ' Nothing.
                            thisPriceLvl = gloPriceLevelRecords(CStr(thisPriceLvlID))
                            thisItemElem.setAttribute("PRICE", VB6.Format(thisPriceLvl.Price, "0.00"))
                            thisItemElem.setAttribute("PRICELEVELID", thisPriceLvlID)
                        End If
                End Select
                step1 = 9
                ' An item is recorded only if it ended up with a price or a price level. thisPrice
                ' is the value left by the branch above, so for method 2 it is still the raw Price
                ' column.
                If thisPrice > 0 Or thisPriceLvlID > 0 Then
                    step1 = 10
                    thisMenuItem2 = New clsMenuItem
                    thisMenuItem2.ItemID = thisItemID
                    thisMenuItem2.Price = thisPrice
                    thisMenuItem2.PriceLevelID = thisPriceLvlID
                    On Error Resume Next
                    ' Keeps one entry per item ID: when an earlier submenu already recorded this
                    ' item, the new record is dropped.
                    thisMenuItem = gloSubMenuItems(CStr(thisMenuItem2.ItemID))
                    found = (Err.Number <> 5)
                    If found = False Then
                        gloSubMenuItems.Add(thisMenuItem2, thisMenuItem2.ItemID)
                    End If
                    On Error GoTo L1
                End If
                ' The item also goes into gloFilteredItems, whether or not a price was found.
                addItemIDtoList(thisItemID)
            End If
skip1:
        Next
        BuildSubMenuItemList = retElem
        Exit Function
L1:
        Call WriteEvent("BuildSubMenuItemList() STEP:" & step1 & "; " & Err.Description, LogTypes.EVENTLOG_ERROR)
    End Function
    ''' <summary>
    ''' Emits a SUBMENU element for each selected row of table sub and collects them in
    ''' gloSubMenusElem, which buildCategorizedMenuList reads later. A non-empty argument selects
    ''' rows by gloSubMenuFilter, and the argument itself is only tested for length. An empty
    ''' argument selects the IDs that buildMenuList put in gloSubMenuList, so buildMenuList must run
    ''' first.
    ''' </summary>
    Public Function buildItemListFromSubMenus(ByRef selectedSubMenus As String) As MSXML2.IXMLDOMElement

        gloSubMenusElem = gloAlohaMenu.createElement("SUBMENUS")
        Dim thisSubMenu As New ADODB.Recordset
        thisSubMenu.Open("sub", gloConnLTT, , , ADODB.CommandTypeEnum.adCmdTable)
        Dim thisID As Integer
        Dim found As Boolean
        Dim thisEOF As Boolean = thisSubMenu.EOF
        Dim thisElem As MSXML2.IXMLDOMElement
        Dim thisNdx As Integer
        Do While thisEOF = False
            found = False
            thisID = thisSubMenu.Fields("ID").Value
            If Len(selectedSubMenus) > 0 Then
                If inSubMenuFilter(thisID) = True Then found = True
            Else
                On Error Resume Next
                ' Looks the ID up as text. A missing key raises error 5 and leaves found False.
                thisNdx = gloSubMenuList(CStr(thisID))
                found = (Err.Number <> 5)
                On Error GoTo L0
            End If
            If found = True Then
                thisElem = BuildSubMenuItemList(thisSubMenu)
                gloSubMenusElem.appendChild(thisElem)
            End If
            thisSubMenu.MoveNext()
            thisEOF = thisSubMenu.EOF
        Loop
        thisSubMenu.Close()
        buildItemListFromSubMenus = gloSubMenusElem
        Exit Function
L0:
        Call WriteEvent("buildItemListFromSubMenus() " & Err.Description, LogTypes.EVENTLOG_ERROR)
    End Function
    ''' <summary>
    ''' "ALL", in any case and with surrounding spaces, matches every menu. Otherwise each
    ''' comma-separated entry is trimmed and compared with the ID as text, so the filter "3, 7"
    ''' matches 7 but not 37, and an empty filter matches nothing.
    ''' </summary>
    Public Function inMenuFilter(ByRef thisMenuID As Integer) As Boolean
        If UCase(Trim(gloMenuFilter)) = "ALL" Then
            inMenuFilter = True
            Exit Function
        End If
        Dim itemStr As String
        Dim ndx As Short
        Dim arr() As String = Split(gloMenuFilter, ",")
        For ndx = LBound(arr) To UBound(arr)
            itemStr = arr(ndx)
            If Trim(itemStr) = CStr(thisMenuID) Then
                inMenuFilter = True
                Exit Function
            End If
        Next
        inMenuFilter = False
    End Function
    ''' <summary>
    ''' Same matching rule as inMenuFilter, applied to gloSubMenuFilter.
    ''' </summary>
    Public Function inSubMenuFilter(ByRef thisSubMenuID As Integer) As Boolean
        If UCase(Trim(gloSubMenuFilter)) = "ALL" Then
            inSubMenuFilter = True
            Exit Function
        End If
        Dim itemStr As String
        Dim ndx As Short
        Dim arr() As String = Split(gloSubMenuFilter, ",")
        For ndx = LBound(arr) To UBound(arr)
            itemStr = arr(ndx)
            If Trim(itemStr) = CStr(thisSubMenuID) Then
                inSubMenuFilter = True
                Exit Function
            End If
        Next
        inSubMenuFilter = False
    End Function
    ''' <summary>
    ''' Adds a MENUTIMES element to menuElem with one SELECTED per event in gloMenuEvents for this
    ''' menu, in collection order. When no event matches, it writes one DAILY entry starting at
    ''' 00:00, so each menu carries at least one time. The function returns True in every case.
    ''' </summary>
    Public Function getMenuEventsForMenu(ByRef MenuID As Integer, ByRef menuElem As MSXML2.IXMLDOMElement) As Boolean
        Dim thisElem As MSXML2.IXMLDOMElement
        Dim menuElem2 As MSXML2.IXMLDOMElement = gloAlohaMenu.createElement("MENUTIMES")
        Dim thisMenuEvent As clsMenuEvent
        Dim foundCtr As Short
        For recCtr As Short = 1 To gloMenuEvents.Count
            thisMenuEvent = gloMenuEvents(recCtr)
            If thisMenuEvent.MenuID = MenuID Then
                thisElem = gloAlohaMenu.createElement("SELECTED")
                thisElem.setAttribute("PERIOD", thisMenuEvent.EffectivePeriod)
                thisElem.setAttribute("STARTTIME", thisMenuEvent.EffectiveTime)
                menuElem2.appendChild(thisElem)
                foundCtr = foundCtr + 1
            End If
        Next
        If foundCtr = 0 Then
            thisElem = gloAlohaMenu.createElement("SELECTED")
            thisElem.setAttribute("PERIOD", "DAILY")
            thisElem.setAttribute("STARTTIME", "00:00")
            menuElem2.appendChild(thisElem)
        End If
        menuElem.appendChild(menuElem2)
        getMenuEventsForMenu = True
    End Function
    ''' <summary>
    ''' Builds one MENU for each row of mnu that passes gloMenuFilter, and each MENU lists its
    ''' submenus. Every submenu ID seen is also added to gloSubMenuList, which
    ''' buildItemListFromSubMenus("") reads next.
    ''' </summary>
    Public Function buildMenuList() As MSXML2.IXMLDOMElement

        Dim retElem As MSXML2.IXMLDOMElement = gloAlohaMenu.createElement("MENUS")
        retElem.setAttribute("SELECTEDMENUS", gloMenuFilter)
        Dim thisDesc As String
        Dim thisEOF As Boolean
        Dim thisNdx As String

        On Error GoTo L0
        Dim thisRec As New ADODB.Recordset
        thisRec.Open("mnu", gloConnLTT, , , ADODB.CommandTypeEnum.adCmdTable)
        thisEOF = thisRec.EOF
        Dim thisElem As MSXML2.IXMLDOMElement
        Dim thisMenuID As Integer
        Dim thisItemID As Integer
        Do While thisEOF = False
            thisMenuID = thisRec.Fields("ID").Value
            If inMenuFilter(thisMenuID) = True Then
                thisElem = gloAlohaMenu.createElement("MENU")
                thisDesc = thisRec.Fields("SHORTNAME").Value
                thisElem.setAttribute("MENUID", thisMenuID)
                thisElem.setAttribute("DESC", thisDesc)
                Call getMenuEventsForMenu(thisMenuID, thisElem)
                ' The 98 slot columns are Menu01 to Menu98, and a slot holding 0 is empty.
                For recCtr As Short = 1 To 98
                    thisNdx = VB6.Format(recCtr, "0#")
                    thisItemID = thisRec.Fields("Menu" & thisNdx).Value
                    If thisItemID > 0 Then
                        Dim menuItemElem As MSXML2.IXMLDOMElement = gloAlohaMenu.createElement("SUBMENU")
                        menuItemElem.setAttribute("SUBMENUID", thisItemID)
                        thisElem.appendChild(menuItemElem)
                        On Error Resume Next
                        ' The ID serves as both value and key. When two menus share a submenu, the
                        ' duplicate-key error is ignored, so the ID is stored once.
                        gloSubMenuList.Add(thisItemID, thisItemID)
                        On Error GoTo L0
                    End If
                Next
                retElem.appendChild(thisElem)
            End If
            thisRec.MoveNext()
            thisEOF = thisRec.EOF
        Loop
        thisRec.Close()
        buildMenuList = retElem
        Exit Function
L0:
        Call WriteEvent("buildMenuList() " & Err.Description, LogTypes.EVENTLOG_ERROR)
    End Function
    ''' <summary>
    ''' Scans linearly from slot 1. It stops if the ID is already present and otherwise writes the
    ''' ID into the first 0 slot. Example: with 4 and 9 stored, adding 9 stops at slot 2, and adding
    ''' 6 fills slot 3. Once slot 9999 is passed, the ID is not stored. The call also sets
    ''' gloModifiersUsed, which buildModiferGroupList requires.
    ''' </summary>
    Public Sub addModifierIDtoList(ByRef thisModID As Integer)
        Dim found As Boolean
        Dim ndx As Short

        found = False
        ndx = 1
        gloModifiersUsed = True
        Do While found = False
            If gloModifiers(ndx) > 0 Then
                If gloModifiers(ndx) = thisModID Then
                    found = True
                End If
            Else
                gloModifiers(ndx) = thisModID
                found = True
            End If
            ndx = ndx + 1
            If ndx >= maxModSize Then
                found = True
            End If
        Loop
    End Sub
    ''' <summary>
    ''' Produces a reference element that names a modifier group by ID only; buildMenuMod writes the
    ''' group's details.
    ''' </summary>
    Private Function buildModifierElem(ByRef modID As Integer) As MSXML2.IXMLDOMElement
        Dim retElem As MSXML2.IXMLDOMElement = gloAlohaMenu.createElement("MENUITEMMODGRP")

        retElem.setAttribute("MODGRPID", modID)
        buildModifierElem = retElem

    End Function
    ''' <summary>
    ''' Reads columns MOD1 to MOD10, which have no zero padding unlike the other slot columns. For
    ''' each positive ID it appends a reference and records the ID, and it returns True when any
    ''' slot was used.
    ''' </summary>
    Private Function foundModifiers(ByRef thisRec As ADODB.Recordset, ByRef modListElem As MSXML2.IXMLDOMElement) As Boolean
        Dim modID As Integer
        foundModifiers = False
        For recCtr As Short = 1 To 10
            modID = thisRec.Fields("MOD" & recCtr).Value
            If modID > 0 Then
                modListElem.appendChild(buildModifierElem(modID))
                addModifierIDtoList(modID)
                foundModifiers = True
                gloModifiersUsed = True
            End If
        Next
    End Function
    ''' <summary>
    ''' Same set-append rule as addModifierIDtoList, applied to price level IDs, without setting a
    ''' flag.
    ''' </summary>
    Public Sub addPriceLevelIDtoList(ByRef thisPriceLevelID As Integer)
        Dim found As Boolean
        Dim ndx As Short

        found = False
        ndx = 1
        Do While found = False
            If gloPriceLevels(ndx) > 0 Then
                If gloPriceLevels(ndx) = thisPriceLevelID Then
                    found = True
                End If
            Else
                gloPriceLevels(ndx) = thisPriceLevelID
                found = True
            End If
            ndx = ndx + 1
            If ndx >= maxPriceLvlSize Then
                found = True
            End If
        Loop
    End Sub
    ''' <summary>
    ''' Reads every itm row into a clsMenuItem and keeps the rows that have a usable description.
    ''' Kept items go into gloMenuItems and add their modifier group and price level IDs to the ID
    ''' lists and flags. Returns True once all rows are read, and False after logging an error, in
    ''' which case buildmenu stops.
    ''' </summary>
    Private Function loadMenuItems() As Boolean
        On Error GoTo L0
        Dim thisRec As New ADODB.Recordset
        thisRec.Open("itm", gloConnLTT, , , ADODB.CommandTypeEnum.adCmdTable)
        Dim itemCtr As Integer
        Dim thisItem As clsMenuItem
        Dim ItemID As Integer
        Dim okItem As Boolean
        Do While thisRec.EOF = False
            thisItem = New clsMenuItem
            thisItem.Init1(thisRec)
            ' Resume Next also covers the Add below. A repeated ItemID therefore keeps the first
            ' object, while the rest of this iteration still runs for the repeat.
            On Error Resume Next
            okItem = True
            ' With the option on, a short description is required. Otherwise either description is
            ' enough, and rows with neither are skipped.
            If gloIgnoreItemsWithNoShortDesc = True Then
                If Len(Trim(thisItem.shortDesc)) = 0 Then
                    okItem = False
                End If
            Else
                If Len(Trim(thisItem.shortDesc)) = 0 And Len(Trim(thisItem.longDesc)) = 0 Then
                    okItem = False
                End If
            End If
            If okItem = True Then
                gloMenuItems.Add(thisItem, "K" & thisItem.ItemID)
                itemCtr = itemCtr + 1
                On Error GoTo L0
                If thisItem.HasModifiers = True Then
                    gloModifiersUsed = True
                    ' Each item has ten modifier slots, and 0 marks an empty one.
                    For thisModCtr As Integer = 1 To 10
                        If thisItem.GetModListItem(thisModCtr) > 0 Then
                            ItemID = thisItem.GetModListItem(thisModCtr)
                            addModifierIDtoList(ItemID)
                        End If
                    Next
                End If
                ' Price levels are recorded only for items that were kept, and this flag is what
                ' makes buildPriceLevels read the prl table at all.
                If thisItem.PriceLevelID > 0 Then
                    gloPriceLevelsUsed = True
                    ItemID = thisItem.PriceLevelID
                    addPriceLevelIDtoList(ItemID)
                End If
            End If
            On Error GoTo L0
            thisRec.MoveNext()
        Loop
        thisRec.Close()
        Return True
L0:
        loadMenuItems = False
        Call WriteEvent("loadMenuItems()" & Err.Description, LogTypes.EVENTLOG_ERROR)
    End Function
    ''' <summary>
    ''' Maps each category ID to its trimmed NAME for buildCategorizedMenuList. A repeated ID makes
    ''' Add fail, which jumps to L0 and returns False, so buildmenu stops.
    ''' </summary>
    Public Function loadCategories() As Boolean
        On Error GoTo L0
        Dim thisRec As New ADODB.Recordset
        thisRec.Open("cat", gloConnLTT, , , ADODB.CommandTypeEnum.adCmdTable)
        Dim thisDesc As String
        Dim thisID As Integer
        Do While thisRec.EOF = False
            thisID = thisRec.Fields("ID").Value
            thisDesc = Trim(thisRec.Fields("NAME").Value)
            gloCategoryNames.Add(thisDesc, thisID)
            thisRec.MoveNext()
        Loop
        thisRec.Close()
        Return True
L0:
        loadCategories = False
        Call WriteEvent("loadCategories()" & Err.Description, LogTypes.EVENTLOG_ERROR)
    End Function
    ''' <summary>
    ''' With a category filter, reads cit sorted by category and then item, so each category's rows
    ''' are adjacent and a new element opens whenever the ID changes. Every listed item ID is marked
    ''' referenced, but only loaded items appear. asSubMenu picks the SUBMENU naming and fills the
    ''' synthetic menu gloMenuElem. Without a filter, it only copies submenu IDs from
    ''' gloSubMenusElem into gloMenuElem and returns Nothing, and CreatedMenuCategories tells the
    ''' caller whether a list exists to append.
    ''' </summary>
    Public Function buildCategorizedMenuList(ByRef asSubMenu As Boolean, ByRef CreatedMenuCategories As Boolean) As MSXML2.IXMLDOMElement

        Dim thisCatList As MSXML2.IXMLDOMElement = Nothing
        Dim thisCat As MSXML2.IXMLDOMElement = Nothing
        Dim thisItem As MSXML2.IXMLDOMElement
        On Error GoTo L0
        CreatedMenuCategories = False
        Dim menuTimes As MSXML2.IXMLDOMElement
        Dim selected As MSXML2.IXMLDOMElement
        Dim step1 As Short = 1
        ' Creates a synthetic menu with ID 1 that runs daily from 00:00. buildmenu later wraps it
        ' in MENUS.
        If asSubMenu = True Then
            gloMenuElem = gloAlohaMenu.createElement("MENU")
            gloMenuElem.setAttribute("MENUID", "1")
            gloMenuElem.setAttribute("DESC", "SYSTEM GENERATED")
            menuTimes = gloAlohaMenu.createElement("MENUTIMES")
            gloMenuElem.appendChild(menuTimes)
            selected = gloAlohaMenu.createElement("SELECTED")
            selected.setAttribute("PERIOD", "DAILY")
            selected.setAttribute("STARTTIME", "00:00")
            menuTimes.appendChild(selected)
        End If
        step1 = 2
        If Len(Trim(gloCatFilter)) > 0 Then
            CreatedMenuCategories = True
            If asSubMenu = True Then
                thisCatList = gloAlohaMenu.createElement("SUBMENUS")
                thisCatList.setAttribute("SELECTEDSUBMENUS", gloCatFilter)
            Else
                thisCatList = gloAlohaMenu.createElement("MENUCATEGORIES")
                thisCatList.setAttribute("SELECTEDCATEGORIES", gloCatFilter)
            End If


            step1 = 3
            Dim thisRec As New ADODB.Recordset
            ' The sort order is what lets the loop open one element per category by comparing each
            ' row with lastCatID.
            thisRec.Open("select * from cit order by category, itemid", gloConnLTT, , , ADODB.CommandTypeEnum.adCmdText)

            Dim thisEOF As Boolean = thisRec.EOF
            Dim thisCatID As Integer
            Dim thisItemID As Integer
            Dim thisMenuItem As clsMenuItem
            Dim found As Boolean
            Dim desc As String
            ' lastCatID starts at 0, so the first category ID differs from it and opens an
            ' element. If the first rows have category 0, no element opens, thisCat stays Nothing,
            ' and the check further down keeps those items out.
            Dim lastCatID As Integer = 0
            Do While thisEOF = False
                thisCatID = thisRec.Fields("CATEGORY").Value
                If inCatFilter(thisCatID) = True Then
                    step1 = 4
                    If thisCatID <> lastCatID Then
                        If gloAsSubMenu = True Then
                            thisCat = gloAlohaMenu.createElement("SUBMENU")
                            thisCat.setAttribute("SUBMENUID", thisCatID)
                            ' A second element is created as the menu's reference because a DOM
                            ' node can have only one parent, and thisCat goes into thisCatList.
                            Dim menuElem As MSXML2.IXMLDOMElement = gloAlohaMenu.createElement("SUBMENU")
                            menuElem.setAttribute("SUBMENUID", thisCatID)
                            gloMenuElem.appendChild(menuElem)
                        Else
                            thisCat = gloAlohaMenu.createElement("MENUCATEGORY")
                            thisCat.setAttribute("CATEGORYID", thisCatID)
                        End If
                        On Error Resume Next
                        ' desc is cleared first so a missing name leaves no stale value, and DESC
                        ' is set only when the lookup succeeded.
                        desc = ""
                        desc = gloCategoryNames(CStr(thisCatID))
                        found = (Err.Number <> 5)
                        On Error GoTo L0
                        If found = True Then
                            thisCat.setAttribute("DESC", desc)
                        End If
                        thisCatList.appendChild(thisCat)
                        lastCatID = thisCatID
                    End If
                    step1 = 5
                    thisItemID = thisRec.Fields("ITEMID").Value
                    ' The item is marked referenced before the code checks that it was loaded.
                    ' buildMenuItemList may therefore meet referenced IDs with no item, and it
                    ' emits only loaded ones.
                    Call addToReferencedMenuItems(thisItemID)
                    On Error Resume Next
                    thisMenuItem = gloMenuItems("K" & thisItemID)
                    found = (Err.Number <> 5)
                    On Error GoTo L0
                    If found = True And Not thisCat Is Nothing Then
                        thisItem = gloAlohaMenu.createElement("MENUITEM")
                        thisItem.setAttribute("ITEMID", thisItemID)
                        thisCat.appendChild(thisItem)
                    End If
                End If
                thisRec.MoveNext()
                thisEOF = thisRec.EOF
            Loop
            thisRec.Close()
        Else
            step1 = 6
            Dim subMenuItem As MSXML2.IXMLDOMElement
            Dim selectedSubMenu As String
            ' No category filter: the menu gets one SUBMENU reference per element under
            ' gloSubMenusElem, so that element must already exist. The references are new elements
            ' for the same single-parent reason as above.
            For recCtr As Short = 0 To gloSubMenusElem.childNodes.length - 1
                subMenuItem = gloSubMenusElem.childNodes.item(recCtr)
                selectedSubMenu = subMenuItem.getAttribute("SUBMENUID")
                subMenuItem = gloAlohaMenu.createElement("SUBMENU")
                subMenuItem.setAttribute("SUBMENUID", selectedSubMenu)
                gloMenuElem.appendChild(subMenuItem)
            Next
        End If
        buildCategorizedMenuList = thisCatList
        Exit Function

L0:
        Call WriteEvent("buildCategorizedMenuList(" & Err.Description, LogTypes.EVENTLOG_ERROR)

    End Function
    ''' <summary>
    ''' useFilter only decides whether the filter strings are copied as attributes, and the submenu
    ''' filter goes onto gloSubMenusElem instead. When filterCount and gloReferencedMenuItems are
    ''' both above zero, only referenced items are emitted; otherwise every loaded item is. Items
    ''' follow gloMenuItems order, may first be repriced by changeItemPrice, and COUNT gives the
    ''' number of MENUITEM children.
    ''' </summary>
    Public Function buildMenuItemList(ByRef useFilter As Boolean) As MSXML2.IXMLDOMElement
        Dim itemCtr As Integer
        On Error GoTo L0
        Dim retElem As MSXML2.IXMLDOMElement = gloAlohaMenu.createElement("MENUITEMS")
        If useFilter = True Then
            If Len(gloCatFilter) > 0 Then
                If gloAsSubMenu = True Then
                    retElem.setAttribute("SELECTEDSUBMENUS", gloCatFilter)
                Else
                    retElem.setAttribute("SELECTEDCATEGORIES", gloCatFilter)
                End If
            End If
            If Len(gloMenuFilter) > 0 Then
                retElem.setAttribute("SELECTEDMENUS", gloMenuFilter)
            End If
            If Len(gloSubMenuFilter) > 0 Then
                gloSubMenusElem.setAttribute("SELECTEDSUBMENUS", gloSubMenuFilter)
            End If
        End If
        If filterCount > 0 And gloReferencedMenuItems.Count > 0 Then
            Dim thisMenuItem As clsMenuItem
            Dim ctr As Integer
            For ctr = 1 To gloMenuItems.Count
                thisMenuItem = gloMenuItems(ctr)
                Dim found As Boolean = False
                Dim testItem As Integer
                On Error Resume Next
                ' A missing key raises error 5 and leaves found False, so the item is left out.
                testItem = gloReferencedMenuItems("K" & thisMenuItem.ItemID)
                found = (Err.Number <> 5)
                If found = True Then
                    If gloUseCorpPriceChanges = True Then
                        Call changeItemPrice(thisMenuItem)
                    End If

                    retElem.appendChild(thisMenuItem.getMenuItemElem)
                    itemCtr = itemCtr + 1
                End If
            Next
            retElem.setAttribute("COUNT", retElem.childNodes.length)
        Else
            Dim thisMenuItem As clsMenuItem
            Dim ctr As Integer
            For ctr = 1 To gloMenuItems.Count
                thisMenuItem = gloMenuItems(ctr)
                If gloUseCorpPriceChanges = True Then
                    Call changeItemPrice(thisMenuItem)
                End If
                retElem.appendChild(thisMenuItem.getMenuItemElem)
            Next
            retElem.setAttribute("COUNT", retElem.childNodes.length)
        End If
        buildMenuItemList = retElem
        Exit Function

L0:
        Call WriteEvent("buildMenuItemList()" & Err.Description, LogTypes.EVENTLOG_ERROR)

    End Function
    ''' <summary>
    ''' Builds a MODIFIER for slot recNum of a modifier group row. The columns use the two-digit
    ''' slot suffix, so slot 3 reads ITEM03, PRICE03, PRICELVL03, PRMETHOD03 and WEIGHT03.
    ''' </summary>
    Private Function buildModifierItemElem(ByRef recNum As Short, ByRef thisRec As DAO.Recordset) As MSXML2.IXMLDOMElement
        Dim retElem As MSXML2.IXMLDOMElement = gloAlohaMenu.createElement("MODIFIER")
        On Error GoTo L0
        Dim fldName As String = VB6.Format(recNum, "0#")
        Dim thisItemID As Integer = thisRec.Fields("ITEM" & fldName).Value
        Dim thisPrice As Double = thisRec.Fields("PRICE" & fldName).Value
        Dim thisPriceLvlID As Short
        ' The PRICELVL and PRMETHOD reads may fail without ending the element. A failed read
        ' leaves the variable at 0, and a method of 0 selects the own-price branch.
        On Error Resume Next
        thisPriceLvlID = thisRec.Fields("PRICELVL" & fldName).Value
        Dim thisPRMeth As Short = thisRec.Fields("PRMETHOD" & fldName).Value
        On Error GoTo L0
        retElem.setAttribute("ITEMID", thisItemID)

        Dim thisMenuItem2 As clsMenuItem
        ' Method 0 uses the slot's own price in cents, so 250 becomes 2.50. Method 1 uses the
        ' item's base price, then its price level's price when that option is on, then a corporate
        ' price change if one exists. Method 2 either resolves the level into PRICE or writes
        ' PRICELEVELID.
        Select Case thisPRMeth
            Case 0

                If thisPrice > 0 Then
                    thisPrice = thisPrice / 100
                    retElem.setAttribute("PRICE", VB6.Format(thisPrice, "0.00"))
                End If
            Case 1
                Dim found As Boolean
                On Error Resume Next
                thisMenuItem2 = gloMenuItems("K" & thisItemID)
                found = (Err.Number <> 5)
                On Error GoTo L0
                If found = True Then
                    If thisMenuItem2.Price > 0 Then
                        retElem.setAttribute("PRICE", VB6.Format(thisMenuItem2.Price, "0.00"))
                    Else
                        If gloUsePriceLevelsAsItemPrice = True And thisMenuItem2.PriceLevelID > 0 Then
                            Dim thisPriceLvl As clsPriceLevel
                            thisPriceLvl = gloPriceLevelRecords(CStr(thisMenuItem2.PriceLevelID))
                            retElem.setAttribute("PRICE", thisPriceLvl.Price)
                        Else
                            If gloUseCorpPriceChanges = True Then
                                Dim newPrice As String = ""
                                On Error Resume Next
                                ' A missing key leaves newPrice empty, and then no PRICE is
                                ' written.
                                newPrice = gloCorpPriceChanges("K" & thisItemID)
                                On Error GoTo L0
                                If Len(newPrice) > 0 Then
                                    thisPrice = newPrice
                                    retElem.setAttribute("PRICE", newPrice)
                                End If
                            End If
                        End If
                    End If
                End If
            Case 2
                If thisPriceLvlID > 0 Then

                    If gloUsePriceLevelsAsItemPrice = True Then
                        Dim thisPriceLvl As clsPriceLevel
                        thisPriceLvl = gloPriceLevelRecords(CStr(thisPriceLvlID))
                        retElem.setAttribute("PRICE", thisPriceLvl.Price)
                    Else
                        retElem.setAttribute("PRICELEVELID", thisPriceLvlID)
                    End If
                End If
        End Select
        Dim thisMaximum As Short
        thisMaximum = thisRec.Fields("MAXIMUM").Value
        ' WEIGHTING is written only for groups whose MAXIMUM is positive.
        If thisMaximum > 0 Then
            Dim thisWeight As Short = thisRec.Fields("WEIGHT" & fldName).Value
            retElem.setAttribute("WEIGHTING", thisWeight)
        End If

        buildModifierItemElem = retElem
        Exit Function
L0:
        Call WriteEvent("buildModifierItemElem()" & Err.Description, LogTypes.EVENTLOG_ERROR)
    End Function
    ''' <summary>
    ''' Walks the 54 item slots of a modifier group row and appends a MODIFIER for each loaded item
    ''' that has a short or a long description. When gloAddReferencedModItems is on, those items are
    ''' also marked referenced, so buildMenuItemList's filtering keeps them. Returns True only when
    ''' the loop completes, and False after logging an error.
    ''' </summary>
    Private Function getModifyingItems(ByRef thisRec As DAO.Recordset, ByRef modListElem As MSXML2.IXMLDOMElement) As Boolean
        On Error GoTo L0
        Dim fldName As String
        Dim found As Boolean
        For recCtr As Short = 1 To 54
            fldName = VB6.Format(recCtr, "0#")
            Dim thisItemID As Integer = thisRec.Fields("ITEM" & fldName).Value
            If thisItemID > 0 Then
                found = False
                Dim thisMenuItem As clsMenuItem
                On Error Resume Next
                thisMenuItem = gloMenuItems("K" & thisItemID)
                found = (Err.Number <> 5)
                On Error GoTo L0
                If found = True Then
                    If Len(Trim(thisMenuItem.shortDesc)) > 0 Or Len(Trim(thisMenuItem.longDesc)) > 0 Then
                        modListElem.appendChild(buildModifierItemElem(recCtr, thisRec))
                        If gloAddReferencedModItems = True Then
                            Call addToReferencedMenuItems(thisItemID)
                        End If
                    End If
                End If
            End If

        Next
        getModifyingItems = True
        Exit Function
L0:
        Call WriteEvent("getModifyingItems()" & Err.Description, LogTypes.EVENTLOG_ERROR)
    End Function
    ''' <summary>
    ''' Builds one MODIFIERGROUP per MOD row. Names are read with errors ignored, so a missing name
    ''' gives an empty attribute. MINIMUM, MAXIMUM and FREE appear only when positive, and the
    ''' MODIFIERS child is added only when getModifyingItems completed.
    ''' </summary>
    Private Function buildMenuMod(ByRef thisRec As DAO.Recordset) As MSXML2.IXMLDOMElement
        On Error GoTo L0
        Dim modID As Integer = thisRec.Fields("ID").Value
        Dim retElem As MSXML2.IXMLDOMElement
        Dim modDesc1 As String
        Dim modDesc2 As String
        On Error Resume Next
        modDesc1 = Trim(thisRec.Fields("SHORTNAME").Value)
        modDesc2 = Trim(thisRec.Fields("LONGNAME").Value)
        On Error GoTo L0
        retElem = gloAlohaMenu.createElement("MODIFIERGROUP")
        Dim minMod As Short
        Dim maxMod As Short
        Dim freeMod As Short
        retElem.setAttribute("MODGRPID", modID)
        retElem.setAttribute("SHORTDESC", modDesc1)
        retElem.setAttribute("LONGDESC", modDesc2)

        minMod = thisRec.Fields("MINIMUM").Value
        If minMod > 0 Then
            retElem.setAttribute("MINIMUM", minMod)
        End If
        maxMod = thisRec.Fields("MAXIMUM").Value
        If maxMod > 0 Then
            retElem.setAttribute("MAXIMUM", maxMod)
        End If
        freeMod = thisRec.Fields("FREE").Value
        If freeMod > 0 Then
            retElem.setAttribute("FREE", freeMod)
        End If

        Dim modItems As MSXML2.IXMLDOMElement = gloAlohaMenu.createElement("MODIFIERS")
        If getModifyingItems(thisRec, modItems) = True Then
            retElem.appendChild(modItems)
        End If

        buildMenuMod = retElem
        Exit Function
L0:
        Call WriteEvent("buildMenuMod()" & Err.Description, LogTypes.EVENTLOG_ERROR)
    End Function

    ''' <summary>
    ''' Scans the filled part of gloModifiers. Returns True at a match, False at the first 0 slot
    ''' because nothing is stored past it, and False after slot 9999. Example: with 4 and 9 stored,
    ''' 9 is found at slot 2 and 5 stops as False at slot 3.
    ''' </summary>
    Public Function inModifiersList(ByRef thisModID As Integer)
        Dim found As Boolean
        Dim ndx As Short
        found = False
        ndx = 1
        Do While found = False
            If gloModifiers(ndx) = thisModID Then
                Return True
            ElseIf gloModifiers(ndx) = 0 Then
                Return False
            End If
            ndx = ndx + 1
            If ndx >= maxModSize Then
                found = True
            End If
        Loop
        Return False
    End Function
    ''' <summary>
    ''' Opens the folder as a dBASE database through DAO and reads table MOD. A group is emitted
    ''' when its ID is in gloModifiers and, if any referenced groups were recorded, also in
    ''' gloReferencedModifierGroups. When no item used modifiers, the list stays empty with COUNT 0.
    ''' step1 and the path go into the log on error.
    ''' </summary>
    Public Function buildModiferGroupList() As MSXML2.IXMLDOMElement

        Dim retElem As MSXML2.IXMLDOMElement = gloAlohaMenu.createElement("MODIFIERGROUPS")

        Dim thisMod As MSXML2.IXMLDOMElement
        On Error GoTo L0
        Dim modID As Integer
        Dim found As Boolean
        Dim step1 As Short
        If gloModifiersUsed = True Then
            step1 = 1
            Dim dbaseMods As DAO.Database = DAODBEngine_definst.OpenDatabase(gloDatabasePath, False, False, "dbase 5.0;")
            Dim rec As DAO.Recordset = dbaseMods.OpenRecordset("MOD")
            Dim thisEOF As Boolean = rec.EOF
            Dim thisItemID As Integer
            Do While thisEOF = False
                step1 = 2
                modID = rec.Fields("ID").Value
                If modID > 0 Then
                    ' With no referenced groups recorded, membership in gloModifiers alone
                    ' decides.
                    If gloReferencedModifierGroups.Count > 0 Then
                        step1 = 3
                        If inModifiersList(modID) = True Then
                            step1 = 4
                            found = False
                            On Error Resume Next
                            thisItemID = gloReferencedModifierGroups("K" & modID)
                            found = (Err.Number <> 5)
                            On Error GoTo L0
                            If found = True Then
                                thisMod = buildMenuMod(rec)
                                retElem.appendChild(thisMod)
                            End If
                        End If
                    Else
                        step1 = 5
                        If inModifiersList(modID) = True Then
                            step1 = 6
                            thisMod = buildMenuMod(rec)
                            retElem.appendChild(thisMod)
                        End If
                    End If
                End If
                rec.MoveNext()
                thisEOF = rec.EOF
            Loop
            rec.Close()
            dbaseMods.Close()
        End If
        retElem.setAttribute("COUNT", retElem.childNodes.length)
        buildModiferGroupList = retElem
        Exit Function
L0:
        Call WriteEvent("buildModiferGroupList(): STEP:" & step1 & "; " & Err.Description & "; PATH:" & gloDatabasePath, LogTypes.EVENTLOG_ERROR)
    End Function
    ''' <summary>
    ''' Returns a PRICELEVEL element for the row and registers a clsPriceLevel under the ID as text
    ''' for later price lookups. The return value is set before the Add, so a repeated ID still
    ''' yields its element, and the duplicate-key error is only logged.
    ''' </summary>
    Private Function buildPriceLevel(ByRef thisRec As ADODB.Recordset) As MSXML2.IXMLDOMElement
        Dim step1 As Short = 1
        On Error GoTo L0
        Dim thisPriceLvl As MSXML2.IXMLDOMElement
        Dim thisID As Integer
        Dim thisDesc As String
        Dim thisPrice As Double
        thisID = thisRec.Fields("ID").Value
        thisDesc = Trim(thisRec.Fields("DESC").Value)
        thisPrice = thisRec.Fields("PRICE").Value
        Dim pricelevelrec As clsPriceLevel

        step1 = 2
        thisPriceLvl = gloAlohaMenu.createElement("PRICELEVEL")
        thisPriceLvl.setAttribute("PRICELEVELID", thisID)
        thisPriceLvl.setAttribute("DESC", thisDesc)
        thisPriceLvl.setAttribute("PRICE", thisPrice)
        buildPriceLevel = thisPriceLvl
        pricelevelrec = New clsPriceLevel
        pricelevelrec.PriceLevelID = thisID
        pricelevelrec.Price = thisPrice

        step1 = 3
        gloPriceLevelRecords.Add(pricelevelrec, thisID)

        Exit Function
L0:
        Call WriteEvent("buildPriceLevel() STEP:" & step1 & "; " & Err.Description, LogTypes.EVENTLOG_ERROR)
    End Function
    ''' <summary>
    ''' Same filled-prefix scan as inModifiersList, over gloPriceLevels.
    ''' </summary>
    Public Function inPriceLevelsList(ByRef thisPriceLevelID As Integer)
        Dim found As Boolean
        Dim ndx As Short
        found = False
        ndx = 1
        Do While found = False
            If gloPriceLevels(ndx) = thisPriceLevelID Then
                Return True
            ElseIf gloPriceLevels(ndx) = 0 Then
                Return False
            End If
            ndx = ndx + 1
            If ndx >= maxPriceLvlSize Then
                found = True
            End If
        Loop
        Return False
    End Function
    ''' <summary>
    ''' Reads the prl table only when some loaded item had a price level. It then emits every row,
    ''' not only the levels that items use, and registers each one in gloPriceLevelRecords.
    ''' </summary>
    Public Function buildPriceLevels() As MSXML2.IXMLDOMElement
        Dim step1 As Short = 1
        Dim thisPriceLvl As MSXML2.IXMLDOMElement
        Dim retElem As MSXML2.IXMLDOMElement = gloAlohaMenu.createElement("PRICELEVELS")

        step1 = 2
        On Error GoTo L0
        If gloPriceLevelsUsed = True Then
            step1 = 3
            Dim rec As ADODB.Recordset = New ADODB.Recordset
            rec.Open("prl", gloConnLTT, , , ADODB.CommandTypeEnum.adCmdTable)
            Dim thisEOF As Boolean = rec.EOF
            Dim thisID As Integer
            Do While thisEOF = False
                step1 = 4
                thisID = rec.Fields("ID").Value
                step1 = 5
                thisPriceLvl = buildPriceLevel(rec)
                retElem.appendChild(thisPriceLvl)
                rec.MoveNext()
                thisEOF = rec.EOF
            Loop
            rec.Close()
        End If
        Return retElem
L0:
        Call WriteEvent("buildPriceLevels() step:" & step1 & "; " & Err.Description, LogTypes.EVENTLOG_ERROR)
    End Function
    ''' <summary>
    ''' Same matching rule as inMenuFilter, applied to gloCatFilter.
    ''' </summary>
    Public Function inCatFilter(ByRef thisCatID As Integer) As Boolean
        If UCase(Trim(gloCatFilter)) = "ALL" Then
            inCatFilter = True
            Exit Function
        End If
        Dim itemStr As String
        Dim ndx As Short
        Dim arr() As String = Split(gloCatFilter, ",")
        For ndx = LBound(arr) To UBound(arr)
            itemStr = arr(ndx)
            If Trim(itemStr) = CStr(thisCatID) Then
                inCatFilter = True
                Exit Function
            End If
        Next
        inCatFilter = False
    End Function
    ''' <summary>
    ''' Same set-append rule as addModifierIDtoList, applied to gloFilteredItems.
    ''' </summary>
    Public Sub addItemIDtoList(ByRef thisItemID As Integer)
        Dim found As Boolean
        Dim ndx As Short

        found = False
        ndx = 1
        Do While found = False
            If gloFilteredItems(ndx) > 0 Then
                If gloFilteredItems(ndx) = thisItemID Then
                    found = True
                End If
            Else
                gloFilteredItems(ndx) = thisItemID
                found = True
            End If
            ndx = ndx + 1
            If ndx >= maxItemSize Then
                found = True
            End If
        Loop
    End Sub
    ''' <summary>
    ''' For each cit row whose category passes gloCatFilter, records the item ID in gloFilteredItems
    ''' and marks it referenced. Both targets are sets, so an item listed under several categories
    ''' is stored once.
    ''' </summary>
    Public Sub createItemListFilteredByCategory()
        On Error GoTo L0
        Dim thisRec As New ADODB.Recordset
        thisRec.Open("cit", gloConnLTT, , , ADODB.CommandTypeEnum.adCmdTable)
        Dim thisCatID As Integer
        Dim thisItemID As Integer
        Dim thisEOF As Boolean = thisRec.EOF
        Do While thisEOF = False
            thisCatID = thisRec.Fields("CATEGORY").Value
            thisItemID = thisRec.Fields("ITEMID").Value
            If inCatFilter(thisCatID) = True Then
                Call addItemIDtoList(thisItemID)
                addToReferencedMenuItems(thisItemID)
            End If
            thisRec.MoveNext()
            thisEOF = thisRec.EOF
        Loop
        thisRec.Close()
        Exit Sub
L0:
        Call WriteEvent("createItemListFilteredByCategory()" & Err.Description, LogTypes.EVENTLOG_ERROR)
    End Sub
    ''' <summary>
    ''' Builds MENUTAX from a TAX row. Each flag column counts as yes unless it trims and uppercases
    ''' to "N", so "n " means no while an empty value means yes. GST also means no when the field is
    ''' null. A non-empty gloTaxRate replaces every tax's own RATE.
    ''' </summary>
    Private Function buildTax(ByRef thisRec As DAO.Recordset) As MSXML2.IXMLDOMElement
        On Error GoTo L0
        Dim step1 As Short = 1
        Dim thisID As Short = thisRec.Fields("ID").Value
        Dim thisName As String = Trim(thisRec.Fields("NAME").Value)
        Dim thisRate As Double = thisRec.Fields("RATE").Value
        Dim taxIsInclusive As Boolean
        step1 = 2
        If UCase(Trim(thisRec.Fields("INCLUSIVE").Value)) = "N" Then
            taxIsInclusive = False
        Else
            taxIsInclusive = True
        End If
        step1 = 3
        Dim taxIsExclusive As Boolean
        If UCase(Trim(thisRec.Fields("EXCLUSIVE").Value)) = "N" Then
            taxIsExclusive = False
        Else
            taxIsExclusive = True
        End If
        step1 = 4
        Dim taxIsVendor As Boolean
        If UCase(Trim(thisRec.Fields("VENDOR").Value)) = "N" Then
            taxIsVendor = False
        Else
            taxIsVendor = True
        End If
        Dim taxIsGST As Boolean
        ' From here on, errors no longer jump to L0; execution continues with the next statement.
        On Error Resume Next
        step1 = 5

        If IsDBNull(thisRec.Fields("GST").Value) Then
            taxIsGST = False
        Else
            If UCase(Trim(thisRec.Fields("GST").Value)) = "N" Then
                taxIsGST = False
            Else
                taxIsGST = True
            End If
        End If
        step1 = 6
        Dim taxIsSecondary As Boolean
        If UCase(Trim(thisRec.Fields("SECONDARY").Value)) = "N" Then
            taxIsSecondary = False
        Else
            taxIsSecondary = True
        End If
        step1 = 7
        Dim minTaxable As Double = thisRec.Fields("MINTAXABLE").Value
        step1 = 8
        Dim retElem As MSXML2.IXMLDOMElement
        retElem = gloAlohaMenu.createElement("MENUTAX")
        step1 = 9
        retElem.setAttribute("TAXID", thisID)
        step1 = 10
        retElem.setAttribute("DESC", thisName)
        step1 = 11
        If Len(gloTaxRate) > 0 Then
            retElem.setAttribute("TAXRATE", gloTaxRate)
        Else
            retElem.setAttribute("TAXRATE", thisRate)
        End If

        If taxIsInclusive = True Then
            retElem.setAttribute("INCLUSIVE", "1")
        End If
        If taxIsExclusive Then
            retElem.setAttribute("EXCLUSIVE", "1")
        End If

        If taxIsVendor = True Then
            retElem.setAttribute("VENDORTAX", "1")
        End If
        If taxIsGST = True Then
            retElem.setAttribute("GST", "1")
        End If
        If taxIsSecondary = True Then
            retElem.setAttribute("SECONDARYTAX", "1")
        End If
        step1 = 12
        retElem.setAttribute("MINIMUMAMT", minTaxable)
        buildTax = retElem
        Exit Function
L0:
        Call WriteEvent("buildTax()" & Err.Description, LogTypes.EVENTLOG_ERROR)
    End Function
    ''' <summary>
    ''' Emits every row of the TAX table in the dBASE folder, in table order.
    ''' </summary>
    Public Function buildTaxes() As MSXML2.IXMLDOMElement
        Dim thisModDB As DAO.Database
        Dim retElem As MSXML2.IXMLDOMElement = gloAlohaMenu.createElement("MENUTAXES")
        Dim thisTax As MSXML2.IXMLDOMElement
        On Error GoTo L0
        thisModDB = DAODBEngine_definst.OpenDatabase(gloDatabasePath, False, False, "dbase 5.0;")
        Dim rec As DAO.Recordset = thisModDB.OpenRecordset("TAX")
        Dim thisEOF As Boolean = rec.EOF
        Dim thisID As Integer
        Do While thisEOF = False
            thisID = rec.Fields("ID").Value
            thisTax = buildTax(rec)
            retElem.appendChild(thisTax)
            rec.MoveNext()
            thisEOF = rec.EOF
        Loop
        rec.Close()
        thisModDB.Close()

        Return retElem
L0:
        Call WriteEvent("buildTaxes()" & Err.Description, LogTypes.EVENTLOG_ERROR)
    End Function
    ''' <summary>
    ''' Tax IDs are written only when positive. A positive CHARGE is a flat extra charge when
    ''' ADDCHARGE is "Y" and a percentage otherwise, so CHARGE 10 with ADDCHARGE "N" gives
    ''' ADDLPERCENTAGE 10.
    ''' </summary>
    Private Function buildOrderMode(ByRef thisRec As ADODB.Recordset) As MSXML2.IXMLDOMElement
        On Error GoTo L0
        Dim thisID As Short = thisRec.Fields("ID").Value
        Dim thisName As String = Trim(thisRec.Fields("NAME").Value)
        Dim thisCharge As Double = thisRec.Fields("CHARGE").Value
        Dim retElem As MSXML2.IXMLDOMElement
        retElem = gloAlohaMenu.createElement("ORDERMODE")
        retElem.setAttribute("MODEID", thisID)
        retElem.setAttribute("DESC", thisName)
        Dim thisTaxID As Short
        thisTaxID = thisRec.Fields("TAXID").Value
        If thisTaxID > 0 Then
            retElem.setAttribute("TAXID1", thisTaxID)
        End If
        Dim thisTaxID2 As Short
        thisTaxID2 = thisRec.Fields("TAXID2").Value
        If thisTaxID2 > 0 Then
            retElem.setAttribute("TAXID2", thisTaxID2)
        End If

        If thisCharge > 0 Then
            If UCase(Trim(thisRec.Fields("ADDCHARGE").Value)) = "Y" Then
                retElem.setAttribute("ADDLCHARGE", thisCharge)
            Else
                retElem.setAttribute("ADDLPERCENTAGE", thisCharge)

            End If
        End If
        Return retElem
L0:
        Call WriteEvent("buildOrderMode()" & Err.Description, LogTypes.EVENTLOG_ERROR)
    End Function
    ''' <summary>
    ''' Emits every row of the odr table, in table order.
    ''' </summary>
    Public Function buildOrderModes() As MSXML2.IXMLDOMElement
        Dim retElem As MSXML2.IXMLDOMElement = gloAlohaMenu.createElement("ORDERMODES")
        Dim thisOrderMode As MSXML2.IXMLDOMElement
        On Error GoTo L0
        Dim orderModeRec As ADODB.Recordset = New ADODB.Recordset
        orderModeRec.Open("odr", gloConnLTT, , , ADODB.CommandTypeEnum.adCmdTable)
        Dim thisEOF As Boolean = orderModeRec.EOF
        Dim thisID As Integer
        Do While thisEOF = False
            thisID = orderModeRec.Fields("ID").Value
            thisOrderMode = buildOrderMode(orderModeRec)
            retElem.appendChild(thisOrderMode)
            orderModeRec.MoveNext()
            thisEOF = orderModeRec.EOF
        Loop
        orderModeRec.Close()

        Return retElem
L0:
        Call WriteEvent("buildOrderModes()" & Err.Description, LogTypes.EVENTLOG_ERROR)
    End Function
    ''' <summary>
    ''' CARDTYPE values 1 to 5 map to card brand names, and 0 or any other value adds no attribute.
    ''' </summary>
    Private Function buildTender(ByRef thisRec As ADODB.Recordset) As MSXML2.IXMLDOMElement
        On Error GoTo L0
        Dim thisID As Integer = thisRec.Fields("ID").Value
        Dim thisDesc As String = Trim(thisRec.Fields("NAME").Value)

        Dim thisCCType As Integer = thisRec.Fields("CARDTYPE").Value
        Dim thisTender As MSXML2.IXMLDOMElement
        thisTender = gloAlohaMenu.createElement("TENDER")
        thisTender.setAttribute("TENDERID", thisID)
        thisTender.setAttribute("DESC", thisDesc)
        If thisCCType > 0 Then
            Select Case thisCCType
                Case 1
                    thisTender.setAttribute("CREDITCARDTYPE", "MASTERCARD")
                Case 2
                    thisTender.setAttribute("CREDITCARDTYPE", "VISA")
                Case 3
                    thisTender.setAttribute("CREDITCARDTYPE", "AMEX")
                Case 4
                    thisTender.setAttribute("CREDITCARDTYPE", "DINERS")
                Case 5
                    thisTender.setAttribute("CREDITCARDTYPE", "DISCOVER")
            End Select

        End If
        Return thisTender
L0:
        Call WriteEvent("buildTender()" & Err.Description, LogTypes.EVENTLOG_ERROR)
    End Function
    ''' <summary>
    ''' A tender is skipped when REPORTAS is non-zero and names another tender. ID 12 with REPORTAS
    ''' 10 is left out, while ID 10 with REPORTAS 10 or 0 is kept.
    ''' </summary>
    Public Function buildTenders() As MSXML2.IXMLDOMElement
        Dim retElem As MSXML2.IXMLDOMElement = gloAlohaMenu.createElement("TENDERS")
        Dim thisTender As MSXML2.IXMLDOMElement
        On Error GoTo L0
        Dim step1 As Short = 1
        Dim TenderRec As ADODB.Recordset = New ADODB.Recordset
        TenderRec.Open("tdr", gloConnLTT, , , ADODB.CommandTypeEnum.adCmdTable)
        Dim thisEOF As Boolean = TenderRec.EOF
        Dim reportAs As Integer
        Dim findKey As Integer
        Do While thisEOF = False
            Dim includeTender As Boolean = True
            step1 = 2
            findKey = TenderRec.Fields("ID").Value
            step1 = 3
            reportAs = TenderRec.Fields("REPORTAS").Value
            If reportAs <> 0 Then
                If reportAs <> findKey Then
                    includeTender = False
                End If
            End If
            If includeTender = True Then
                step1 = 4
                thisTender = buildTender(TenderRec)
                retElem.appendChild(thisTender)
            End If
            step1 = 5
            TenderRec.MoveNext()
            thisEOF = TenderRec.EOF
        Loop
        TenderRec.Close()

        Return retElem
L0:
        Call WriteEvent("buildTenders() STEP:" & step1 & Err.Description, LogTypes.EVENTLOG_ERROR)
        ' A tender table that cannot be opened (step 1) returns no list, as the other tables'
        ' builders do. After any later error, Resume Next continues after the failing statement, so
        ' the error is logged and the loop carries on.
        If step1 = 1 Then Exit Function
        Resume Next

    End Function

    ''' <summary>
    ''' Builds STOREMENU with store details read by key from one ini section, and adds an attribute
    ''' only for non-empty values. It then appends six XML comment nodes, which buildmenu relies on
    ''' being the root's first children.
    ''' </summary>
    Public Function buildRootElement() As MSXML2.IXMLDOMElement
        Dim retElem As MSXML2.IXMLDOMElement = gloAlohaMenu.createElement("STOREMENU")
        On Error GoTo L0
        Dim section As String = "IBERTECH"
        Dim key As String = "DOB"
        Dim defaultValue As String = ""

        Dim dobStr As String = GetIniValue(section, key, defaultValue)
        If Len(dobStr) > 0 Then
            ' Spaces become slashes in the attribute. The raw value is kept in gloDOBStr for the
            ' output file name, which drops the spaces instead.
            Dim newdobStr As String = Replace(dobStr, " ", "/")
            retElem.setAttribute("DOB", newdobStr)
            gloDOBStr = dobStr
        End If
        If Len(gloSubscriberID) > 0 Then
            retElem.setAttribute("SUBSCRIBERID", gloSubscriberID)
        End If
        If Len(gloLocationID) > 0 Then
            retElem.setAttribute("LOCATIONID", gloLocationID)
        End If

        section = "IBERTECH"
        key = "UNITNUMBER"
        defaultValue = ""
        ' dobStr is reused as a scratch variable for each remaining key.
        dobStr = GetIniValue(section, key, defaultValue)
        If Len(dobStr) > 0 Then
            retElem.setAttribute("UNITNUMBER", dobStr)
        End If
        section = "IBERTECH"
        key = "UNITNAME"
        defaultValue = ""
        dobStr = GetIniValue(section, key, defaultValue)
        If Len(dobStr) > 0 Then
            retElem.setAttribute("UNITNAME", dobStr)
        End If
        section = "IBERTECH"
        key = "ADDRESS1"
        defaultValue = ""
        dobStr = GetIniValue(section, key, defaultValue)
        If Len(dobStr) > 0 Then
            retElem.setAttribute("ADDRESS1", dobStr)
        End If
        section = "IBERTECH"
        key = "ADDRESS2"
        defaultValue = ""
        dobStr = GetIniValue(section, key, defaultValue)
        If Len(dobStr) > 0 Then
            retElem.setAttribute("ADDRESS2", dobStr)
        End If
        section = "IBERTECH"
        key = "PHONE"
        defaultValue = ""
        dobStr = GetIniValue(section, key, defaultValue)
        If Len(dobStr) > 0 Then
            retElem.setAttribute("PHONE1", dobStr)
        End If
        section = "IBERTECH"
        key = "PHONE2"
        defaultValue = ""
        dobStr = GetIniValue(section, key, defaultValue)
        If Len(dobStr) > 0 Then
            retElem.setAttribute("PHONE2", dobStr)
        End If
        section = "IBERTECH"
        key = "GST_BIZNUM"
        defaultValue = ""
        dobStr = GetIniValue(section, key, defaultValue)
        If Len(dobStr) > 0 Then
            retElem.setAttribute("BUSINESSNUM", dobStr)
        End If
        section = "IBERTECH"
        key = "CITY"
        defaultValue = ""
        dobStr = GetIniValue(section, key, defaultValue)
        If Len(dobStr) > 0 Then
            retElem.setAttribute("CITY", dobStr)
        End If
        section = "IBERTECH"
        key = "STATE"
        defaultValue = ""
        dobStr = GetIniValue(section, key, defaultValue)
        If Len(dobStr) > 0 Then
            retElem.setAttribute("ST", dobStr)
        End If
        section = "IBERTECH"
        key = "POSTAL"
        defaultValue = ""
        dobStr = GetIniValue(section, key, defaultValue)
        If Len(dobStr) > 0 Then
            retElem.setAttribute("POSTALCODE", dobStr)
        End If
        ' Exactly six comment nodes are appended here, and buildmenu inserts MENUS at child index
        ' 6, right after them.
        Dim commentElem As MSXML2.IXMLDOMComment
        commentElem = gloAlohaMenu.createComment("Generic Store Menu Document")
        retElem.appendChild(commentElem)
        commentElem = gloAlohaMenu.createComment("Copyright 2015, Mirofen, LLC")
        retElem.appendChild(commentElem)
        commentElem = gloAlohaMenu.createComment("All Rights Reserved")
        retElem.appendChild(commentElem)
        commentElem = gloAlohaMenu.createComment("Use of this document, it's contents, document design, or individual elements, without the express written consent of NorbeLor is STRICTLY PROHIBITED.  Violators will be prosecuted to the maximum extent allowed by law.")
        retElem.appendChild(commentElem)
        commentElem = gloAlohaMenu.createComment("www.norbelor.example  email: contact@norbelor.example")
        retElem.appendChild(commentElem)
        commentElem = gloAlohaMenu.createComment("Author: Pat Doe")
        retElem.appendChild(commentElem)


        Return retElem
L0:
        Call WriteEvent("buildRootElement()" & Err.Description, LogTypes.EVENTLOG_ERROR)
    End Function
    ''' <summary>
    ''' Runs the whole export in a fixed order. If a load returns False, the run ends with no file
    ''' written. Price levels are built early so later pricing can find them. Sections are appended
    ''' in document order, except MENUS for the synthetic menu, which is inserted after the root's
    ''' comments. step1 names the last stage reached in the error log.
    ''' </summary>
    Public Sub buildmenu()
        On Error GoTo L0
        Dim step1 As Short = 1
        If loadMenuItems() = False Then
            Exit Sub
        End If

        step1 = 2
        ' Built now so gloPriceLevelRecords is filled before submenu and modifier pricing,
        ' although the element is appended near the end.
        Dim priceLvlElem As MSXML2.IXMLDOMElement = buildPriceLevels()
        step1 = 3
        If loadPriceChanges() = False Then
            Exit Sub
        End If
        step1 = 4
        If loadCategories() = False Then
            Exit Sub
        End If
        step1 = 5
        If loadMenuEvents() = False Then
            Exit Sub
        End If

        If gloUseCorpPriceChanges = True Then
            Call loadCorpPriceChanges()
        End If
        step1 = 6
        Dim hasCategories As Boolean = False
        Dim calledAsSubMenu As Boolean = False
        Dim createdMenuCategories As Boolean
        ' The XML declaration must come before the root element.
        gloAlohaMenu.appendChild(gloAlohaMenu.createProcessingInstruction("xml", "version=""1.0"" encoding=""utf-8"""))
        Dim alohaMenu As MSXML2.IXMLDOMElement
        alohaMenu = buildRootElement()
        gloAlohaMenu.appendChild(alohaMenu)
        Dim menuList As MSXML2.IXMLDOMElement
        Dim catList As MSXML2.IXMLDOMElement
        Dim SubMenuFilterSet As Boolean

        ' Selects submenus by the submenu filter. SubMenuFilterSet later turns on item filtering.
        If Len(gloSubMenuFilter) > 0 Then
            gloSubMenusElem = buildItemListFromSubMenus(gloSubMenuFilter)
            If IsReference(gloSubMenusElem) = True Then
                alohaMenu.appendChild(gloSubMenusElem)
            End If
            SubMenuFilterSet = True
        End If
        step1 = 7
        calledAsSubMenu = False
        ' Menu filter: MENUS is built first, which fills gloSubMenuList, and then the submenus
        ' those menus use. If the submenu filter was also set, this replaces gloSubMenusElem, and
        ' both SUBMENUS elements stay in the document.
        If Len(gloMenuFilter) > 0 Then
            menuList = buildMenuList()
            If IsReference(menuList) = True Then
                alohaMenu.appendChild(menuList)
                gloSubMenusElem = buildItemListFromSubMenus("")
                If IsReference(gloSubMenusElem) = True Then
                    alohaMenu.appendChild(gloSubMenusElem)
                End If
                calledAsSubMenu = True
            End If
        End If
        step1 = 8
        ' In submenu mode with no category filter, nothing passes inCatFilter, so no items are
        ' added here. hasCategories still makes the synthetic menu fill from gloSubMenusElem.
        If Len(gloCatFilter) > 0 Or gloAsSubMenu = True Then
            Call createItemListFilteredByCategory()
            hasCategories = True
        End If
        step1 = 9
        If hasCategories = True Then
            catList = buildCategorizedMenuList(gloAsSubMenu, createdMenuCategories)
            If createdMenuCategories = True Then
                alohaMenu.appendChild(catList)
            End If
        End If
        step1 = 10

        ' Index 6 is the first node after the six root comments. If the root has no such child,
        ' the DOM appends MENUS at the end.
        If gloAsSubMenu = True Then
            menuList = gloAlohaMenu.createElement("MENUS")
            menuList.appendChild(gloMenuElem)
            alohaMenu.insertBefore(menuList, alohaMenu.childNodes.item(6))
        End If
        step1 = 11
        ' The flag is on for this pass so that items used as modifiers are marked referenced
        ' before buildMenuItemList filters on that set. The group list that goes into the document
        ' is built again below with the flag off.
        gloAddReferencedModItems = True
        Dim modList As MSXML2.IXMLDOMElement = buildModiferGroupList()
        gloAddReferencedModItems = False
        step1 = 12
        ' Item filtering is requested when categories, menus or the submenu filter selected
        ' anything.
        alohaMenu.appendChild(buildMenuItemList(((hasCategories) Or (calledAsSubMenu) Or (SubMenuFilterSet))))
        step1 = 13
        alohaMenu.appendChild(buildModiferGroupList)
        step1 = 14
        alohaMenu.appendChild(priceLvlElem)
        step1 = 15
        alohaMenu.appendChild(buildTaxes)
        step1 = 16
        alohaMenu.appendChild(buildOrderModes)
        step1 = 17
        alohaMenu.appendChild(buildTenders)
        step1 = 18
        ' Default file name is STOREMENU_ plus the DOB text with spaces removed. gloXMLOutputPath
        ' is concatenated as is, so it must end with a path separator, and a non-empty full path
        ' overrides the whole name.
        Dim thisDateStr As String = Replace(gloDOBStr, " ", "")
        If Len(gloXMLFullOutputPath) > 0 Then
            gloOutputFileName = gloXMLFullOutputPath
        Else
            gloOutputFileName = gloXMLOutputPath & "STOREMENU_" & thisDateStr & ".xml"
        End If
        step1 = 19
        ' A save failure gets its own fatal log message, separate from the build-stage errors.
        On Error GoTo L1
        gloAlohaMenu.save(gloOutputFileName)
        Exit Sub
L0:
        Call WriteEvent("buildmenu: STEP:" & step1 & "; " & Err.Description, LogTypes.EVENTLOG_ERROR)
        Exit Sub
L1:
        Call WriteEvent("FATAL ERROR: STORE MENU EXTRACTOR SAVE:" & Err.Description, LogTypes.EVENTLOG_ERROR)
    End Sub
End Module
