''' <summary>
''' Turns one menu item row into XML. Init1 copies the row's columns from an ADODB recordset into
''' the properties, and it gathers the nonzero MOD1..MOD10 modifier group IDs into a compact list.
''' getMenuItemElem then builds a MENUITEM element from that state. It writes the PRICE attribute in
''' several steps, and each later step can overwrite an earlier one, under the global flags
''' gloBOHNAME, gloOverRideItemPriceWithSubMenuPrice, gloUsePriceLevelsAsItemPrice and
''' gloUseCorpPriceChanges. Call Init1 first, and assign SubMenuPrice separately, before building
''' the element.
''' </summary>
Friend Class clsMenuItem
    'represents a menu Item in the menu database

    ' Ahhhh -- I Hate Vb 'properties'.  Seriously -- why couldn't Microsoft just 
    ' let you declare a public variable?!?!?!
    Private m_ItemID As Integer
    Private m_Price As Double
    Private m_PriceLevelID As Integer
    Private m_shortDesc As String
    Private m_longDesc As String
    Private m_otherDesc As String
    Private m_priceLvl As Short
    Private m_taxID As Short
    Private m_taxID2 As Short
    Private m_flexTaxID As Short
    Private m_flexTaxID2 As Short
    Private m_vendorTaxID As Short
    Private m_surchargeID As Short
    ''' <summary>
    ''' Has eleven slots, 0 to 10. Init1 fills them contiguously from slot 1, slot 0 is never
    ''' written, and unfilled slots stay 0.
    ''' </summary>
    Private m_modList(10) As Integer
    Private m_hasModifiers As Boolean
    ''' <summary>
    ''' Init1 never sets this value, so the submenu override in getMenuItemElem only applies if the
    ''' caller assigns it beforehand.
    ''' </summary>
    Private m_SubMenuPrice As Double

    Public Sub New()
    End Sub

#Region "Properties"
    Property ItemID() As Integer
        Get
            Return (m_ItemID)
        End Get
        Set(ByVal Value As Integer)
            m_ItemID = Value
        End Set
    End Property

    Property PriceLevelID() As Integer
        Get
            Return (m_PriceLevelID)
        End Get
        Set(ByVal Value As Integer)
            m_PriceLevelID = Value
        End Set
    End Property

    Property Price() As Double
        Get
            Return (m_Price)
        End Get
        Set(ByVal Value As Double)
            m_Price = Value
        End Set
    End Property

    Property SubMenuPrice() As Double
        Get
            Return (m_SubMenuPrice)
        End Get
        Set(ByVal Value As Double)
            m_SubMenuPrice = Value
        End Set
    End Property


    Property shortDesc() As String
        Get
            Return (m_shortDesc)
        End Get
        Set(ByVal Value As String)
            m_shortDesc = Value
        End Set
    End Property

    Property longDesc() As String
        Get
            Return (m_longDesc)
        End Get
        Set(ByVal Value As String)
            m_longDesc = Value
        End Set
    End Property

    Property otherDesc() As String
        Get
            Return (m_otherDesc)
        End Get
        Set(ByVal Value As String)
            m_otherDesc = Value
        End Set
    End Property

    Property taxID() As Short
        Get
            Return (m_taxID)
        End Get
        Set(ByVal Value As Short)
            m_taxID = Value
        End Set
    End Property

    Property taxID2() As Short
        Get
            Return (m_taxID2)
        End Get
        Set(ByVal Value As Short)
            m_taxID2 = Value
        End Set
    End Property

    Property flexTaxID() As Short
        Get
            Return (m_flexTaxID)
        End Get
        Set(ByVal Value As Short)
            m_flexTaxID = Value
        End Set
    End Property

    Property flexTaxID2() As Short
        Get
            Return (m_flexTaxID2)
        End Get
        Set(ByVal Value As Short)
            m_flexTaxID2 = Value
        End Set
    End Property

    Property vendorTaxID() As Short
        Get
            Return (m_vendorTaxID)
        End Get
        Set(ByVal Value As Short)
            m_vendorTaxID = Value
        End Set
    End Property

    Property surchargeID() As Short
        Get
            Return (m_surchargeID)
        End Get
        Set(ByVal Value As Short)
            m_surchargeID = Value
        End Set
    End Property

    Property HasModifiers() As Boolean
        Get
            Return (m_hasModifiers)
        End Get
        Set(ByVal Value As Boolean)
            m_hasModifiers = Value
        End Set
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' An index outside 0 to 10 raises an out-of-range error; index is passed ByRef but is not
    ''' changed.
    ''' </summary>
    Public Function GetModListItem(ByRef index As Integer) As Integer
        Return (m_modList(index))
    End Function

    ''' <summary>
    ''' Returns True when every required column was read. If a required read fails, it logs the
    ''' error and returns False, and properties assigned before the failure keep their new values.
    ''' </summary>
    Public Function Init1(ByRef rs As ADODB.Recordset) As Boolean
        Dim ctr, Mod2 As Short
        Dim modVal As Integer
        Dim sErrMsg As String

        On Error GoTo errHandler

        ItemID = rs.Fields("ID").Value
        shortDesc = Trim(rs.Fields("SHORTNAME").Value)
        longDesc = Trim(rs.Fields("LONGNAME").Value)
        If gloBOHNAME.Length > 0 Then
            ' A separate handler is used for this column so the logged message shows that the
            ' gloBOHNAME column, not a standard one, failed.
            On Error GoTo errHandlerOtherDesc
            otherDesc = Trim(rs.Fields(gloBOHNAME.Trim).Value)
            On Error GoTo errHandler
        End If
        Price = rs.Fields("PRICE").Value
        ' CShort raises an overflow for values above 32767, which sends control to errHandler even
        ' though the property is an Integer.
        PriceLevelID = CShort(rs.Fields("PRICE_ID").Value)

        taxID = rs.Fields("TAXID").Value
        taxID2 = rs.Fields("TAXID2").Value
        flexTaxID = rs.Fields("FLEXTAX").Value
        ' From here on, errors are ignored: a null or missing FLEXTAX2, VTAXID, SURCHARGE or MOD
        ' column leaves its target at its previous value, which is 0 on a new object.
        On Error Resume Next
        flexTaxID2 = rs.Fields("FLEXTAX2").Value
        vendorTaxID = rs.Fields("VTAXID").Value
        surchargeID = rs.Fields("SURCHARGE").Value
        HasModifiers = False
        ' Mod2 is the next write position in m_modList. For example, MOD1=0, MOD2=5 and MOD3=7
        ' give m_modList(1)=5 and m_modList(2)=7.
        Mod2 = 1
        'loop thru MOD1..MOD10 to get modifier groups -- ignore 0 values
        For ctr = 1 To 10 Step 1
            ' A null or missing MOD column fails the read below and counts as 0.
            modVal = 0
            modVal = rs.Fields("MOD" & CStr(ctr)).Value
            ' Zero and negative values are skipped without using a slot, so the list stays
            ' compact.
            If modVal > 0 Then
                m_modList(Mod2) = modVal
                Mod2 += 1
                HasModifiers = True
            End If
        Next ctr
        Init1 = True
        Exit Function

errHandler:
        sErrMsg = "clsMenuItem.Init1:" & Err.Description
        WriteEvent(sErrMsg, LogTypes.EVENTLOG_ERROR)
        Return (False)
errHandlerOtherDesc:
        sErrMsg = "clsMenuItem.Init1 OtherDesc: " & Err.Description
        WriteEvent(sErrMsg, LogTypes.EVENTLOG_ERROR)
        Return (False)
    End Function

    ''' <summary>
    ''' Returns the MENUITEM element, or Nothing when any step raises an error, which is logged
    ''' first, so callers must test the result.
    ''' </summary>
    Public Function getMenuItemElem() As MSXML2.IXMLDOMElement
        Dim domDoc As New MSXML2.DOMDocument30
        Dim menuItemElem As MSXML2.IXMLDOMElement
        Dim modgrps As MSXML2.IXMLDOMElement
        Dim modgrp As MSXML2.IXMLDOMElement
        Dim ctr As Integer
        Dim aPriceLvl As clsPriceLevel
        Dim priceChg As String
        Dim grpid As Integer
        Dim sErrMsg As String

        On Error GoTo errHandler


        menuItemElem = domDoc.createElement("MENUITEM")

        menuItemElem.setAttribute("ITEMID", CStr(ItemID))
        menuItemElem.setAttribute("SHORTDESC", shortDesc)
        menuItemElem.setAttribute("LONGDESC", longDesc)

        ' With And, both sides are evaluated, and VB's string = treats Nothing as an empty string,
        ' so an empty otherDesc also omits OTHERDESC.
        If ((gloBOHNAME.Length > 0) And Not (otherDesc = Nothing)) Then
            menuItemElem.setAttribute("OTHERDESC", otherDesc)
        End If

        ' PRICE is written up to four times, and the last write wins. For example, Price 4.5,
        ' SubMenuPrice 5 with the override flag set and a corporate change of 5.25 for this item
        ' produce PRICE="5.25".
        If Price > 0 Then
            menuItemElem.setAttribute("PRICE", CStr(Price))
        End If

        ' Item Price is overridden by the parent submenu price
        If (SubMenuPrice > 0) And gloOverRideItemPriceWithSubMenuPrice Then
            menuItemElem.setAttribute("PRICE", CStr(SubMenuPrice))
        End If

        If PriceLevelID > 0 Then
            If gloUsePriceLevelsAsItemPrice Then
                ' The price level collection is keyed by the ID as a string; if the lookup raises
                ' an error, errHandler logs it and the function returns Nothing.
                aPriceLvl = gloPriceLevelRecords.Item(CStr(PriceLevelID))
                menuItemElem.setAttribute("PRICE", CStr(aPriceLvl.Price))
            Else
                ' When price levels are not used as prices, the ID is emitted instead and the
                ' earlier PRICE value is left as it was.
                menuItemElem.setAttribute("PRICELEVELID", CStr(PriceLevelID))
            End If
        End If

        If gloUseCorpPriceChanges Then
            priceChg = ""
            ' A lookup failure is ignored here, leaving priceChg empty so no override happens; the
            ' key is "K" plus the item ID, e.g. K1203 for item 1203.
            On Error Resume Next
            priceChg = CStr(gloCorpPriceChanges.Item("K" & CStr(ItemID)))

            On Error GoTo errHandler
            If Len(priceChg) > 0 Then
                menuItemElem.setAttribute("PRICE", priceChg)
            End If
        End If

        ' Each tax and surcharge attribute is written only when its ID is positive, so a zero ID
        ' means the attribute is absent.
        If taxID > 0 Then
            menuItemElem.setAttribute("TAXID1", CStr(taxID))
        End If

        If taxID2 > 0 Then
            menuItemElem.setAttribute("TAXID2", CStr(taxID2))
        End If

        If flexTaxID > 0 Then
            menuItemElem.setAttribute("FLEXTAXID1", CStr(flexTaxID))
        End If

        If flexTaxID2 > 0 Then
            menuItemElem.setAttribute("FLEXTAXID2", CStr(flexTaxID2))
        End If

        If vendorTaxID > 0 Then
            menuItemElem.setAttribute("VENDORTAXID", CStr(vendorTaxID))
        End If

        If surchargeID > 0 Then
            menuItemElem.setAttribute("SURCHARGEID", CStr(surchargeID))
        End If

        If HasModifiers Then
            modgrps = domDoc.createElement("MENUITEMMODIFIERS")
            ' All ten slots are scanned; because Init1 compacts the list, every nonzero entry
            ' precedes the zeros.
            For ctr = 1 To 10 Step 1
                If GetModListItem(ctr) > 0 Then
                    modgrp = gloAlohaMenu.createElement("MENUITEMMODGRP")
                    modgrp.setAttribute("MODGRPID", CStr(GetModListItem(ctr)))
                    modgrps.appendChild(modgrp)
                    grpid = GetModListItem(ctr)
                    ' Runs once per modifier entry, so a group ID repeated across MOD columns is
                    ' passed more than once.
                    Call addToReferencedModifierGroups(grpid)
                End If
            Next
            menuItemElem.appendChild(modgrps)

        End If

        getMenuItemElem = menuItemElem

        Exit Function
errHandler:
        sErrMsg = "getMenuItemElem:" & Err.Description
        WriteEvent(sErrMsg, LogTypes.EVENTLOG_ERROR)
        Exit Function
    End Function
#End Region

End Class
