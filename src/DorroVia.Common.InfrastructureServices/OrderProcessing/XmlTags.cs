/*
 * Shared tag and attribute names for the POS request and response XML, plus XPath strings built
 * from them. XmlDocument matches names case-sensitively, so changing a value changes the wire
 * format for every reader and writer using it. OrderResult.Serialize writes response elements with
 * these names, and Service.Deserialize uses ADDCHECK, POSREQUEST and CHECKREQUESTS to wrap a bare
 * check. Each constant's value equals its name except ERRDATETIME and REVENUECENTER.
 */
using System;

namespace DorroVia.Common.InfrastructureServices.OrderProcessing
{
	/// <summary>
	/// 	<see cref="XmlTags" />
	/// </summary>
	public static class XmlTags
	{
		#region Generic Tags

		/// <summary>
		/// Service.Deserialize also matches this value case-insensitively at the start of its input
		/// to detect a bare check that needs wrapping.
		/// </summary>
		public const string ADDCHECK = "ADDCHECK";
		public const string ADDITEM = "ADDITEM";
		public const string ADDRESS1 = "ADDRESS1";
		public const string ADDRESS2 = "ADDRESS2";
		public const string ADDRESS3 = "ADDRESS3";
		public const string ADDTENDER = "ADDTENDER";
		public const string AMOUNT = "AMOUNT";
		public const string AUTHCODE = "AUTHCODE";
		public const string CARDID = "CARDID";
		public const string CHECK = "CHECK";
		public const string CHECKCLOSEDAT = "CHECKCLOSEDAT";
		public const string CHECKOPENEDAT = "CHECKOPENEDAT";
		public const string CHECKS = "CHECKS";
		public const string CHECKREQUESTS = "CHECKREQUESTS";
		public const string CHECKRESPONSES = "CHECKRESPONSES";
		public const string CITY = "CITY";
		public const string COMPANY = "COMPANY";
		public const string COMPLETETOTAL = "COMPLETETOTAL";
		public const string CONTACT = "CONTACT";
		public const string CROSSSTREET = "CROSSSTREET";
		public const string DEBUG = "DEBUG";
		public const string DEBUGS = "DEBUGS";
		public const string DELETED = "DELETED";
		public const string DELIVERY = "DELIVERY";
		public const string DELIVERYACCT = "DELIVERYACCT";
		public const string DELIVERYNOTE = "DELIVERYNOTE";
		public const string DEPT = "DEPT";
		public const string DESC = "DESC";
		public const string DISCOUNT = "DISCOUNT";
		public const string DISCOUNTS = "DISCOUNTS";
		public const string DISP_NAME = "DISP_NAME";
		public const string EMAIL = "EMAIL";
		public const string EMPLOYEE = "EMPLOYEE";
		public const string EMPLOYEEID = "EMPLOYEEID";
		public const string EMPLOYEECHECKNAME = "EMPLOYEECHECKNAME";
		public const string ENTRIES = "ENTRIES";
		public const string ENTRY = "ENTRY";
		public const string ENTRYTYPE = "ENTRYTYPE";
		/// <summary>
		/// The name differs from the value: ERRDATETIME writes ERRORDATETIME, the same text as
		/// DiagnosticMessageXmlTags.ERRORDATETIME.
		/// </summary>
		public const string ERRDATETIME = "ERRORDATETIME";
		public const string ERROR = "ERROR";
		public const string ERRORS = "ERRORS";
		public const string ERRNUM = "ERRNUM";
		public const string EXPDATE = "EXPDATE";
		public const string EXTCHECKID = "EXTCHECKID";
        public const string EXTREQUESTID = "EXTREQUESTID";
		public const string EXTTERMID = "EXTTERMID";
		public const string FIRSTNAME = "FIRSTNAME";
		public const string FOR = "FOR";
		public const string GETACTIVEEMPLOYEES = "GETACTIVEEMPLOYEES";
		public const string GETCHECKDETAILS = "GETCHECKDETAILS";
        public const string GETTABLES = "GETTABLES";
        public const string GETOPENCHECKSONTABLE = "GETOPENCHECKSONTABLE";
        public const string GETCLOSEDCHECKS = "GETCLOSEDCHECKS";
		public const string GUESTCOUNT = "GUESTCOUNT";
		public const string ID = "ID";
		public const string INTCHECKID = "INTCHECKID";
		public const string ITEMERRORS = "ITEMERRORS";
		public const string ITEMID = "ITEMID";
		public const string ITEMREQUESTS = "ITEMREQUESTS";
		public const string JOBID = "JOBID";
		public const string JOBNAME = "JOBNAME";
		public const string KITCHENMSG = "KITCHENMSG";
		public const string LASTNAME = "LASTNAME";
		/// <summary>
		/// LOG, DEBUG, ERROR, TEXT and ERRNUM duplicate values in DiagnosticMessageXmlTags; editing
		/// one copy leaves the other unchanged.
		/// </summary>
		public const string LOG = "LOG";
		public const string LOGINEMPLOYEE = "LOGINEMPLOYEE";
		public const string LOGS = "LOGS";
		public const string MODCODE = "MODCODE";
		public const string MODGROUPID = "MODGROUPID";
		public const string MODITEM = "MODITEM";
		public const string MODMOD = "MODMOD";
		public const string NOTE = "NOTE";
		public const string NUM_SEATS = "NUM_SEATS";
		public const string ORDERID = "ORDERID";
		public const string ORDERMODE = "ORDERMODE";
		public const string ORDERMODEFEE = "ORDERMODEFEE";
		public const string PARENTENTRY = "PARENTENTRY";
		public const string PAYMENTREQUESTS = "PAYMENTREQUESTS";
		public const string PAYMENT = "PAYMENT";
		public const string PAYMENTS = "PAYMENTS";
		public const string PHONE1 = "PHONE1";
		public const string PHONE2 = "PHONE2";
		public const string POSCHECKSUBTOTAL = "POSCHECKSUBTOTAL";
		public const string POSCHECKTAX = "POSCHECKTAX";
		public const string POSCHECKTOTAL = "POSCHECKTOTAL";
		public const string POSREQUEST = "POSREQUEST";
		public const string POSRESPONSE = "POSRESPONSE";
		public const string POSTALCODE = "POSTALCODE";
		public const string PREAUTHORIZED = "PREAUTHORIZED";
		public const string PRICE = "PRICE";
		public const string PRICEID = "PRICEID";
		public const string PRICEONLY = "PRICEONLY";
		public const string PRINTCOUNT = "PRINTCOUNT";
		/// <summary>
		/// QTY and QUANTITY are distinct names; XPath matches exactly, so a query for one never
		/// finds the other.
		/// </summary>
		public const string QTY = "QTY";
		public const string QUANTITY = "QUANTITY";
		/// <summary>
		/// READYDATETIME and READYTIME are likewise separate names, not aliases.
		/// </summary>
		public const string READYDATETIME = "READYDATETIME";
		public const string READYTIME = "READYTIME";
		public const string REFERENCE = "REFERENCE";
		public const string REFID = "REFID";
		/// <summary>
		/// The value is the short form REVCENTER, not the constant's name.
		/// </summary>
		public const string REVENUECENTER = "REVCENTER";
		public const string SERVICECHARGES = "SERVICECHARGES";
		public const string STATE = "STATE";
		public const string SUBTOTAL = "SUBTOTAL";
		public const string SYSTEMERRORS = "SYSTEMERRORS";
		public const string TABLE = "TABLE";
		public const string TAX = "TAX";
		public const string TABLENUMBER = "TABLENUMBER";
		public const string TENDERERRORS = "TENDERERRORS";
		public const string TENDERID = "TENDERID";
		public const string TENDERTYPE = "TENDERTYPE";
		public const string TEXT = "TEXT";
		public const string TIP = "TIP";
		public const string USERID = "USERID";
		public const string VOIDED = "VOIDED";

