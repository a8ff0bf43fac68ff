/*
 * Checks the order service both ways: Deserialize turns POSREQUEST or bare ADDCHECK text into
 * checks with contact, delivery, items, modifiers, kitchen messages and payments, and
 * OrderResult.Serialize writes CheckResults built from those checks back as a POSRESPONSE
 * document. The serialized text is reread with XmlDocument and XPath, so element names and
 * attributes are checked rather than exact text. Each test takes a fresh logger from
 * TestLog.Start, so its log assertions see only its own events.
 */
using System.Xml;
using DorroVia.Common.InfrastructureServices.OrderProcessing;
using Xunit;

namespace DorroVia.Common.InfrastructureServices.Tests
{
	public class OrderProcessingTests
	{
		/// <summary>
		/// A-1 carries contact, delivery, a modifier with its own nested modifier, a kitchen
		/// message and a preauthorized tender; B-2 has only PRICEONLY, INTCHECKID and one bare
		/// item.
		/// </summary>
		private const string TwoChecks =
			"<POSREQUEST><CHECKREQUESTS>" +
			"<ADDCHECK ORDERID='A-1' EXTCHECKID='77' ORDERMODE='3' PRICEONLY='N' TABLENUMBER='12' NOTE='ring bell' ORDERMODEFEE='2.50'>" +
			"<CONTACT FIRSTNAME='Ann' LASTNAME='Lee' PHONE1='555-0101' EMAIL='ann@example.com'/>" +
			"<DELIVERY ADDRESS1='1 Main St' CITY='Springfield' STATE='IL' POSTALCODE='62701'/>" +
			"<ITEMREQUESTS>" +
			"<ADDITEM ITEMID='1001' QTY='2' PRICE='5.25' FOR='Ann'>" +
			"<MODITEM ITEMID='2001' MODGROUPID='10' MODCODE='1' PRICE='0.75'><MODMOD ITEMID='3001' MODGROUPID='20'/></MODITEM>" +
			"<KITCHENMSG> no onions </KITCHENMSG>" +
			"</ADDITEM>" +
			"<ADDITEM ITEMID='1002'/>" +
			"</ITEMREQUESTS>" +
			"<PAYMENTREQUESTS><ADDTENDER TENDERID='4' AMOUNT='13.25' TIP='2.00' CARDID='4111111111111111' EXPDATE='1229' PREAUTHORIZED='Y'/></PAYMENTREQUESTS>" +
			"</ADDCHECK>" +
			"<ADDCHECK ORDERID='B-2' EXTCHECKID='78' PRICEONLY='Y' INTCHECKID='40001'><ITEMREQUESTS><ADDITEM ITEMID='1003'/></ITEMREQUESTS></ADDCHECK>" +
			"</CHECKREQUESTS></POSREQUEST>";

		[Fact]
		public void BareAddCheckIsReadAsARequestOfOneCheck()
		{
			// Leading spaces and the missing POSREQUEST and CHECKREQUESTS wrappers are accepted;
			// no CONTACT gives a null Contact, while no PAYMENTREQUESTS gives an empty, non-null
			// Payments list.
			var request = new Service(TestLog.Start()).Deserialize("  <ADDCHECK ORDERID='X9' EXTCHECKID='5'><ITEMREQUESTS><ADDITEM ITEMID='7' QTY='1'/></ITEMREQUESTS></ADDCHECK>", null);

			var check = Assert.Single(request.Checks);
			Assert.Equal("X9", check.OrderId);
			Assert.Equal(7, Assert.Single(check.OrderItems).ItemId);
			Assert.Null(check.Contact);
			Assert.Empty(check.Payments);
		}

		[Fact]
		public void PosRequestGivesEachCheckWithItsValuesAndLookupFindsItByOrderId()
		{
			var request = new Service(TestLog.Start()).Deserialize(TwoChecks, null);

			Assert.Equal(2, request.Checks.Count);
			var check = request.Lookup("A-1");
			// Lookup returns the very object held in Checks.
			Assert.Same(request.Checks[0], check);
			Assert.Equal("77", check.ExternalCheckId);
			Assert.Equal(3, check.OrderMode);
			Assert.False(check.PriceOnly);
			Assert.Equal(12, check.TableNumber);
			Assert.Equal("ring bell", check.OrderNote);
			Assert.Equal(2.50M, check.OrderModeFee);
			// FullName joins FIRSTNAME and LASTNAME with a space, and CityState joins CITY and
			// STATE with a comma, giving "Springfield, IL".
			Assert.Equal("Ann Lee", check.Contact.FullName);
			Assert.Equal("ann@example.com", check.Contact.Email);
			Assert.Equal("Springfield, IL", check.Delivery.CityState);
			Assert.Equal("62701", check.Delivery.PostalCode);

			var item = check.OrderItems[0];
			Assert.Equal(2, item.Quantity);
			Assert.Equal(5.25M, item.Price);
			Assert.Equal("Ann", item.ForWho);
			// The KITCHENMSG text " no onions " is returned trimmed.
			Assert.Equal("no onions", Assert.Single(item.KitchenMessages).Message);
			var modifier = Assert.Single(item.Modifiers);
			Assert.Equal(2001, modifier.ModifierItemId);
			Assert.Equal(10, modifier.ModifierGroupId);
			Assert.Equal(0.75M, modifier.Price);
			Assert.Equal(3001, Assert.Single(modifier.Modifiers).ModifierItemId);
			// Item 1002 has no QTY attribute, so its Quantity is null rather than 0.
			Assert.Null(check.OrderItems[1].Quantity);

			var payment = Assert.Single(check.Payments);
			Assert.Equal(4, payment.TenderId);
			Assert.Equal(13.25M, payment.Amount);
			Assert.Equal(2.00M, payment.Tip);
			Assert.True(payment.IsPreauthorized);
			// EXPDATE '1229' is read as month 12 of 2029 and becomes the last day of that month,
			// 2029-12-31.
			Assert.Equal(new System.DateTime(2029, 12, 31), payment.ParsedExpirationDate);

			var second = request.Lookup("B-2");
			Assert.True(second.PriceOnly);
			Assert.Equal(40001, second.InternalCheckId);
			// An order id with no matching check gives null rather than an exception.
			Assert.Null(request.Lookup("C-3"));
		}

