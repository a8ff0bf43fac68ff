' Menu items, their modifier groups and modifiers are read from XML elements into objects and
' written back out as XML elements. The two collection classes find their elements by tag name at
' any depth. They build one object per element and store it in a VB Collection keyed by its ID
' text. Each object's get...Elem method then rebuilds an element inside a given XmlDocument. A
' menu item refers to modifier groups only by ID, while cModifierGroups writes the full groups
' with their modifiers. Loading swallows errors per element, so bad input yields partial
' collections instead of exceptions.
Imports System.Xml

''' <summary>
''' One menu item with five price slots, of which only slot 0 is read from or written to XML, plus
''' modifier groups keyed by group ID text.
''' </summary>
Public Class cMenuItem
    Dim m_MenuItemID As Long
    Public ReadOnly Property IDDesc() As String
        Get
            ' For ID 42 and short description Burger this yields "#42 Burger".
            Return "#" & m_MenuItemID.ToString & " " & ShortDesc
        End Get
    End Property
    Public Property MenuItemID() As Long
        Get
            Return m_MenuItemID
        End Get
        Set(ByVal Value As Long)
            m_MenuItemID = Value
        End Set
    End Property
    Dim m_ShortDesc As String
    Public Property ShortDesc() As String
        Get
            Return m_ShortDesc
        End Get
        Set(ByVal Value As String)
            m_ShortDesc = Value
        End Set
    End Property
    Dim m_LongDesc As String
    Public Property LongDesc() As String
        Get
            Return m_LongDesc
        End Get
        Set(ByVal Value As String)
            m_LongDesc = Value
        End Set
    End Property
    ''' <summary>
    ''' Upper bound 4 gives valid indexes 0 through 4; any other index throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Dim m_Price(4) As Double
    ''' <summary>
    ''' With no As clause the property is typed Object, and assigned values are converted to Double
    ''' as they are stored in the array.
    ''' </summary>
    Public Property Price(ByVal index As Integer)
        Get
            Price = m_Price(index)
        End Get
        Set(ByVal Value)
            m_Price(index) = Value
        End Set
    End Property
    ''' <summary>
    ''' Created empty with each instance so the constructor can add to it directly; the setter
    ''' replaces the whole collection.
    ''' </summary>
    Dim m_MenuItemModifiers As New Collection
    Public Property MenuItemModifiers() As Collection
        Get
            MenuItemModifiers = m_MenuItemModifiers
        End Get
        Set(ByVal Value As Collection)
            m_MenuItemModifiers = Value
        End Set
    End Property
    ''' <summary>
    ''' Reads a MENUITEM element as the menu extractor writes it; PRICE fills the first price and
    ''' each MENUITEMMODGRP becomes a modifier group keyed by its MODGRPID.
    ''' </summary>
    Public Sub New(ByVal menuItemElem As XmlElement)
        ' A missing ITEMID comes back as an empty string, and converting that to Long throws out
        ' of the constructor; the loop in cMenuItems then skips the item.
        MenuItemID = menuItemElem.GetAttribute("ITEMID")
        ShortDesc = menuItemElem.GetAttribute("SHORTDESC")
        LongDesc = menuItemElem.GetAttribute("LONGDESC")
        ' A missing or non-numeric PRICE makes CDbl throw, leaving the first price at 0;
        ' PRICE="3.50" gives 3.5, parsed with the current culture.
        Try
            Price(0) = CDbl(menuItemElem.GetAttribute("PRICE"))
        Catch ex As Exception
            Price(0) = 0
        End Try
        Try
            ' Matches MENUITEMMODGRP elements at any depth under this item, not only direct
            ' children.
            Dim ModGroupsList As XmlNodeList = menuItemElem.GetElementsByTagName("MENUITEMMODGRP")
            Dim currModGroup As XmlElement
            Dim currItem As cModifierGroup
            For Each currModGroup In ModGroupsList
                Try
                    ' Built from the MENUITEMMODGRP element itself, so only attributes present
                    ' there are filled; a missing MODGRPID throws and that group is skipped.
                    currItem = New cModifierGroup(currModGroup)
                    MenuItemModifiers.Add(currItem, currItem.ID.ToString)
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
    End Sub
    Public Function getMenuItemElem(ByVal currDoc As XmlDocument) As XmlElement
        Dim itemElem As XmlElement = currDoc.CreateElement("MENUITEM")
        itemElem.SetAttribute("ITEMID", MenuItemID.ToString)
        itemElem.SetAttribute("SHORTDESC", ShortDesc)
        itemElem.SetAttribute("LONGDESC", LongDesc)
        ' A price of 0 or below is omitted, and reading the output back then gives 0 again through
        ' the CDbl fallback.
        If Price(0) > 0 Then
            itemElem.SetAttribute("PRICE", Price(0).ToString)
        End If
        ' The MENUITEMMODIFIERS wrapper is appended even when the item has no groups.
        Dim modsElem As XmlElement = currDoc.CreateElement("MENUITEMMODIFIERS")
        Dim currModGroup As cModifierGroup
        ' Only each group's ID is emitted; its description, limits and modifiers are not part of
        ' the item's XML.
        For Each currModGroup In MenuItemModifiers
            Dim modGrpElem As XmlElement = currDoc.CreateElement("MENUITEMMODGRP")
            modGrpElem.SetAttribute("MODGRPID", currModGroup.ID.ToString)
            modsElem.AppendChild(modGrpElem)
        Next
        itemElem.AppendChild(modsElem)
        Return itemElem
    End Function
