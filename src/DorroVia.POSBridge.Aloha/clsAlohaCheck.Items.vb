Imports System.Xml
Imports BribeRio.Common.Win32Declares

Partial Class clsAlohaCheck

    ''' <summary>
    ''' Enters every ADDITEM on the current check, one POS entry per unit of QTY: BeginItem, its
    ''' MODITEM list through processItemMods (MODCODE 5, a message, goes through
    ''' processModAsKitchenMsg instead), EndItem, then its KITCHENMSG list. An item the POS refuses,
    ''' a modifier it does not allow and unmet modifier requirements are item errors with a slip;
    ''' the other items are still entered and the result is False. Each entered item is kept in
    ''' gloItems and EntryIDs, copied under xeltCustomChitItemRequests (when given) and, for a
    ''' price-only check, written under ITEMREQUESTS with the price the POS gave it.
    ''' </summary>
    Public Function processAddItems(ByVal itemList As XmlNodeList, ByVal xeltCustomChitItemRequests As XmlElement) As Boolean
        Dim xeltItem, xeltChitItem, xeltCurrChit, xeltPriced As XmlElement
        Dim ModList, MsgModList, MsgList As XmlNodeList
        Dim currItemObj As clsItem
        Dim alohaItemIDStr, qtyStr, priceStr, itemName, itemDesc As String
        Dim alohaItemID, itemQty, entryID, finalModItemId, entered, entryCtr As Integer
        Dim alohaPrice, subTotalBefore, subTotalAfter, checkTax As Double
        Dim itemOK, noEntryError As Boolean

        processAddItems = True
        entryCtr = 0
        For itemCtr As Integer = 0 To itemList.Count - 1
            xeltItem = itemList.ItemOf(itemCtr)
            alohaItemIDStr = Trim(xeltItem.GetAttribute("ITEMID"))
            qtyStr = Trim(xeltItem.GetAttribute("QTY"))
            priceStr = Trim(xeltItem.GetAttribute("PRICE"))
            itemName = Trim(xeltItem.GetAttribute("ITEMNAME"))
            Try
                ' An empty QTY means one; an empty PRICE leaves the price to the POS, as for
                ' modifiers.
                alohaItemID = CInt(alohaItemIDStr)
                itemQty = If(Len(qtyStr) > 0, CInt(qtyStr), 1)
                alohaPrice = If(Len(priceStr) > 0, CDbl(priceStr), -999999999)
            Catch exc As Exception
                ItemErrors = ItemErrors + 1
                currRawErrNum = Err.Number
                reportErr(8, "clsAlohaCheck.processAddItems() - ITEMID/QTY/PRICE:" & Err.Description & "#" & Hex(currRawErrNum) & "; VALUE:'" & alohaItemIDStr & "/" & qtyStr & "/" & priceStr & "'")
                processAddItems = False
                Continue For
            End Try

            itemDesc = LookupItemDescription(alohaItemID)
            ModList = xeltItem.SelectNodes("MODITEM[not(normalize-space(@MODCODE)='5')]")
            MsgModList = xeltItem.SelectNodes("MODITEM[normalize-space(@MODCODE)='5']")
            MsgList = xeltItem.SelectNodes("KITCHENMSG")
            currItemObj = New clsItem
            currItemObj.ItemID = alohaItemID
            currItemObj.Desc = itemDesc
            currItemObj.Price = computePriceForItem(xeltItem)
            ' The copy also carries the messages into currItemObj, so it is made without a chit too.
            xeltChitItem = If(xeltCustomChitItemRequests Is Nothing, gloPOSResponse, xeltCustomChitItemRequests.OwnerDocument).CreateElement("ADDITEM")
            xeltChitItem.SetAttribute("FOR", xeltItem.GetAttribute("FOR"))
            xeltChitItem.SetAttribute("CHITTEXT", itemDesc)
            If gloInterfaceCredentials.PriceOnly Then
                gloAlohaCmd.GetCheckTotal(intCheckID, subTotalBefore, checkTax)
            End If

            entered = 0
            For unitCtr As Integer = 1 To itemQty
                ' Only the first unit fills the chit copy and the delivery-ticket item.
                xeltCurrChit = If(unitCtr = 1, xeltChitItem, Nothing)
                currRawErrNum = 0
                startGatheringKitchenMsgs()
                Try
                    entryID = gloAlohaCmd.BeginItem(gloInterfaceCredentials.COMTermID, intCheckID, alohaItemID, itemName, alohaPrice)
                Catch exc As Exception
                    currRawErrNum = Err.Number
                    ItemErrors = ItemErrors + 1
                    processAddItems = False
                    reportErr(8, "BEGIN ITEM:" & getAlohaErrNumAndText(currRawErrNum) & ". ITEM " & alohaItemID & " [" & itemDesc & "]", alohaItemID, itemDesc, itemQty)
                    Select Case getAlohaErrorNum(currRawErrNum)
                        Case 33, 38
                            PrintUnavailableItemMsg(alohaItemID, If(Len(itemName) > 0, itemName, itemDesc), itemQty)
                    End Select
                    Exit For
                End Try
                If entryCtr < 1000 Then EntryIDs(entryCtr) = entryID
                entryCtr = entryCtr + 1
                If unitCtr = 1 Then currItemObj.EntryID = entryID

                noEntryError = False
                itemOK = processItemMods(alohaItemID, itemDesc, entryID, ModList, xeltCurrChit, finalModItemId, False, noEntryError, currItemObj, unitCtr = 1)
                If noEntryError Then
                    ' Error 34: the POS had no entry yet for the modifier's parent. The modifiers
                    ' are tried once more; the item error counted for the first try is taken back.
                    Sleep(500)
                    ItemErrors = ItemErrors - 1
                    noEntryError = False
                    itemOK = processItemMods(alohaItemID, itemDesc, entryID, ModList, xeltCurrChit, finalModItemId, True, noEntryError, currItemObj, unitCtr = 1)
                    If noEntryError Then
                        reportErr(8, "MOD ITEM:" & getAlohaErrNumAndText(currRawErrNum) & ". PARENT ITEM " & alohaItemID & " [" & itemDesc & "]", alohaItemID, itemDesc, itemQty)
                    End If
                End If
                If Not itemOK AndAlso getAlohaErrorNum(currRawErrNum) = 40 Then PrintModNotAllowedMsg(itemDesc, ModList)
                processKitchenMsgs(entryID, MsgList, xeltCurrChit)

                Try
                    gloAlohaCmd.EndItem(gloInterfaceCredentials.COMTermID)
                    ' The slips tell the kitchen the item was not added, so an item whose
                    ' modifiers failed is voided.
                    If Not itemOK Then gloAlohaCmd.VoidItem(gloInterfaceCredentials.COMTermID, intCheckID, entryID, gloInterfaceCredentials.VoidReasonID)
                Catch exc As Exception
                    currRawErrNum = Err.Number
                    ItemErrors = ItemErrors + 1
                    itemOK = False
                    reportErr(8, "END ITEM:" & getAlohaErrNumAndText(currRawErrNum) & ". ITEM " & alohaItemID & " [" & itemDesc & "]", alohaItemID, itemDesc, itemQty)
                    If getAlohaErrorNum(currRawErrNum) = 41 Then PrintModRequirementFailMsg(itemDesc, ModList)
                End Try
                If Not itemOK Then
                    processAddItems = False
                    Exit For
                End If

                ' Messages go on only once the item is ended on the POS.
                For Each xeltMsgMod As XmlElement In MsgModList
                    If Not processModAsKitchenMsg(xeltMsgMod, intCheckID, entryID) Then
                        ItemErrors = ItemErrors + 1
                        processAddItems = False
                    End If
                Next
                If Not commitGatheredKitchenMsgs(currItemObj, unitCtr = 1) Then processAddItems = False
                entered = entered + 1
            Next

            If entered > 0 Then
                currItemObj.Qty = entered
                gloItems.Add(currItemObj)
                If Not xeltCustomChitItemRequests Is Nothing Then
                    xeltChitItem.SetAttribute("QTY", entered.ToString)
                    xeltCustomChitItemRequests.AppendChild(xeltChitItem)
                End If
                If gloInterfaceCredentials.PriceOnly Then
                    ' The POS price of one unit, modifiers included, is what the item added to
                    ' the check subtotal.
                    gloAlohaCmd.GetCheckTotal(intCheckID, subTotalAfter, checkTax)
                    xeltPriced = pricingResponseElement.OwnerDocument.CreateElement("ADDITEM")
                    xeltPriced.SetAttribute("ITEMID", alohaItemID.ToString)
                    xeltPriced.SetAttribute("QTY", entered.ToString)
                    xeltPriced.SetAttribute("PRICE", String.Format("{0:0.00}", (subTotalAfter - subTotalBefore) / entered))
                    pricingResponseElement.AppendChild(xeltPriced)
                End If
            End If
        Next

    End Function

End Class
