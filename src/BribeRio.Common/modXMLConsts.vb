''' <summary>
''' Holds the XML element names used to build and read request, response, menu and check messages. A
''' second group, prefixed DD_, names the elements of an import document and a menu export schema,
''' plus a few related numbers and setting names. Every member is a compile-time constant, so
''' callers write and compare these exact strings. Editing a value therefore changes the element
''' names that every caller emits and expects. Several constants share one value, so different names
''' can produce or match the same element.
''' </summary>
Public Module modXMLConsts
    ''' <summary>
    ''' Each value is a bare element name with no angle brackets. XML element names are
    ''' case-sensitive, so these upper-case values match only upper-case tags.
    ''' </summary>
    Public Const TAG_ACCOUNT As String = "ACCOUNT"
    Public Const TAG_ADDCHECK As String = "ADDCHECK"
    Public Const TAG_ADDCOMP As String = "ADDCOMP"
    Public Const TAG_ADDITEM As String = "ADDITEM"
    Public Const TAG_ADDRESS As String = "ADDRESS"
    Public Const TAG_ADDRESS1 As String = "ADDRESS1"
    Public Const TAG_ADDRESS2 As String = "ADDRESS2"
    Public Const TAG_ADDRESS3 As String = "ADDRESS3"
    Public Const TAG_ADDTENDER As String = "ADDTENDER"
    Public Const TAG_ADDLCHARGE As String = "ADDLCHARGE"
    Public Const TAG_ADDLPERCENTAGE As String = "ADDLPERCENTAGE"
    ''' <summary>
    ''' Same text as TAG_EXTCHECKID, so both names produce the same element. Editing only one of
    ''' them would make two names that now agree point at different elements.
    ''' </summary>
    Public Const TAG_ALOHAEXTCHECKID As String = "EXTCHECKID"
    ''' <summary>
    ''' Same value as TAG_INTCHECKID further down, so the two are interchangeable when building or
    ''' matching elements.
    ''' </summary>
    Public Const TAG_ALOHAINTCHECKID As String = "INTCHECKID"
    ''' <summary>
    ''' Same value as TAG_ITEMID. Either constant matches the same element.
    ''' </summary>
    Public Const TAG_ALOHAITEMID As String = "ITEMID"
    ''' <summary>
    ''' Same value as TAG_ORDERMODE.
    ''' </summary>
    Public Const TAG_ALOHAORDERMODE As String = "ORDERMODE"
    Public Const TAG_ALTITEMID As String = "ALTITEMID"
    Public Const TAG_AMOUNT As String = "AMOUNT"
    ''' <summary>
    ''' The value "AUTHCODE" is shorter than the constant name. Messages carry only the value, so
    ''' search for "AUTHCODE" when tracing this field in XML.
    ''' </summary>
    Public Const TAG_AUTHORIZATIONCODE As String = "AUTHCODE"
    Public Const TAG_BUSINESSNUM As String = "BUSINESSNUM"
    Public Const TAG_CARDID As String = "CARDID"
    Public Const TAG_CATEGORYID As String = "CATEGORYID"
    Public Const TAG_CHECKOUTNOTE As String = "CHECKOUTNOTE"
    Public Const TAG_CHECKOUTNOTEPOSPROMPT As String = "CHECKOUTNOTEPOSPROMPT"
    Public Const TAG_CHECKREQUESTS As String = "CHECKREQUESTS"
    Public Const TAG_CHECKRESPONSES As String = "CHECKRESPONSES"
    Public Const TAG_CLOSECHECK As String = "CLOSECHECK"
    Public Const TAG_CREDITCARDTYPE As String = "CREDITCARDTYPE"
    Public Const TAG_CUSTOMPRINT As String = "CUSTOMPRINT"
    Public Const TAG_CITY As String = "CITY"
    Public Const TAG_COMPANY As String = "COMPANY"
    Public Const TAG_COMPID As String = "COMPID"
    Public Const TAG_COMPLETED As String = "COMPLETED"
    Public Const TAG_CONTACT As String = "CONTACT"
    Public Const TAG_COUNT As String = "COUNT"
    Public Const TAG_CROSSSTREET As String = "CROSSSTREET"
    Public Const TAG_DATETIME As String = "DATETIME"
    Public Const TAG_DEBUG As String = "DEBUG"
    Public Const TAG_DEBUGS As String = "DEBUGS"
    Public Const TAG_DELIVERY As String = "DELIVERY"
    Public Const TAG_DELIVERYACCT As String = "DELIVERYACCT"
    Public Const TAG_DELIVERYNOTE As String = "DELIVERYNOTE"
    Public Const TAG_DEPT As String = "DEPT"
    Public Const TAG_DESC As String = "DESC"
    Public Const TAG_DOB As String = "DOB"
    Public Const TAG_DONOTRESEND As String = "DONOTRESEND"
    Public Const TAG_ECHODATA As String = "ECHODATA"
    Public Const TAG_EMAIL As String = "EMAIL"
    Public Const TAG_EMPLOYEE As String = "EMPLOYEE"
    Public Const TAG_ENC_CARDDATA As String = "ENC_CARDDATA"
    Public Const TAG_ENTRY As String = "ENTRY"
    Public Const TAG_ERROR As String = "ERROR"
    ''' <summary>
    ''' The value is "ERRORDATETIME", not "ERRORDT", so the element name is longer than the constant
    ''' name suggests.
    ''' </summary>
    Public Const TAG_ERRORDT As String = "ERRORDATETIME"
    ''' <summary>
    ''' The emitted tag is "ERRNUM". Code that searches messages for "ERRORNUM" will not find it.
    ''' </summary>
    Public Const TAG_ERRORNUM As String = "ERRNUM"
    Public Const TAG_ERRORS As String = "ERRORS"
    Public Const TAG_EXCLUSIVE As String = "EXCLUSIVE"
    ''' <summary>
    ''' The value "EXPDATE" differs from the constant name. XML carries "EXPDATE".
    ''' </summary>
    Public Const TAG_EXPIREDATE As String = "EXPDATE"
    Public Const TAG_EXTTERMID As String = "EXTTERMID"
    Public Const TAG_EXTREQUESTID As String = "EXTREQUESTID"
    ''' <summary>
    ''' Shares its value with TAG_ALOHAEXTCHECKID above.
    ''' </summary>
    Public Const TAG_EXTCHECKID As String = "EXTCHECKID"
    Public Const TAG_FAX As String = "FAX"
    Public Const TAG_FILENAME As String = "FILENAME"
    Public Const TAG_FIRSTNAME As String = "FIRSTNAME"
    Public Const TAG_FLEXTAXID1 As String = "FLEXTAXID1"
    Public Const TAG_FLEXTAXID2 As String = "FLEXTAXID2"
    Public Const TAG_FOR As String = "FOR"
    Public Const TAG_FORCELOGOUT As String = "FORCELOGOUT"
    Public Const TAG_FREE As String = "FREE"
    Public Const TAG_GETCHECKDETAILS As String = "GETCHECKDETAILS"
    Public Const TAG_GETACTIVEEMPLOYEES As String = "GETACTIVEEMPLOYEES"
    Public Const TAG_GETOPENCHECKSONTABLE As String = "GETOPENCHECKSONTABLE"
    Public Const TAG_GETCLOSEDCHECKS As String = "GETCLOSEDCHECKS"
    Public Const TAG_GETTABLES As String = "GETTABLES"
    Public Const TAG_GST As String = "GST"
    Public Const TAG_ID As String = "ID"
    Public Const TAG_INCLUSIVE As String = "INCLUSIVE"
    ''' <summary>
    ''' Shares its value with TAG_ALOHAINTCHECKID above.
    ''' </summary>
    Public Const TAG_INTCHECKID As String = "INTCHECKID"
    Public Const TAG_ITEMERRORS As String = "ITEMERRORS"
    ''' <summary>
    ''' Shares its value with TAG_ALOHAITEMID above.
    ''' </summary>
    Public Const TAG_ITEMID As String = "ITEMID"
    Public Const TAG_ITEMNAME As String = "ITEMNAME"
    Public Const TAG_ITEMREQUESTS As String = "ITEMREQUESTS"
    Public Const TAG_JOBCODES As String = "JOBCODES"
    Public Const TAG_KITCHENMSG As String = "KITCHENMSG"
    Public Const TAG_LASTNAME As String = "LASTNAME"
    Public Const TAG_LEVEL As String = "LEVEL"
    Public Const TAG_LOCATIONID As String = "LOCATIONID"
    Public Const TAG_LOG As String = "LOG"
    Public Const TAG_LOGINEMPLOYEE As String = "LOGINEMPLOYEE"
    Public Const TAG_LOGINJOBCODE As String = "LOGINJOBCODE"
    Public Const TAG_LOGS As String = "LOGS"
    Public Const TAG_LONGDESC As String = "LONGDESC"
    Public Const TAG_LOYALTY As String = "LOYALTY"
    Public Const TAG_MAXIMUM As String = "MAXIMUM"
    Public Const TAG_MEMBERACCT As String = "MEMBERACCT"
    Public Const TAG_MEMBERINFO As String = "MEMBERINFO"
    Public Const TAG_MEMBERNOTE As String = "MEMBERNOTE"
    Public Const TAG_MEMBERNUM As String = "MEMBERNUM"
    Public Const TAG_MEMBERSTATUS As String = "MEMBERSTATUS"
    Public Const TAG_MEMBERTYPE As String = "MEMBERTYPE"
    Public Const TAG_MENU As String = "MENU"
    Public Const TAG_MENUCATEGORY As String = "MENUCATEGORY"
    Public Const TAG_MENUCATEGORIES As String = "MENUCATEGORIES"
    Public Const TAG_MENUID As String = "MENUID"
    Public Const TAG_MENUITEM As String = "MENUITEM"
    Public Const TAG_MENUITEMMODIFIERS As String = "MENUITEMMODIFIERS"
    ''' <summary>
    ''' The element is written as "MENUITEMMODGRP", a shorter form than the constant name.
    ''' </summary>
    Public Const TAG_MENUITEMMODIFIERGROUP As String = "MENUITEMMODGRP"
    Public Const TAG_MENUITEMS As String = "MENUITEMS"
    ''' <summary>
    ''' The value matches TAG_PRICELEVELS, and the next line matches that constant's singular form.
    ''' Both names therefore produce identical elements.
    ''' </summary>
    Public Const TAG_MENUPRICELEVELS As String = "PRICELEVELS"
    Public Const TAG_MENUPRICELEVEL As String = "PRICELEVEL"
    Public Const TAG_MENUS As String = "MENUS"
    Public Const TAG_MENUTIMES As String = "MENUTIMES"
    Public Const TAG_MENUTAX As String = "MENUTAX"
    Public Const TAG_MENUTAXES As String = "MENUTAXES"
    ''' <summary>
    ''' The element name is "MI", not "MIDDLENAME".
    ''' </summary>
    Public Const TAG_MIDDLENAME As String = "MI"
    Public Const TAG_MINIMUM As String = "MINIMUM"
    Public Const TAG_MINIMUMAMT As String = "MINIMUMAMT"
    Public Const TAG_MODCODE As String = "MODCODE"
    Public Const TAG_MODCODEDESC As String = "MODCODEDESC"
    Public Const TAG_MODEID As String = "MODEID"
    ''' <summary>
    ''' "MODGRPID" and TAG_MODGROUPID's "MODGROUPID" are different strings. They match different
    ''' elements and must not be swapped.
    ''' </summary>
    Public Const TAG_MODGRPID As String = "MODGRPID"
    Public Const TAG_MODGROUPID As String = "MODGROUPID"
    Public Const TAG_MODITEM As String = "MODITEM"
    Public Const TAG_MODIFIERS As String = "MODIFIERS"
    Public Const TAG_MODIFIER As String = "MODIFIER"
    Public Const TAG_MODIFIERGROUPS As String = "MODIFIERGROUPS"
    Public Const TAG_MODIFIERGROUP As String = "MODIFIERGROUP"
    Public Const TAG_MODMOD As String = "MODMOD"
    Public Const TAG_NAME As String = "NAME"
    Public Const TAG_NOTE As String = "NOTE"
    Public Const TAG_ORDERID As String = "ORDERID"
    Public Const TAG_ORDERINFO As String = "ORDERINFO"
    ''' <summary>
    ''' Same value as TAG_ALOHAORDERMODE.
    ''' </summary>
    Public Const TAG_ORDERMODE As String = "ORDERMODE"
    Public Const TAG_ORDERMODEFEE As String = "ORDERMODEFEE"
    Public Const TAG_ORDERMODEDESC As String = "ORDERMODEDESC"
    Public Const TAG_ORDERMODES As String = "ORDERMODES"
    Public Const TAG_ORDERNOW As String = "ORDERNOW"
    Public Const TAG_ORIGINATINGDEVICE As String = "ORIGINATINGDEVICE"
    ''' <summary>
    ''' PARM and PARM1 through PARM10 are eleven distinct names. "PARM1" is a prefix of "PARM10", so
    ''' only a whole-name comparison tells those two apart.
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
    Public Const TAG_PARM10 As String = "PARM10"
    Public Const TAG_PAYMENTID As String = "PAYMENTID"
    Public Const TAG_PAYMENTREQUESTS As String = "PAYMENTREQUESTS"
    Public Const TAG_PERIOD As String = "PERIOD"
    Public Const TAG_PHONE1 As String = "PHONE1"
    Public Const TAG_PHONE2 As String = "PHONE2"
    Public Const TAG_POSCHECKSUBTOTAL As String = "POSCHECKSUBTOTAL"
    Public Const TAG_POSCHECKTAX As String = "POSCHECKTAX"
    Public Const TAG_POSCHECKTOTAL As String = "POSCHECKTOTAL"
    Public Const TAG_POSMENU As String = "POSMENU"
    Public Const TAG_POSREQUEST As String = "POSREQUEST"
    Public Const TAG_POSSERVICE As String = "POSSERVICE"
    Public Const TAG_POSSTATUS As String = "POSSTATUS"
    Public Const TAG_POSRESPONSE As String = "POSRESPONSE"
    Public Const TAG_POSTALCODE As String = "POSTALCODE"
    Public Const TAG_PREAUTHORIZED As String = "PREAUTHORIZED"
    Public Const TAG_PRICE As String = "PRICE"
    Public Const TAG_PRICEONLY As String = "PRICEONLY"
    ''' <summary>
    ''' Duplicates TAG_MENUPRICELEVELS.
    ''' </summary>
    Public Const TAG_PRICELEVELS As String = "PRICELEVELS"
    ''' <summary>
    ''' The value is "PRICELEVELID", spelled out in full even though the constant name is
    ''' abbreviated.
    ''' </summary>
    Public Const TAG_PRICELVLID As String = "PRICELEVELID"
    Public Const TAG_PRINTREQUEST As String = "PRINTREQUEST"
    Public Const TAG_PRINTREQUESTS As String = "PRINTREQUESTS"
    Public Const TAG_PRINTRESPONSES As String = "PRINTRESPONSES"
    Public Const TAG_PRINTERID As String = "PRINTERID"
    Public Const TAG_PRIORITY As String = "PRIORITY"
    Public Const TAG_PROMOTIONS As String = "PROMOTIONS"
    Public Const TAG_PULLORDER As String = "PULLORDER"
    Public Const TAG_QTY As String = "QTY"
    Public Const TAG_READYDATETIME As String = "READYDATETIME"
    Public Const TAG_READYTIME As String = "READYTIME"
    ''' <summary>
    ''' The element name is "REQACK".
    ''' </summary>
    Public Const TAG_REQUESTACKNOWLEDGE As String = "REQACK"
    Public Const TAG_SECONDARYTAX As String = "SECONDARYTAX"
    Public Const TAG_SELECTED As String = "SELECTED"
    Public Const TAG_SELECTEDCATEGORIES As String = "SELECTEDCATEGORIES"
    Public Const TAG_SELECTEDMENUS As String = "SELECTEDMENUS"
    Public Const TAG_SELECTEDSUBMENUS As String = "SELECTEDSUBMENUS"
    Public Const TAG_SHORTDESC As String = "SHORTDESC"
    Public Const TAG_SPLITCHECK As String = "SPLITCHECK"
    Public Const TAG_STARTTIME As String = "STARTTIME"
    Public Const TAG_STATE As String = "STATE"
    Public Const TAG_STOREMENU As String = "STOREMENU"
    Public Const TAG_SUBMENU As String = "SUBMENU"
    Public Const TAG_SUBMENUS As String = "SUBMENUS"
    Public Const TAG_SUBMENUID As String = "SUBMENUID"
    Public Const TAG_SUBSCRIBERID As String = "SUBSCRIBERID"
    Public Const TAG_SUBTOTAL As String = "SUBTOTAL"
    ''' <summary>
    ''' The value ends in "ID" ("SURCHARGEID") although the constant name does not.
    ''' </summary>
    Public Const TAG_SURCHARGE As String = "SURCHARGEID"
    Public Const TAG_SVRREQ As String = "SVRREQ"
    Public Const TAG_SVRRESPONSE As String = "SVRRESPONSE"
    ''' <summary>
    ''' "ST" is a separate element from TAG_STATE's "STATE". They do not match each other.
    ''' </summary>
    Public Const TAG_ST As String = "ST"
    Public Const TAG_SYSTEMERRORS As String = "SYSTEMERRORS"
    Public Const TAG_TABLENUMBER As String = "TABLENUMBER"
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
    Public Const TAG_TIP As String = "TIP"
    Public Const TAG_TOTAL As String = "TOTAL"
    Public Const TAG_UNITNAME As String = "UNITNAME"
    Public Const TAG_UNITNUMBER As String = "UNITNUMBER"
    ''' <summary>
    ''' Compare with TAG_VENDORID below: this value is "VENDORTAX", while that one is "VENDORTAXID".
    ''' </summary>
    Public Const TAG_VENDORTAX As String = "VENDORTAX"
    ''' <summary>
    ''' The value is "VENDORTAXID", not "VENDORID". Code reading the vendor field must look for
    ''' "VENDORTAXID".
    ''' </summary>
    Public Const TAG_VENDORID As String = "VENDORTAXID"
    Public Const TAG_WEIGHTING As String = "WEIGHTING"
    ''' <summary>
    ''' "ZIP" and TAG_POSTALCODE's "POSTALCODE" are separate element names. A reader expecting one
    ''' will not find the other.
    ''' </summary>
    Public Const TAG_ZIP As String = "ZIP"

    ''' <summary>
    ''' With the minimum of 99 below, the range from 99 to 1000 holds 902 values if both ends are
    ''' inclusive.
    ''' </summary>
    Public Const DD_maxTransactionNumber As Integer = 1000
    ''' <summary>
    ''' This is smaller than the maximum above. Nothing here enforces that order, so a range check
    ''' depends on the two values staying that way round.
    ''' </summary>
    Public Const DD_minTransactionNumber As Integer = 99

    ''' <summary>
    ''' A ready-made document: an XML declaration and an empty IMPORT root element. The doubled
    ''' quotes become single quote characters in the string. The root uses the standard XML Schema
    ''' instance namespace and points noNamespaceSchemaLocation at DDImport.xsd, so its elements
    ''' belong to no namespace.
    ''' </summary>
    Public Const DD_IMPORTSTRING As String = "<?xml version=""1.0"" ?><IMPORT xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xsi:noNamespaceSchemaLocation=""DDImport.xsd""></IMPORT>"

    ''' <summary>
    ''' Matches the root element name inside DD_IMPORTSTRING. If either one changes, the other must
    ''' change with it.
    ''' </summary>
    Public Const DD_IMPORT As String = "IMPORT"
    Public Const DD_TRANSACTION As String = "TRANSACTION"
    ''' <summary>
    ''' Date and time are separate elements here, unlike TAG_DATETIME's single combined element.
    ''' </summary>
    Public Const DD_DATE As String = "DATE"
    Public Const DD_TIME As String = "TIME"
    Public Const DD_TRANSACTIONNUMBER As String = "TRANSACTIONNUMBER"
    Public Const DD_SENDCOUNT As String = "SENDCOUNT"


    Public Const DD_CHECK As String = "CHECK"
    Public Const DD_CHECKNUMBER As String = "CHECKNUMBER"
    Public Const DD_PROFITCENTER As String = "PROFITCENTER"
    Public Const DD_PROFITCENTER_DESC As String = "PROFITCENTER_DESC"
    Public Const DD_COVERCOUNT As String = "COVERCOUNT"
    Public Const DD_CUSTOMERNAME As String = "CUSTOMERNAME"
    ''' <summary>
    ''' Same value as TAG_ORDERID.
    ''' </summary>
    Public Const DD_ORDERID As String = "ORDERID"

    Public Const DD_ORDER As String = "ORDER"
    Public Const DD_PERSONNUMBER As String = "PERSONNUMBER"
    Public Const DD_ITEMCODE As String = "ITEMCODE"
    Public Const DD_ITEMCODE_DESC As String = "ITEMCODE_DESC"
    Public Const DD_ITEMTYPE As String = "ITEMTYPE"
    Public Const DD_ITEMTYPE_DESC As String = "ITEMTYPE_DESC"
    Public Const DD_ITEMPRICE As String = "ITEMPRICE"
    Public Const DD_ITEMQUANTITY As String = "ITEMQUANTITY"
    Public Const DD_ITEMLEVEL As String = "ITEMLEVEL"
    Public Const DD_TOPPINGCOUNT As String = "TOPPINGCOUNT"
    Public Const DD_QUARTER1 As String = "QUARTER1"
    Public Const DD_QUARTER2 As String = "QUARTER2"
    Public Const DD_QUARTER3 As String = "QUARTER3"
    Public Const DD_QUARTER4 As String = "QUARTER4"

    Public Const DD_RECEIPT As String = "RECEIPT"
    Public Const DD_RECEIPTDETAIL As String = "RECEIPTDETAIL"
    Public Const DD_RECEIPTAMOUNT As String = "RECEIPTAMOUNT"
    Public Const DD_RECEIPTTYPE As String = "RECEIPTTYPE"
    Public Const DD_RECEIPTTYPE_DESC As String = "RECEIPTTYPE_DESC"
    Public Const DD_TIPS As String = "TIPS"
    Public Const DD_TAX1 As String = "TAX1"
    Public Const DD_TAX2 As String = "TAX2"
    Public Const DD_TAX3 As String = "TAX3"
    Public Const DD_TAX4 As String = "TAX4"
    Public Const DD_PERSON As String = "PERSON"
    Public Const DD_PERSONNAME As String = "PERSONNAME"

    ''' <summary>
    ''' Pairs with DD_PERSONNUMBER, which names a separate "PERSONNUMBER" element.
    ''' </summary>
    Public Const DD_PAIDBYPERSONNUMBER As String = "PAIDBYPERSONNUMBER"

    Public Const DD_FREQUENT_DINER As String = "FREQUENT_DINER"
    Public Const DD_FIRST_NAME As String = "FIRST_NAME"
    Public Const DD_LAST_NAME As String = "LAST_NAME"
    Public Const DD_CUSTOMER_NUMBER As String = "CUSTOMER_NUMBER"
    Public Const DD_CUSTOMER_UNIQUEID As String = "CUSTOMER_UNIQUEID"
    Public Const DD_BUILDING As String = "BUILDING"
    Public Const DD_STREET As String = "STREET"
    ''' <summary>
    ''' DD_CITY, DD_STATE and DD_EMAIL share their values with TAG_CITY, TAG_STATE and TAG_EMAIL.
    ''' </summary>
    Public Const DD_CITY As String = "CITY"
    Public Const DD_STATE As String = "STATE"
    ''' <summary>
    ''' "ZIPCODE" differs from TAG_ZIP's "ZIP". The two groups use different names for the same kind
    ''' of field.
    ''' </summary>
    Public Const DD_ZIPCODE As String = "ZIPCODE"
    Public Const DD_EMAIL As String = "EMAIL"
    Public Const DD_PHONE As String = "PHONE"
    Public Const DD_EXTENSION As String = "EXTENSION"
    Public Const DD_DELIVERY_NOTE As String = "DELIVERY_NOTE"


    ''MENU EXPORT SCHEMA
    Public Const DD_MENUEXPORT As String = "MENUEXPORT"
    ''' <summary>
    ''' "MENU_ITEM" and DD_MENUITEM's "MENUITEM" differ only by an underscore and name different
    ''' elements.
    ''' </summary>
    Public Const DD_MENU_ITEM As String = "MENU_ITEM"
    Public Const DD_MENUITEM_DESC As String = "MENUITEM_DESC"
    ''' <summary>
    ''' "POS_WINDOW" and DD_POSWINDOW's "POSWINDOW" are also distinct names that differ only by an
    ''' underscore.
    ''' </summary>
    Public Const DD_POS_WINDOW As String = "POS_WINDOW"
    Public Const DD_REGISTER_DEFINITION As String = "REGISTER_DEFINITION"
    Public Const DD_REGISTER_WINDOW As String = "REGISTER_WINDOW"
    Public Const DD_TAX_RATE As String = "TAX_RATE"
    ''' <summary>
    ''' The plural value "TAXRATES" has no underscore, unlike the singular "TAX_RATE" above.
    ''' </summary>
    Public Const DD_TAX_RATES As String = "TAXRATES"
    Public Const DD_POSWINDOW As String = "POSWINDOW"
    Public Const DD_POSWINDOW_DESC As String = "POSWINDOW_DESC"
    Public Const DD_RATE As String = "RATE"
    Public Const DD_TAXDEFINITION As String = "TAXDEFINITION"
    Public Const DD_TAXDEFINITION_DESC As String = "TAXDEFINITION_DESC"
    Public Const DD_TAXSEQUENCE As String = "TAXSEQUENCE"
    Public Const DD_WINDOW_ITEM As String = "WINDOW_ITEM"
    ''' <summary>
    ''' Same value as TAG_MENUITEM.
    ''' </summary>
    Public Const DD_MENUITEM As String = "MENUITEM"

    'Extract menu command
    Public Const DD_ExtractMenuCommand As String = " /TASK_UTL='GETMENU'"
   

    ''' <summary>
    ''' Same value as TAG_PRICE.
    ''' </summary>
    Public Const DD_PRICE As String = "PRICE"
    Public Const DD_MODIFIER_WINDOW As String = "MODIFIER_WINDOW"


    ''' <summary>
    ''' APIs that take milliseconds, such as Sleep or WaitForSingleObject, need this scaled first:
    ''' 15 × 60 × 1000 = 900000.
    ''' </summary>
    Public Const DD_timeoutDuration As Integer = 15 'minutes

    Public Const DD_PROFITSTREAMS As String = "PROFITSTREAMS"
    Public Const DD_DDSUBMENUS As String = "DDSUBMENUS"

    ''' <summary>
    ''' Each value is its constant's name without the leading DD_ prefix. These are names, not
    ''' directory or file paths.
    ''' </summary>
    Public Const DD_DDREQUESTEDIR As String = "DDREQUESTEDIR"
    Public Const DD_DDRESPONSEDIR As String = "DDRESPONSEDIR"
    Public Const DD_DDWINEXEPATH As String = "DDWINEXEPATH"
    ''' <summary>
    ''' The name of a timeout setting. It is not the number itself; the number is DD_timeoutDuration
    ''' above.
    ''' </summary>
    Public Const DD_DDTIMEOUTDURATION As String = "DDTIMEOUTDURATION"

    ''' <summary>
    ''' Ends with a colon but no trailing space, so any text appended follows the colon directly.
    ''' </summary>
    Public Const FAILED_REQUEST As String = "FAILED REQUEST:"

End Module
