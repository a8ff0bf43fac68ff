/*
 * Holds the element and attribute names of the store menu XML as string constants. The names
 * follow one pattern: a plural container element (MENUS, TENDERS, MENUTAXES) holds single elements
 * (MENU, TENDER, MENUTAX), and each element has its own attribute constants. Several attribute
 * constants on different elements share one string value. Because they are const, their values are
 * compiled into each place that uses them.
 */
namespace DorroVia.Common.InfrastructureServices.Menus
{
	/// <summary>
	/// Being internal, these constants can be used only within this assembly.
	/// </summary>
	internal static class XmlTags
	{
		// ROOT TAG
		public const string ROOT_NODE_NAME = "STOREMENU";
		/// <summary>
		/// Attributes on the STOREMENU root element.
		/// </summary>
		public const string ROOT_NODE_ATTR_DOB = "DOB";
		public const string ROOT_NODE_ATTR_SUBSCRIBERID = "SUBSCRIBERID";
		public const string ROOT_NODE_ATTR_LOCATIONID = "LOCATIONID";
		public const string ROOT_NODE_ATTR_UNITNUMBER = "UNITNUMBER";
        public const string ROOT_NODE_ATTR_UNITNAME = "UNITNAME";
        
        // MENUS
        public const string MENUS_NODE_NAME = "MENUS";
        public const string MENU_NODE_NAME = "MENU";
        public const string MENU_NODE_ATTR_MENUID = "MENUID";
        /// <summary>
        /// Several elements share the attribute name DESC; its meaning depends on the element it
        /// sits on.
        /// </summary>
        public const string MENU_NODE_ATTR_DESC = "DESC";

        // SUBMENU
        public const string SUBMENU_NODE_NAME = "SUBMENU";
        public const string SUBMENU_NODE_ATTR_SUBMENUID = "SUBMENUID";
        /// <summary>
        /// The plural container constant sits among the single SUBMENU constants. Its value differs
        /// from SUBMENU_NODE_NAME only by the trailing S, so mixing up the two still gives a valid
        /// element name.
        /// </summary>
        public const string SUBMENUS_NODE_NAME = "SUBMENUS";
        public const string SUBMENU_NODE_ATTR_DESC = "DESC";
        
        // MENUITEMS
        public const string MENUITEMS_NODE_NAME = "MENUITEMS";
        /// <summary>
        /// SELECTEDMENUS sits on the MENUITEMS container, not on each MENUITEM.
        /// </summary>
        public const string MENUITEMS_NODE_ATTR_SELECTEDMENUS = "SELECTEDMENUS";
        /// <summary>
        /// COUNT is also used on MODIFIERGROUPS; both constants have the same value.
        /// </summary>
        public const string MENUITEMS_NODE_ATTR_COUNT = "COUNT";

        // MENUITEM
        public const string MENUITEM_NODE_NAME = "MENUITEM";
        /// <summary>
        /// Same value as MODIFIER_NODE_ATTR_ITEMID, so the ITEMID attribute name appears on both
        /// menu items and modifiers.
        /// </summary>
        public const string MENUITEM_NODE_ATTR_ITEMID = "ITEMID";
        /// <summary>
        /// SHORTDESC and LONGDESC have the same values as the MODIFIERGROUP constants with the same
        /// role.
        /// </summary>
        public const string MENUITEM_NODE_ATTR_SHORTDESC = "SHORTDESC";
        public const string MENUITEM_NODE_ATTR_LONGDESC = "LONGDESC";
        public const string MENUITEM_NODE_ATTR_PRICE = "PRICE";
        /// <summary>
        /// The value ends in 1, unlike MENUTAX_NODE_ATTR_TAXID, so the two constants are not
        /// interchangeable.
        /// </summary>
        public const string MENUITEM_NODE_ATTR_TAXID1 = "TAXID1";
        
        // MODIFIERGROUPS
        public const string MODIFIERGROUPS_NODE_NAME = "MODIFIERGROUPS";
        public const string MODIFIERGROUPS_NODE_ATTR_COUNT = "COUNT";
        
        // MODIFIERGROUP
        public const string MODIFIERGROUP_NODE_NAME = "MODIFIERGROUP";
        /// <summary>
        /// Matches MENUITEMMODGRP_NODE_ATTR_MODGRPID, which links an item to a modifier group.
        /// </summary>
        public const string MODIFIERGROUP_NODE_ATTR_MODGRPID = "MODGRPID";
        public const string MODIFIERGROUP_NODE_ATTR_SHORTDESC = "SHORTDESC";
        public const string MODIFIERGROUP_NODE_ATTR_LONGDESC = "LONGDESC";
        public const string MODIFIERGROUP_NODE_ATTR_MINIMUM = "MINIMUM";
        public const string MODIFIERGROUP_NODE_ATTR_MAXIMUM = "MAXIMUM";

        // MODIFIERS
        public const string MODIFIERS_NODE_NAME = "MODIFIERS";

        // MODIFIER
        public const string MODIFIER_NODE_NAME = "MODIFIER";
        public const string MODIFIER_NODE_ATTR_ITEMID = "ITEMID";
        public const string MODIFIER_NODE_ATTR_WEIGHTING = "WEIGHTING";
        /// <summary>
        /// Same value as MENUITEM_NODE_ATTR_PRICE, so only the element it sits on tells which price
        /// is meant.
        /// </summary>
        public const string MODIFIER_NODE_ATTR_PRICE = "PRICE";

        // MENUITEMMODIFIERS
        public const string MENUITEMMODIFIERS_NODE_NAME = "MENUITEMMODIFIERS";

        // MENUITEMMODGRP
        public const string MENUITEMMODGRP_NODE_NAME = "MENUITEMMODGRP";
        public const string MENUITEMMODGRP_NODE_ATTR_MODGRPID = "MODGRPID";

        // TENDERS
        public const string TENDERS_NODE_NAME = "TENDERS";

        // TENDER
        public const string TENDER_NODE_NAME = "TENDER";
        public const string TENDER_NODE_ATTR_TENDERID = "TENDERID";
        public const string TENDER_NODE_ATTR_DESC = "DESC";

        // TAXES
        public const string MENUTAXES_NODE_NAME = "MENUTAXES";

        // TAX
        public const string MENUTAX_NODE_NAME = "MENUTAX";
        public const string MENUTAX_NODE_ATTR_TAXID = "TAXID";
        public const string MENUTAX_NODE_ATTR_DESC = "DESC";

        // ORDER MODES
        public const string ORDERMODES_NODE_NAME = "ORDERMODES";
        
        // ORDER MODE
        public const string ORDERMODE_NODE_NAME = "ORDERMODE";
        /// <summary>
        /// Unlike the other ID attributes here, MODEID is not the element name plus ID.
        /// </summary>
        public const string ORDERMODE_NODE_ATTR_MODEID = "MODEID";
        public const string ORDERMODE_NODE_ATTR_DESC = "DESC";
	}
}