		#endregion

		#region Semantic Tags

		/// <summary>
		/// 	<see cref="OrderChecksQuery" />
		/// </summary>
		public static string OrderChecksQuery
		{
			// Each query property is rebuilt from the constants on every get, so renaming a tag
			// also updates its query.
			get
			{
				// Relative path CHECKREQUESTS/ADDCHECK, meant to run from a POSREQUEST element;
				// run from the document node it matches nothing, since CHECKREQUESTS is not the
				// root.
				return String.Format("{0}/{1}", CHECKREQUESTS, ADDCHECK);
			}
		}

		/// <summary>
		/// 	<see cref="AbsoluteChecksQuery" />
		/// </summary>
		public static string AbsoluteChecksQuery
		{
			get
			{
				// Rooted at POSREQUEST, so it works from the XmlDocument itself; from a POSREQUEST
				// element it finds nothing, because that element has no POSREQUEST child.
				return String.Format("{0}/{1}/{2}", POSREQUEST, CHECKREQUESTS, ADDCHECK);
			}
		}

		/// <summary>
		/// 	<see cref="CheckItemsQuery" />
		/// </summary>
		public static string CheckItemsQuery
		{
			get
			{
				// ITEMREQUESTS/ADDITEM, the same nesting OrderResult.Serialize writes inside each
				// ADDCHECK, evaluated relative to the node it is run from.
				return String.Format("{0}/{1}", ITEMREQUESTS, ADDITEM);
			}
		}

		/// <summary>
		/// 	<see cref="CheckPaymentsQuery" />
		/// </summary>
		public static string CheckPaymentsQuery
		{
			get
			{
				// Relative path that matches ADDTENDER elements inside a PAYMENTREQUESTS child of
				// the context node; other nesting returns an empty list.
				return String.Format("{0}/{1}", PAYMENTREQUESTS, ADDTENDER);
			}
		}

		#endregion
	}
}