End Class
''' <summary>
''' Holds every menu item found under one element, keyed by item ID text, and writes them back under
''' a MENUITEMS element.
''' </summary>
Public Class cMenuItems
    Dim m_MenuItems As New Collection
    Public Property MenuItems() As Collection
        Get
            MenuItems = m_MenuItems
        End Get
        Set(ByVal Value As Collection)
            m_MenuItems = Value
        End Set
    End Property
    Public Sub New(ByVal MenuItemsElem As XmlElement)
        Dim currItem As cMenuItem
        ' If MenuItemsElem is Nothing the first call throws and this handler leaves MenuItems
        ' empty.
        Try
            Dim MenuItemsList As XmlNodeList = MenuItemsElem.GetElementsByTagName("MENUITEM")
            If MenuItemsList.Count > 0 Then
                Dim currMenuItem As XmlElement
                For Each currMenuItem In MenuItemsList
                    Try
                        currItem = New cMenuItem(currMenuItem)
                        ' Keyed by the ID text, so a repeated ID throws; that item is skipped and
                        ' loading goes on with the next.
                        MenuItems.Add(currItem, currItem.MenuItemID.ToString)
                    Catch ex As Exception
                    End Try
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub
    Public Function getMenuItemsElem(ByVal currDoc As XmlDocument, Optional ByVal onlyWithModifierGroups As Boolean = True) As XmlElement
        Dim currMenuItemsElem As XmlElement = currDoc.CreateElement("MENUITEMS")
        Dim currMenuItem As cMenuItem
        ' Items are visited in insertion order, which is the document order they were read in.
        For Each currMenuItem In MenuItems
            ' Unless the caller passes False, items with no modifiers are left out of the output.
            If Not onlyWithModifierGroups OrElse currMenuItem.MenuItemModifiers.Count > 0 Then
                currMenuItemsElem.AppendChild(currMenuItem.getMenuItemElem(currDoc))
            End If
        Next
        Return currMenuItemsElem
    End Function
  
End Class

