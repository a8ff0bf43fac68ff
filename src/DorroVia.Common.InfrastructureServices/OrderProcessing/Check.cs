/*
 * Turns one ADDCHECK element of an order request into a graph of check objects. Each constructor
 * reads its own scalar fields by tag through FieldExtractor. It hands child elements to
 * DataExtractor, whose type arguments name the concrete class to build here (Contact, Delivery,
 * OrderItem, OrderItemModifier, OrderItemKitchenMsg, Payment) and the interface the result is
 * typed as, and it passes the same logger down. Every property has a private setter and is set
 * only in its constructor. Contact, Delivery and Payment also derive display or date values from
 * the fields they read.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using DorroVia.Common.InfrastructureServices.Helpers.Xml;
using SyreRio.Common.Log4Net;

namespace DorroVia.Common.InfrastructureServices.OrderProcessing
{
	/// <summary>
	/// 	<see cref="ICheck" /> read from an ADDCHECK element.
	/// </summary>
	public class Check : ICheck
	{
		public string OrderId { get; private set; }
		public int OrderMode { get; private set; }
		public bool PriceOnly { get; private set; }
		public string ExternalCheckId { get; private set; }
		public string LoginEmployee { get; private set; }
		public int InternalCheckId { get; private set; }
		public int TableNumber { get; private set; }
		public string ReadyMessage { get; private set; }
		public DateTime? ReadyAt { get; private set; }
		public string OrderNote { get; private set; }
		public decimal? OrderModeFee { get; private set; }
		public IContact Contact { get; private set; }
		public IDelivery Delivery { get; private set; }
		public IList<IOrderItem> OrderItems { get; private set; }
		public IList<IPayment> Payments { get; private set; }
		public string OriginalRequest { get; private set; }

		public Check(XmlElement element, ILog logger)
		{
			OrderId = FieldExtractor.String(element, XmlTags.ORDERID, logger);
			OrderMode = FieldExtractor.Int(element, XmlTags.ORDERMODE, logger);
			// PRICEONLY is Y or N, as OrderResult writes it.
			PriceOnly = String.Equals(FieldExtractor.String(element, XmlTags.PRICEONLY, logger), "Y", StringComparison.OrdinalIgnoreCase);
			ExternalCheckId = FieldExtractor.String(element, XmlTags.EXTCHECKID, logger);
			LoginEmployee = FieldExtractor.String(element, XmlTags.LOGINEMPLOYEE, logger);
			InternalCheckId = FieldExtractor.Int(element, XmlTags.INTCHECKID, logger);
			TableNumber = FieldExtractor.Int(element, XmlTags.TABLENUMBER, logger);
			ReadyMessage = FieldExtractor.String(element, XmlTags.READYTIME, logger);
			ReadyAt = FieldExtractor.NullableDateTime(element, XmlTags.READYDATETIME, logger);
			OrderNote = FieldExtractor.String(element, XmlTags.NOTE, logger);
			OrderModeFee = FieldExtractor.NullableDecimal(element, XmlTags.ORDERMODEFEE, logger);
			Contact = DataExtractor<IContact, Contact>.SingleOrDefault(element, XmlTags.CONTACT, logger);
			Delivery = DataExtractor<IDelivery, Delivery>.SingleOrDefault(element, XmlTags.DELIVERY, logger);
			OrderItems = DataExtractor<IOrderItem, OrderItem>.ExtractListFromQuery(element, XmlTags.CheckItemsQuery, logger);
			Payments = DataExtractor<IPayment, Payment>.ExtractListFromQuery(element, XmlTags.CheckPaymentsQuery, logger);
			// OuterXml holds the element's own start and end tags as well as all its children, so
			// this string is the whole check as it arrived, not just its contents.
			OriginalRequest = element.OuterXml;
		}
	}

	/// <summary>
	/// 	<see cref="IContact" /> read from a CONTACT element.
	/// </summary>
	public class Contact : IContact
	{
		public string FirstName { get; private set; }
		public string LastName { get; private set; }
		public string Phone1 { get; private set; }
		public string Phone2 { get; private set; }
		public string Email { get; private set; }
		public string Company { get; private set; }
		public string Department { get; private set; }

		public string FullName
		{
			// Format puts one space between the names and Trim drops it when either name is empty:
			// "Ann" and "Lee" give "Ann Lee", "Ann" with an empty last name gives "Ann", and two
			// empty or null names give an empty string.
			get { return String.Format("{0} {1}", FirstName, LastName).Trim(); }
		}

		public Contact(XmlElement element, ILog logger)
		{
			FirstName = FieldExtractor.String(element, XmlTags.FIRSTNAME, logger);
			LastName = FieldExtractor.String(element, XmlTags.LASTNAME, logger);
			Phone1 = FieldExtractor.String(element, XmlTags.PHONE1, logger);
			Phone2 = FieldExtractor.String(element, XmlTags.PHONE2, logger);
			Email = FieldExtractor.String(element, XmlTags.EMAIL, logger);
			Company = FieldExtractor.String(element, XmlTags.COMPANY, logger);
			Department = FieldExtractor.String(element, XmlTags.DEPT, logger);
		}
	}

	/// <summary>
	/// 	<see cref="IDelivery" /> read from a DELIVERY element.
	/// </summary>
	public class Delivery : IDelivery
	{
		public string DeliveryAcct { get; private set; }
		public string DeliveryNote { get; private set; }
		public string Address1 { get; private set; }
		public string Address2 { get; private set; }
		public string Address3 { get; private set; }
		public string City { get; private set; }
		public string State { get; private set; }
		public string PostalCode { get; private set; }
		public string CrossStreet { get; private set; }

		public string CityState
		{
			// A null or empty State leaves City alone; otherwise a comma and a space join them, so
			// "Springfield" and "IL" give "Springfield, IL".
			get { return String.IsNullOrEmpty(State) ? City : String.Format("{0}, {1}", City, State); }
		}

		public Delivery(XmlElement element, ILog logger)
		{
			DeliveryAcct = FieldExtractor.String(element, XmlTags.DELIVERYACCT, logger);
			DeliveryNote = FieldExtractor.String(element, XmlTags.DELIVERYNOTE, logger);
			Address1 = FieldExtractor.String(element, XmlTags.ADDRESS1, logger);
			Address2 = FieldExtractor.String(element, XmlTags.ADDRESS2, logger);
			Address3 = FieldExtractor.String(element, XmlTags.ADDRESS3, logger);
			City = FieldExtractor.String(element, XmlTags.CITY, logger);
			State = FieldExtractor.String(element, XmlTags.STATE, logger);
			PostalCode = FieldExtractor.String(element, XmlTags.POSTALCODE, logger);
			CrossStreet = FieldExtractor.String(element, XmlTags.CROSSSTREET, logger);
		}
	}

	/// <summary>
	/// 	<see cref="IOrderItem" /> read from an ADDITEM element.
	/// </summary>
	public class OrderItem : IOrderItem
	{
		public int ItemId { get; private set; }
		public int? Quantity { get; private set; }
		public int? PriceId { get; private set; }
		public decimal? Price { get; private set; }
		public string ForWho { get; private set; }
		public IList<IOrderItemModifier> Modifiers { get; private set; }
		public IList<IOrderItemKitchenMsg> KitchenMessages { get; private set; }

		public OrderItem(XmlElement element, ILog logger)
		{
			ItemId = FieldExtractor.Int(element, XmlTags.ITEMID, logger);
			Quantity = FieldExtractor.NullableInt(element, XmlTags.QTY, logger);
			PriceId = FieldExtractor.NullableInt(element, XmlTags.PRICEID, logger);
			Price = FieldExtractor.NullableDecimal(element, XmlTags.PRICE, logger);
			ForWho = FieldExtractor.String(element, XmlTags.FOR, logger);
			// Each MODITEM becomes an OrderItemModifier, which in turn reads its own MODMOD
			// children, so the whole modifier tree under an item is built during this one
			// constructor call.
			Modifiers = DataExtractor<IOrderItemModifier, OrderItemModifier>.ExtractListFromQuery(element, XmlTags.MODITEM, logger);
			KitchenMessages = DataExtractor<IOrderItemKitchenMsg, OrderItemKitchenMsg>.ExtractListFromQuery(element, XmlTags.KITCHENMSG, logger);
		}
	}

	/// <summary>
	/// 	<see cref="IOrderItemModifier" /> read from a MODITEM element, or a MODMOD nested in one.
	/// </summary>
	public class OrderItemModifier : IOrderItemModifier
	{
		public int ModifierItemId { get; private set; }
		public int ModifierGroupId { get; private set; }
		public int ModifierCode { get; private set; }
		public decimal? Price { get; private set; }
		public IList<IOrderItemModifier> Modifiers { get; private set; }

		public OrderItemModifier(XmlElement element, ILog logger)
		{
			ModifierItemId = FieldExtractor.Int(element, XmlTags.ITEMID, logger);
			ModifierGroupId = FieldExtractor.Int(element, XmlTags.MODGROUPID, logger);
			ModifierCode = FieldExtractor.Int(element, XmlTags.MODCODE, logger);
			Price = FieldExtractor.NullableDecimal(element, XmlTags.PRICE, logger);
			// MODMOD elements are parsed by this same constructor, so each one reads ITEMID,
			// MODGROUPID, MODCODE and PRICE and then looks for MODMOD under itself. The nesting
			// depth follows the XML, and the recursion stops at a modifier that has no MODMOD.
			Modifiers = DataExtractor<IOrderItemModifier, OrderItemModifier>.ExtractListFromQuery(element, XmlTags.MODMOD, logger);
		}
	}

	/// <summary>
	/// 	<see cref="IOrderItemKitchenMsg" />: the text of a KITCHENMSG element.
	/// </summary>
	public class OrderItemKitchenMsg : IOrderItemKitchenMsg
	{
		public string Message { get; private set; }

		public OrderItemKitchenMsg(XmlElement element, ILog logger)
		{
			// InnerText joins the text of every descendant of the KITCHENMSG element, and Trim
			// removes the whitespace that indented XML leaves around it, so "  No onions " is
			// stored as "No onions".
			Message = element.InnerText.Trim();
		}
	}

	/// <summary>
	/// 	<see cref="IPayment" /> read from an ADDTENDER element.
	/// </summary>
	public class Payment : IPayment
	{
		public string CardAccount { get; private set; }
		public string ExpirationDate { get; private set; }
		public decimal? Amount { get; private set; }
		public decimal? Tip { get; private set; }
		public string TenderType { get; private set; }
		public string PaymentReferenceId { get; private set; }
		public bool IsPreauthorized { get; private set; }
		public string AuthorizationCode { get; private set; }
		public int TenderId { get; private set; }

		/// <summary>
		/// EXPDATE as MMYY gives the last day of that month; any other form gives null.
		/// </summary>
		public DateTime? ParsedExpirationDate
		{
			get
			{
				// The string must be exactly four characters, both halves must parse as whole
				// numbers, and the month must be 1 to 12. Null, "1325" or a five-character "02/25"
				// give null rather than reaching the DateTime constructor.
				int month, year;
				if (ExpirationDate == null || ExpirationDate.Length != 4
					|| !Int32.TryParse(ExpirationDate.Substring(0, 2), out month) || month < 1 || month > 12
					|| !Int32.TryParse(ExpirationDate.Substring(2, 2), out year))
				{
					return null;
				}
				// The two-digit year is read as 20YY. Stepping to the first of the next month and
				// then back one day finds the last day of any month: "0224" gives 29 Feb 2024, and
				// "1225" gives 31 Dec 2025.
				return new DateTime(2000 + year, month, 1).AddMonths(1).AddDays(-1);
			}
		}

		public Payment(XmlElement element, ILog logger)
		{
			TenderId = FieldExtractor.Int(element, XmlTags.TENDERID, logger);
			Amount = FieldExtractor.NullableDecimal(element, XmlTags.AMOUNT, logger);
			Tip = FieldExtractor.NullableDecimal(element, XmlTags.TIP, logger);
			CardAccount = FieldExtractor.String(element, XmlTags.CARDID, logger);
			ExpirationDate = FieldExtractor.String(element, XmlTags.EXPDATE, logger);
			AuthorizationCode = FieldExtractor.String(element, XmlTags.AUTHCODE, logger);
			// The match ignores case, so "y" or "Y" marks the tender preauthorized; "N", an empty
			// value or any other text gives false.
			IsPreauthorized = String.Equals(FieldExtractor.String(element, XmlTags.PREAUTHORIZED, logger), "Y", StringComparison.OrdinalIgnoreCase);
			TenderType = FieldExtractor.String(element, XmlTags.TENDERTYPE, logger);
			PaymentReferenceId = FieldExtractor.String(element, XmlTags.REFID, logger);
		}
	}
}
