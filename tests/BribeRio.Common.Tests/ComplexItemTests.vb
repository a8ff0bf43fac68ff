Imports System.Xml
Imports BribeRio.Common
Imports Xunit

Public Class ComplexItemTests

    ''' <summary>
    ''' Parses a snippet and returns its root element; the element's OwnerDocument keeps the parsed
    ''' document alive.
    ''' </summary>
    Private Shared Function LoadElem(ByVal text As String) As XmlElement
        Dim doc As New XmlDocument
        doc.LoadXml(text)
        Return doc.DocumentElement
    End Function

    <Fact>
    Public Sub MenuItemsRoundTripWithTheirModifierGroups()
        ' Item 1001 has a price and two modifier groups. Item 1002 has no price and an empty
        ' MENUITEMMODIFIERS.
        Dim items As New cMenuItems(LoadElem(
            "<MENUITEMS COUNT=""2"">" &
            "<MENUITEM ITEMID=""1001"" SHORTDESC=""Burger"" LONGDESC=""Cheese Burger"" PRICE=""5.5"">" &
            "<MENUITEMMODIFIERS><MENUITEMMODGRP MODGRPID=""10""/><MENUITEMMODGRP MODGRPID=""11""/></MENUITEMMODIFIERS></MENUITEM>" &
            "<MENUITEM ITEMID=""1002"" SHORTDESC=""Soda"" LONGDESC=""Fountain Soda""><MENUITEMMODIFIERS/></MENUITEM>" &
            "</MENUITEMS>"))
        Assert.Equal(2, items.MenuItems.Count)
        ' Items are keyed by their ITEMID string. IDDesc in this example is "#", the ID, a space
        ' and SHORTDESC.
        Dim burger As cMenuItem = items.MenuItems("1001")
        Assert.Equal("#1001 Burger", burger.IDDesc)
        ' Price is indexed; index 0 holds the PRICE attribute's 5.5.
        Assert.Equal(5.5, CDbl(burger.Price(0)))

        Dim outDoc As New XmlDocument
        ' Called without the second argument, getMenuItemsElem writes only the items that have
        ' modifier groups.
        Dim written As XmlElement = items.getMenuItemsElem(outDoc)
        ' The soda has no modifier groups and is left out.
        Assert.Equal(1, written.ChildNodes.Count)
        Dim item As XmlElement = written.FirstChild
        Assert.Equal("1001", item.GetAttribute("ITEMID"))
        Assert.Equal("Burger", item.GetAttribute("SHORTDESC"))
        Assert.Equal("Cheese Burger", item.GetAttribute("LONGDESC"))
        Assert.Equal(5.5, CDbl(item.GetAttribute("PRICE")))
        Assert.Equal(2, item.GetElementsByTagName("MENUITEMMODGRP").Count)
        Assert.Equal("11", CType(item.GetElementsByTagName("MENUITEMMODGRP")(1), XmlElement).GetAttribute("MODGRPID"))

        ' Reading the written element again gives burger 1001 back with both of its groups, so the
        ' groups survive a write and a read.
        Dim again As New cMenuItems(written)
        Assert.Equal(2, CType(again.MenuItems("1001"), cMenuItem).MenuItemModifiers.Count)

        ' Passing False for the only-with-modifiers option writes the soda too.
        Dim all As XmlElement = items.getMenuItemsElem(New XmlDocument, False)
        Assert.Equal(2, all.ChildNodes.Count)
        Assert.Equal("1002", CType(all.ChildNodes(1), XmlElement).GetAttribute("ITEMID"))
    End Sub

    <Fact>
    Public Sub ModifierGroupsRoundTrip()
        ' Group 10 has no FREE attribute, and modifier 2002 has no PRICE.
        Dim groups As New cModifierGroups(LoadElem(
            "<MODIFIERGROUPS COUNT=""1""><MODIFIERGROUP MODGRPID=""10"" SHORTDESC=""Sides"" LONGDESC=""Side Choices"" MINIMUM=""1"" MAXIMUM=""2"">" &
            "<MODIFIERS><MODIFIER ITEMID=""2001"" PRICE=""1.25""/><MODIFIER ITEMID=""2002""/></MODIFIERS></MODIFIERGROUP></MODIFIERGROUPS>"))
        Dim written As XmlElement = groups.getModifierGroupsElem(New XmlDocument)
        Dim group As XmlElement = written.FirstChild
        Assert.Equal("10", group.GetAttribute("MODGRPID"))
        ' The written SHORTDESC carries the LONGDESC that was read, "Side Choices", not "Sides".
        ' FREE is written as 0 even though the input had none.
        Assert.Equal("Side Choices", group.GetAttribute("SHORTDESC"))
        Assert.Equal("1", group.GetAttribute("MINIMUM"))
        Assert.Equal("2", group.GetAttribute("MAXIMUM"))
        Assert.Equal("0", group.GetAttribute("FREE"))
        Dim mods As XmlNodeList = group.GetElementsByTagName("MODIFIER")
        Assert.Equal(2, mods.Count)
        Assert.Equal(1.25, CDbl(CType(mods(0), XmlElement).GetAttribute("PRICE")))
        ' A zero price is not written.
        Assert.False(CType(mods(1), XmlElement).HasAttribute("PRICE"))

        ' With the alt-ID option, a changed alternate item ID is written as ALTITEMID.
        Dim sides As cModifierGroup = groups.ModifierGroups("10")
        ' Only 2001 gets an alternate ID. 2002 is left alone, yet it is still written with
        ' ALTITEMID 2002, its own ITEMID.
        CType(sides.Modifiers("2001"), cModifier).AltItemID = 2101
        Dim altMods As XmlNodeList = sides.getModifierGroupElem(New XmlDocument, True).GetElementsByTagName("MODIFIER")
        Assert.Equal("2001", CType(altMods(0), XmlElement).GetAttribute("ITEMID"))
        Assert.Equal("2101", CType(altMods(0), XmlElement).GetAttribute("ALTITEMID"))
        Assert.Equal("2002", CType(altMods(1), XmlElement).GetAttribute("ALTITEMID"))
    End Sub

End Class