''' <summary>
''' A single choice in a modifier group; AltItemID starts equal to ItemID and is written only when
''' asked for.
''' </summary>
Public Class cModifier
    Dim m_ItemID As Integer
    Public Property ItemID() As Integer
        Get
            Return m_ItemID
        End Get
        Set(ByVal Value As Integer)
            m_ItemID = Value
        End Set
    End Property
    Dim M_AltItemID As Integer
    Public Property AltItemID() As Integer
        Get
            Return M_AltItemID
        End Get
        Set(ByVal Value As Integer)
            M_AltItemID = Value
        End Set
    End Property
    Dim m_Price As Double
    Public Property Price() As Double
        Get
            Return m_Price
        End Get
        Set(ByVal Value As Double)
            m_Price = Value
        End Set
    End Property
    Public Sub New(ByVal ModifierElem As XmlElement)
        ' A missing or non-numeric ITEMID throws out of the constructor, and the group's loop
        ' catches it to skip this modifier.
        ItemID = ModifierElem.GetAttribute("ITEMID")
        ' With withAltItemID set, output repeats ItemID here unless a caller assigns a different
        ' value.
        AltItemID = ItemID
        Try
            ' An implicit string-to-Double conversion; an empty or non-numeric PRICE throws and
            ' the price falls back to 0.
            Price = ModifierElem.GetAttribute("PRICE")
        Catch ex As Exception
            Price = 0
        End Try
    End Sub
    ''' <summary>
    ''' Leaves ItemID, AltItemID and Price at 0 for callers that fill the properties themselves.
    ''' </summary>
    Public Sub New()
    End Sub
    Public Function getModifierElem(ByVal currDoc As XmlDocument, Optional ByVal withAltItemID As Boolean = False) As XmlElement
        Dim modElem As XmlElement = currDoc.CreateElement("MODIFIER")
        modElem.SetAttribute("ITEMID", ItemID.ToString)
        If withAltItemID Then
            modElem.SetAttribute("ALTITEMID", AltItemID.ToString)
        End If
        If Price > 0 Then
            modElem.SetAttribute("PRICE", Price.ToString)
        End If
        ' WEIGHTING is always the constant 1; no property backs it.
        modElem.SetAttribute("WEIGHTING", "1")
        Return modElem
    End Function
End Class
''' <summary>
''' A modifier group with minimum, maximum and free choice counts and its modifiers keyed by item ID
''' text.
''' </summary>
Public Class cModifierGroup
    Dim m_ID As Integer
    Public Property ID() As Integer
        Get
            Return m_ID
        End Get
        Set(ByVal Value As Integer)
            m_ID = Value
        End Set
    End Property
    Dim m_Desc As String
    Public Property Desc() As String
        Get
            Return m_Desc
        End Get
        Set(ByVal Value As String)
            m_Desc = Value
        End Set
    End Property
    Public ReadOnly Property IDDesc() As String
        Get
            Return "#" & m_ID.ToString & " " & m_Desc
        End Get
    End Property
    Dim m_MinChoices As Integer
    Public Property MinChoices() As Integer
        Get
            Return m_MinChoices
        End Get
        Set(ByVal Value As Integer)
            m_MinChoices = Value
        End Set
    End Property
    Dim m_MaxChoices As Integer
    Public Property MaxChoices() As Integer
        Get
            Return m_MaxChoices
        End Get
        Set(ByVal Value As Integer)
            m_MaxChoices = Value
        End Set
    End Property
    Dim m_FreeChoices As Integer
    Public Property FreeChoices() As Integer
        Get
            Return m_FreeChoices
        End Get
        Set(ByVal Value As Integer)
            m_FreeChoices = Value
        End Set
    End Property
    Dim m_Modifiers As New Collection
    Public Property Modifiers() As Collection
        Get
            Modifiers = m_Modifiers
        End Get
        Set(ByVal Value As Collection)
            m_Modifiers = Value
        End Set
    End Property
    Public Sub New(ByVal ModifierElem As XmlElement)
        ' A missing MODGRPID converts from an empty string and throws, so callers skip the whole
        ' group.
        ID = ModifierElem.GetAttribute("MODGRPID")
        ' Only LONGDESC is read, yet output writes Desc to both SHORTDESC and LONGDESC, so a
        ' differing SHORTDESC is lost on a round trip.
        Desc = ModifierElem.GetAttribute("LONGDESC")
        ' MINIMUM, MAXIMUM and FREE fall back to 0 independently; MINIMUM="1" with no MAXIMUM
        ' gives 1 and 0.
        Try
            MinChoices = ModifierElem.GetAttribute("MINIMUM")
        Catch ex As Exception
            MinChoices = 0
        End Try
        Try
            MaxChoices = ModifierElem.GetAttribute("MAXIMUM")
        Catch ex As Exception
            MaxChoices = 0
        End Try
        Try
            FreeChoices = ModifierElem.GetAttribute("FREE")
        Catch ex As Exception
            FreeChoices = 0
        End Try
        Try
            ' Matches MODIFIER elements at any depth under the group element.
            Dim ModifiersList As XmlNodeList = ModifierElem.GetElementsByTagName("MODIFIER")
            If ModifiersList.Count > 0 Then
                Dim currModifier As XmlElement
                Dim currItem As cModifier
                For Each currModifier In ModifiersList
                    Try
                        currItem = New cModifier(currModifier)
                        ' A duplicate or non-numeric ITEMID throws; that modifier is skipped and
                        ' the rest are read.
                        Modifiers.Add(currItem, currItem.ItemID.ToString)
                    Catch ex As Exception
                    End Try
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Writes the full group, its attributes plus a MODIFIERS list, and passes withAltItemID down
    ''' to every modifier.
    ''' </summary>
    Public Function getModifierGroupElem(ByVal currDoc As XmlDocument, Optional ByVal withAltItemID As Boolean = False) As XmlElement
        Dim modgrpElem As XmlElement = currDoc.CreateElement("MODIFIERGROUP")
        modgrpElem.SetAttribute("MODGRPID", ID.ToString)
        modgrpElem.SetAttribute("SHORTDESC", Desc)
        modgrpElem.SetAttribute("LONGDESC", Desc)
        modgrpElem.SetAttribute("MINIMUM", MinChoices.ToString)
        modgrpElem.SetAttribute("MAXIMUM", MaxChoices.ToString)
        modgrpElem.SetAttribute("FREE", FreeChoices.ToString)
        ' If any modifier throws while being written, MODIFIERS is never appended and the group
        ' comes back without its modifier list.
        Try
            Dim modsElem As XmlElement = currDoc.CreateElement("MODIFIERS")
            Dim currModifier As cModifier
            For Each currModifier In Modifiers
                modsElem.AppendChild(currModifier.getModifierElem(currDoc, withAltItemID))
            Next
            modgrpElem.AppendChild(modsElem)
        Catch ex As Exception
        End Try
        Return modgrpElem
    End Function

End Class
''' <summary>
''' Holds every modifier group found under one element, keyed by group ID text, and writes them back
''' under MODIFIERGROUPS.
''' </summary>
Public Class cModifierGroups
    Dim m_ModifierGroups As New Collection
    Public Property ModifierGroups() As Collection
        Get
            ModifierGroups = m_ModifierGroups
        End Get
        Set(ByVal Value As Collection)
            m_ModifierGroups = Value
        End Set
    End Property
    Public Sub New(ByVal ModifierGroupsElem As XmlElement)
        Try
            Dim ModifierGroupsList As XmlNodeList = ModifierGroupsElem.GetElementsByTagName("MODIFIERGROUP")
            If ModifierGroupsList.Count > 0 Then
                Dim currModifierGroup As XmlElement
                Dim currItem As cModifierGroup
                For Each currModifierGroup In ModifierGroupsList
                    Try
                        currItem = New cModifierGroup(currModifierGroup)
                        ' A group whose constructor throws, or whose ID repeats, is skipped; later
                        ' groups are still read.
                        ModifierGroups.Add(currItem, currItem.ID.ToString)
                    Catch ex As Exception
                    End Try
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub
    Public Function getModifierGroupsElem(ByVal currDoc As XmlDocument) As XmlElement
        Dim currModifierGroupsElem As XmlElement = currDoc.CreateElement("MODIFIERGROUPS")
        Dim currModifierGroup As cModifierGroup
        For Each currModifierGroup In ModifierGroups
            ' Called with the default withAltItemID, so ALTITEMID never appears in this output.
            currModifierGroupsElem.AppendChild(currModifierGroup.getModifierGroupElem(currDoc))
        Next
        Return currModifierGroupsElem
    End Function
End Class