		[Fact]
		public void EmptyRequestGivesNothingAndLogsAnError()
		{
			var service = new Service(TestLog.Start());

			// Empty text gives a null request and one ERROR event instead of an exception.
			Assert.Null(service.Deserialize("", null));
			Assert.Single(TestLog.Lines("ERROR"));
		}

		[Fact]
		public void ResultsWriteEachCheckWithTotalsErrorCountsMessagesAndItems()
		{
			var request = new Service(TestLog.Start()).Deserialize(TwoChecks, null);
			var result = new OrderResult();
			// The writer trims InternalCheckId, so " 40002 " comes out as "40002" below.
			var first = new CheckResult(request.Checks[0]) { InternalCheckId = " 40002 ", TotalAmount = 14.2M, SubtotalAmount = 13M, TaxAmount = 1.2M };
			first.LogMessages.AddMessage("Check Added");
			first.DebugMessages.AddMessage("Terminal Ready", "D10");
			// Two ItemError messages and one added without a type give ITEMERRORS 2, TENDERERRORS
			// 0 and SYSTEMERRORS 1, while the ERRORS COUNT of 3 counts all of them.
			first.ErrorMessages.AddMessage(ErrorType.ItemError, "Item 1002 Not Found", "3E8");
			first.ErrorMessages.AddMessage(ErrorType.ItemError, "Modifier Missing");
			first.ErrorMessages.AddMessage("POS Offline");
			result.Checks.Add(first);
			// This result sets nothing, so its INTCHECKID 40001 comes from the request and no
			// POSCHECKTOTAL is written.
			result.Checks.Add(new CheckResult(request.Checks[1]));

			var document = new XmlDocument();
			document.LoadXml(result.Serialize());

			var checks = document.SelectNodes("POSRESPONSE/CHECKRESPONSES/ADDCHECK");
			Assert.Equal(2, checks.Count);
			var check = (XmlElement)checks[0];
			Assert.Equal("A-1", check.GetAttribute("ORDERID"));
			Assert.Equal("77", check.GetAttribute("EXTCHECKID"));
			Assert.Equal("40002", check.GetAttribute("INTCHECKID"));
			Assert.Equal("N", check.GetAttribute("PRICEONLY"));
			Assert.Equal(14.2M, decimal.Parse(check.GetAttribute("POSCHECKTOTAL")));
			Assert.Equal("2", check.GetAttribute("ITEMERRORS"));
			Assert.Equal("0", check.GetAttribute("TENDERERRORS"));
			Assert.Equal("1", check.GetAttribute("SYSTEMERRORS"));

			Assert.Equal("1", ((XmlElement)check.SelectSingleNode("LOGS")).GetAttribute("COUNT"));
			Assert.EndsWith(" Check Added", ((XmlElement)check.SelectSingleNode("LOGS/LOG")).GetAttribute("TEXT"));
			Assert.EndsWith(" D10: Terminal Ready", ((XmlElement)check.SelectSingleNode("DEBUGS/DEBUG")).GetAttribute("TEXT"));
			Assert.Equal("3", ((XmlElement)check.SelectSingleNode("ERRORS")).GetAttribute("COUNT"));
			var error = (XmlElement)check.SelectSingleNode("ERRORS/ERROR");
			Assert.Equal("3E8", error.GetAttribute("ERRNUM"));
			// The code passed in goes to ERRNUM unchanged, and TEXT is the ERRORDATETIME value, a
			// space and the message.
			Assert.Equal(error.GetAttribute("ERRORDATETIME") + " Item 1002 Not Found", error.GetAttribute("TEXT"));

			var items = check.SelectNodes("ITEMREQUESTS/ADDITEM");
			Assert.Equal(2, items.Count);
			Assert.Equal("1001", ((XmlElement)items[0]).GetAttribute("ITEMID"));
			Assert.Equal("2001", ((XmlElement)items[0].SelectSingleNode("MODITEM")).GetAttribute("ITEMID"));
			// Item 1002 had no PRICE in the request, so none is written.
			Assert.False(((XmlElement)items[1]).HasAttribute("PRICE"));

			var second = (XmlElement)checks[1];
			Assert.Equal("40001", second.GetAttribute("INTCHECKID"));
			Assert.Equal("Y", second.GetAttribute("PRICEONLY"));
			Assert.False(second.HasAttribute("POSCHECKTOTAL"));
		}
	}
}
