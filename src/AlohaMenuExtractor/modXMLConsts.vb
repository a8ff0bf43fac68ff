Option Strict Off
Option Explicit On
'Constant values for use with extracted XML file

Module modXMLConsts

	''' <summary>
	''' These values are the element names written to the exported file. XML names are
	''' case-sensitive, so changing a value's text or case changes the file for every reader, while
	''' renaming a constant does not.
	''' </summary>
	Public Const TAG_ACCOUNT As String = "ACCOUNT"
	''' <summary>
	''' Code elsewhere in the project can use these tags by bare name, because members of a Module
	''' don't need the module name in front of them. A rename therefore has to be applied
	''' project-wide.
	''' </summary>
	Public Const TAG_ADDCHECK As String = "ADDCHECK"
	Public Const TAG_ADDCOMP As String = "ADDCOMP"
	''' <summary>
	''' ADDCHECK, ADDCOMP, ADDITEM and ADDTENDER are four separate elements, and each value is the
	''' constant name with TAG_ removed.
	''' </summary>
	Public Const TAG_ADDITEM As String = "ADDITEM"
	Public Const TAG_ADDRESS As String = "ADDRESS"
	''' <summary>
	''' ADDRESS1 to ADDRESS3 are separate elements from the unnumbered ADDRESS, so a reader that
	''' matches "ADDRESS" exactly finds none of the numbered ones.
	''' </summary>
	Public Const TAG_ADDRESS1 As String = "ADDRESS1"
	Public Const TAG_ADDRESS2 As String = "ADDRESS2"
	Public Const TAG_ADDRESS3 As String = "ADDRESS3"
	''' <summary>
	''' The list is only roughly alphabetical (ADDTENDER sits before ADDLCHARGE, for instance), and
	''' two constants may share a value. Search the whole module for the text before adding a new
	''' one.
	''' </summary>
	Public Const TAG_ADDTENDER As String = "ADDTENDER"
	Public Const TAG_ADDLCHARGE As String = "ADDLCHARGE"
	Public Const TAG_ADDLPERCENTAGE As String = "ADDLPERCENTAGE"
	Public Const TAG_ADVORDERMODEDESC As String = "ADVORDERMODEDESC"
	Public Const TAG_ADVORDERMODEID As String = "ADVORDERMODEID"
	''' <summary>
	''' Writes the same element as TAG_EXTCHECKID. Output from the two constants cannot be told
	''' apart.
	''' </summary>
	Public Const TAG_ALOHAEXTCHECKID As String = "EXTCHECKID"
	''' <summary>
	''' Only this constant writes INTCHECKID, and the ALOHA part of its name never reaches the file.
	''' </summary>
	Public Const TAG_ALOHAINTCHECKID As String = "INTCHECKID"
	''' <summary>
	''' Writes plain "ITEMID" with no prefix.
	''' </summary>
	Public Const TAG_ALOHAITEMID As String = "ITEMID"
	''' <summary>
	''' Writes the same element as TAG_ORDERMODE.
	''' </summary>
	Public Const TAG_ALOHAORDERMODE As String = "ORDERMODE"
	Public Const TAG_AMOUNT As String = "AMOUNT"
	''' <summary>
	''' Several values differ from their constant names: AUTHCODE here, and also ERRNUM, EXPDATE and
	''' REQACK. Search the output by value, not by name.
	''' </summary>
	Public Const TAG_AUTHORIZATIONCODE As String = "AUTHCODE"
	''' <summary>
	''' BUSINESSNUM and MEMBERNUM keep the short NUM in both name and value, whereas ERRNUM shortens
	''' a longer constant name.
	''' </summary>
	Public Const TAG_BUSINESSNUM As String = "BUSINESSNUM"
	Public Const TAG_CARDID As String = "CARDID"
	Public Const TAG_CATEGORYID As String = "CATEGORYID"
	''' <summary>
	''' CHECKREQUESTS and CHECKRESPONSES differ only in their endings. PRINT has the same pair,
	''' while ITEMREQUESTS and PAYMENTREQUESTS have no RESPONSES counterpart here.
	''' </summary>
	Public Const TAG_CHECKREQUESTS As String = "CHECKREQUESTS"
	Public Const TAG_CHECKRESPONSES As String = "CHECKRESPONSES"
	Public Const TAG_CITY As String = "CITY"
	Public Const TAG_COMPANY As String = "COMPANY"
	Public Const TAG_COMPID As String = "COMPID"
	Public Const TAG_COMPLETED As String = "COMPLETED"
	Public Const TAG_CONTACT As String = "CONTACT"
	Public Const TAG_COUNT As String = "COUNT"
	Public Const TAG_CREDITCARDTYPE As String = "CREDITCARDTYPE"
	Public Const TAG_CROSSSTREET As String = "CROSSSTREET"
	Public Const TAG_CUSTOMPRINT As String = "CUSTOMPRINT"
	''' <summary>
	''' DATETIME, TIME, STARTTIME, STOPTIME and MENUTIMES all contain "TIME", so a substring test
	''' for "TIME" would match all five.
	''' </summary>
	Public Const TAG_DATETIME As String = "DATETIME"
	Public Const TAG_DEBUG As String = "DEBUG"
	''' <summary>
	''' DEBUG and DEBUGS differ by one trailing S, as do ERROR/ERRORS, LOG/LOGS, MENU/MENUS and
	''' others. Adding or dropping the S writes a different element instead of failing.
	''' </summary>
	Public Const TAG_DEBUGS As String = "DEBUGS"
	Public Const TAG_DELIVERY As String = "DELIVERY"
	Public Const TAG_DELIVERYACCT As String = "DELIVERYACCT"
	Public Const TAG_DELIVERYNOTE As String = "DELIVERYNOTE"
	Public Const TAG_DEPT As String = "DEPT"
	Public Const TAG_DESC As String = "DESC"
	Public Const TAG_DOB As String = "DOB"
	Public Const TAG_EMAIL As String = "EMAIL"
	Public Const TAG_ERROR As String = "ERROR"
	Public Const TAG_ERRORNUM As String = "ERRNUM"
	Public Const TAG_ERRORS As String = "ERRORS"
	Public Const TAG_EXCLUSIVE As String = "EXCLUSIVE"
	Public Const TAG_EXPIREDATE As String = "EXPDATE"
	Public Const TAG_EXTTERMID As String = "EXTTERMID"
	Public Const TAG_EXTREQUESTID As String = "EXTREQUESTID"
	''' <summary>
	''' Its value is shared with TAG_ALOHAEXTCHECKID. If only one of the two values is edited,
	''' output that now shares one element name is split across two.
	''' </summary>
	Public Const TAG_EXTCHECKID As String = "EXTCHECKID"
	Public Const TAG_FAX As String = "FAX"
	Public Const TAG_FILENAME As String = "FILENAME"
	Public Const TAG_FIRSTNAME As String = "FIRSTNAME"
	''' <summary>
	''' FLEXTAXID1 ends in TAXID1, so a suffix test for "TAXID1" matches both elements, while exact
	''' comparison keeps them apart.
	''' </summary>
	Public Const TAG_FLEXTAXID1 As String = "FLEXTAXID1"
	Public Const TAG_FLEXTAXID2 As String = "FLEXTAXID2"
	Public Const TAG_FREE As String = "FREE"
	Public Const TAG_GST As String = "GST"
	''' <summary>
	''' ID is a bare element, separate from every longer value that ends in ID, such as MENUID or
	''' TENDERID.
	''' </summary>
	Public Const TAG_ID As String = "ID"
	Public Const TAG_INCLUSIVE As String = "INCLUSIVE"
	Public Const TAG_ITEMERRORS As String = "ITEMERRORS"
	Public Const TAG_ITEMREQUESTS As String = "ITEMREQUESTS"
	Public Const TAG_KITCHENMSG As String = "KITCHENMSG"
	Public Const TAG_LASTNAME As String = "LASTNAME"
	Public Const TAG_LEVEL As String = "LEVEL"
	Public Const TAG_LOCATIONID As String = "LOCATIONID"
	Public Const TAG_LOG As String = "LOG"
	Public Const TAG_LOGINEMPLOYEE As String = "LOGINEMPLOYEE"
	Public Const TAG_LOGINJOBCODE As String = "LOGINJOBCODE"
	Public Const TAG_LOGS As String = "LOGS"
	Public Const TAG_LONGDESC As String = "LONGDESC"
	Public Const TAG_MAXIMUM As String = "MAXIMUM"
	''' <summary>
	''' MEMBERACCT and DELIVERYACCT use the short ACCT, while the stand-alone element is spelled out
	''' as ACCOUNT.
	''' </summary>
	Public Const TAG_MEMBERACCT As String = "MEMBERACCT"
	Public Const TAG_MEMBERINFO As String = "MEMBERINFO"
	Public Const TAG_MEMBERNOTE As String = "MEMBERNOTE"
	Public Const TAG_MEMBERNUM As String = "MEMBERNUM"
	Public Const TAG_MEMBERSTATUS As String = "MEMBERSTATUS"
	Public Const TAG_MEMBERTYPE As String = "MEMBERTYPE"
	''' <summary>
	''' A starts-with test on "MENU" matches every value in this block, from MENU itself to
	''' MENUTIMES.
	''' </summary>
	Public Const TAG_MENU As String = "MENU"
	Public Const TAG_MENUCATEGORY As String = "MENUCATEGORY"
	Public Const TAG_MENUCATEGORIES As String = "MENUCATEGORIES"
	Public Const TAG_MENUID As String = "MENUID"
	Public Const TAG_MENUITEM As String = "MENUITEM"
	''' <summary>
	''' MENUITEMMODIFIERS is distinct from the plain MODIFIERS below. Its group counterpart is
	''' written shortened, so the two share only the prefix MENUITEMMOD.
	''' </summary>
	Public Const TAG_MENUITEMMODIFIERS As String = "MENUITEMMODIFIERS"
	''' <summary>
	''' Written as the shortened "MENUITEMMODGRP".
	''' </summary>
	Public Const TAG_MENUITEMMODIFIERGROUP As String = "MENUITEMMODGRP"
	Public Const TAG_MENUITEMS As String = "MENUITEMS"
	''' <summary>
	''' The price-level tags drop the MENU prefix that the constant names carry.
	''' </summary>
	Public Const TAG_MENUPRICELEVELS As String = "PRICELEVELS"
	Public Const TAG_MENUPRICELEVEL As String = "PRICELEVEL"
	Public Const TAG_MENUS As String = "MENUS"
	Public Const TAG_MENUTAX As String = "MENUTAX"
	Public Const TAG_MENUTAXES As String = "MENUTAXES"
	''' <summary>
	''' MENUTIMES has no singular MENUTIME in this table, unlike most other plural values.
	''' </summary>
	Public Const TAG_MENUTIMES As String = "MENUTIMES"
	''' <summary>
	''' The element written is "MI", not "MIDDLENAME".
	''' </summary>
	Public Const TAG_MIDDLENAME As String = "MI"
	''' <summary>
	''' MINIMUM is a prefix of MINIMUMAMT, so only an exact comparison tells these two elements
	''' apart.
	''' </summary>
	Public Const TAG_MINIMUM As String = "MINIMUM"
	Public Const TAG_MINIMUMAMT As String = "MINIMUMAMT"
	Public Const TAG_MODCODE As String = "MODCODE"
	Public Const TAG_MODCODEDESC As String = "MODCODEDESC"
	Public Const TAG_MODEID As String = "MODEID"
	Public Const TAG_MODGRPID As String = "MODGRPID"
	Public Const TAG_MODITEM As String = "MODITEM"
	Public Const TAG_MODIFIERS As String = "MODIFIERS"
	Public Const TAG_MODIFIER As String = "MODIFIER"
	Public Const TAG_MODIFIERGROUPS As String = "MODIFIERGROUPS"
	Public Const TAG_MODIFIERGROUP As String = "MODIFIERGROUP"
	''' <summary>
	''' MODMOD and MODITEM begin with the same letters as MODIFIER, MODIFIERS and MODCODE, so only
	''' whole-name comparison separates them.
	''' </summary>
	Public Const TAG_MODMOD As String = "MODMOD"
	Public Const TAG_NAME As String = "NAME"
	Public Const TAG_NOTE As String = "NOTE"
	Public Const TAG_ORDERINFO As String = "ORDERINFO"
	''' <summary>
	''' TAG_ALOHAORDERMODE writes this value too. ORDERMODEDESC and ORDERMODES begin with it, so
	''' they also need exact matching.
	''' </summary>
	Public Const TAG_ORDERMODE As String = "ORDERMODE"
	Public Const TAG_ORDERMODEDESC As String = "ORDERMODEDESC"
	Public Const TAG_ORDERMODES As String = "ORDERMODES"
	Public Const TAG_ORDERNOW As String = "ORDERNOW"
	Public Const TAG_OTHERDESC As String = "OTHERDESC"
	''' <summary>
	''' PARM is a separate element from the numbered PARM1 to PARM10.
	''' </summary>
	Public Const TAG_PARM As String = "PARM"
	Public Const TAG_PARM1 As String = "PARM1"
	Public Const TAG_PARM2 As String = "PARM2"
	Public Const TAG_PARM3 As String = "PARM3"
	Public Const TAG_PARM4 As String = "PARM4"
	Public Const TAG_PARM5 As String = "PARM5"
	Public Const TAG_PARM6 As String = "PARM6"
	Public Const TAG_PARM7 As String = "PARM7"
	Public Const TAG_PARM8 As String = "PARM8"
	Public Const TAG_PARM9 As String = "PARM9"
	''' <summary>
	''' PARM10 begins with PARM1, and all of them begin with PARM. A prefix test for PARM1 therefore
	''' matches two elements, and a prefix test for PARM matches eleven.
	''' </summary>
	Public Const TAG_PARM10 As String = "PARM10"
	Public Const TAG_PAYMENTID As String = "PAYMENTID"
	Public Const TAG_PAYMENTREQUESTS As String = "PAYMENTREQUESTS"
	Public Const TAG_PERIOD As String = "PERIOD"
	''' <summary>
	''' PHONE1 and PHONE2 have no unnumbered PHONE counterpart, unlike ADDRESS and PARM.
	''' </summary>
	Public Const TAG_PHONE1 As String = "PHONE1"
	Public Const TAG_PHONE2 As String = "PHONE2"
	Public Const TAG_POSCHECKSUBTOTAL As String = "POSCHECKSUBTOTAL"
	Public Const TAG_POSCHECKTAX As String = "POSCHECKTAX"
	Public Const TAG_POSCHECKTOTAL As String = "POSCHECKTOTAL"
	''' <summary>
	''' POSMENU and STOREMENU are separate elements, and both end in MENU like MENU itself.
	''' </summary>
	Public Const TAG_POSMENU As String = "POSMENU"
	Public Const TAG_POSREQUEST As String = "POSREQUEST"
	Public Const TAG_POSSTATUS As String = "POSSTATUS"
	Public Const TAG_POSRESPONSE As String = "POSRESPONSE"
	Public Const TAG_POSTALCODE As String = "POSTALCODE"
	Public Const TAG_PREAUTHORIZED As String = "PREAUTHORIZED"
	Public Const TAG_PRICE As String = "PRICE"
	Public Const TAG_PRICEONLY As String = "PRICEONLY"
	''' <summary>
	''' The constant name is shortened, but the element written is the full "PRICELEVELID".
	''' </summary>
	Public Const TAG_PRICELVLID As String = "PRICELEVELID"
	Public Const TAG_PRINTREQUEST As String = "PRINTREQUEST"
	Public Const TAG_PRINTREQUESTS As String = "PRINTREQUESTS"
	Public Const TAG_PRINTRESPONSES As String = "PRINTRESPONSES"
	Public Const TAG_PRINTERID As String = "PRINTERID"
	Public Const TAG_PRIORITY As String = "PRIORITY"
	Public Const TAG_QTY As String = "QTY"
	Public Const TAG_REQUESTACKNOWLEDGE As String = "REQACK"
	Public Const TAG_SECONDARYTAX As String = "SECONDARYTAX"
	Public Const TAG_SELECTED As String = "SELECTED"
	Public Const TAG_SELECTEDCATEGORIES As String = "SELECTEDCATEGORIES"
	Public Const TAG_SELECTEDMENUS As String = "SELECTEDMENUS"
	Public Const TAG_SELECTEDSUBMENUS As String = "SELECTEDSUBMENUS"
	Public Const TAG_SHORTDESC As String = "SHORTDESC"
	''' <summary>
	''' STATE and ST are two separate elements in the same table. Which one appears in a file
	''' depends on which constant the writing code names.
	''' </summary>
	Public Const TAG_STATE As String = "STATE"
	Public Const TAG_STOREMENU As String = "STOREMENU"
	Public Const TAG_SUBMENU As String = "SUBMENU"
	Public Const TAG_SUBMENUS As String = "SUBMENUS"
	Public Const TAG_SUBMENUID As String = "SUBMENUID"
	Public Const TAG_SUBSCRIBERID As String = "SUBSCRIBERID"
	Public Const TAG_SUBTOTAL As String = "SUBTOTAL"
	''' <summary>
	''' Writes "SURCHARGEID", with an ID suffix that the name lacks.
	''' </summary>
	Public Const TAG_SURCHARGE As String = "SURCHARGEID"
	Public Const TAG_SVRREQ As String = "SVRREQ"
	Public Const TAG_SVRRESPONSE As String = "SVRRESPONSE"
	''' <summary>
	''' The value is only two letters long, and STATE, STARTTIME, STOPTIME, STOREMENU and others
	''' also begin with it, so any reader must match it exactly.
	''' </summary>
	Public Const TAG_ST As String = "ST"
	Public Const TAG_STARTTIME As String = "STARTTIME"
	Public Const TAG_STOPTIME As String = "STOPTIME"
	Public Const TAG_SYSTEMERRORS As String = "SYSTEMERRORS"
	''' <summary>
	''' TAX is contained in TAXID, TAXRATE, MENUTAX, SECONDARYTAX, VENDORTAX and others, so
	''' substring matching on it is ambiguous.
	''' </summary>
	Public Const TAG_TAX As String = "TAX"
	Public Const TAG_TAXID As String = "TAXID"
	Public Const TAG_TAXID1 As String = "TAXID1"
	Public Const TAG_TAXID2 As String = "TAXID2"
	Public Const TAG_TAXRATE As String = "TAXRATE"
	Public Const TAG_TENDER As String = "TENDER"
	Public Const TAG_TENDERERRORS As String = "TENDERERRORS"
	Public Const TAG_TENDERID As String = "TENDERID"
	Public Const TAG_TENDERINFO As String = "TENDERINFO"
	Public Const TAG_TENDERS As String = "TENDERS"
	Public Const TAG_TEXT As String = "TEXT"
	Public Const TAG_TIME As String = "TIME"
	Public Const TAG_UNITNAME As String = "UNITNAME"
	Public Const TAG_UNITNUMBER As String = "UNITNUMBER"
	Public Const TAG_VENDORTAX As String = "VENDORTAX"
	''' <summary>
	''' Writes "VENDORTAXID", which differs from TAG_VENDORTAX only by the ID suffix.
	''' </summary>
	Public Const TAG_VENDORID As String = "VENDORTAXID"
	Public Const TAG_WEIGHTING As String = "WEIGHTING"
	''' <summary>
	''' ZIP and POSTALCODE are both defined as separate element names, and nothing in this module
	''' maps one to the other.
	''' </summary>
	Public Const TAG_ZIP As String = "ZIP"
End Module
