/*
 * Collects per-check results and renders them as one POSRESPONSE XML string. Callers fill Checks
 * and then call Serialize, which writes one ADDCHECK element under CHECKRESPONSES for each check,
 * in list order. Identifiers, the price-only flag and amounts become attributes; the log, debug
 * and error message elements become children, followed by per-category error counts. When a check
 * has items, an ITEMREQUESTS block lists each item and its modifiers.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using DorroVia.Common.InfrastructureServices.Helpers.Xml;

namespace DorroVia.Common.InfrastructureServices.OrderProcessing
{
	/// <summary>
	///     <see cref="Order" /> Specific As Defined By <see cref="IOrderResult" />
	/// </summary>
	public class OrderResult : IOrderResult
	{
		/// <summary>
		///     <see cref="IOrderResult" />
		/// </summary>
		public IList<ICheckResult> Checks { get; private set; }

		#region IOrderResult Members

		/// <summary>
		/// 	<see cref="IOrderResult" />
		/// </summary>
		public OrderResult()
		{
			// Starts empty, so Serialize with no checks still yields a POSRESPONSE holding an
			// empty CHECKRESPONSES element.
			Checks = new List<ICheckResult>();
		}

		/// <summary>
		///     <see cref="IOrderResult" />
		/// </summary>
		public string Serialize()
		{
			// Every node below, including those the message collections build, is created from
			// this one document, because AppendChild rejects nodes owned by a different document.
			var xmlDocument = new XmlDocument();

			var posResponseElement = xmlDocument.CreateElement(XmlTags.POSRESPONSE);

			var checkResponsesElement = xmlDocument.CreateElement(XmlTags.CHECKRESPONSES);
			posResponseElement.AppendChild(checkResponsesElement);

			foreach (var orderResponse in Checks)
			{
				var addCheckElement = xmlDocument.CreateElement(XmlTags.ADDCHECK);
				addCheckElement.SetAttribute(XmlTags.ORDERID, orderResponse.OrderId);
				addCheckElement.SetAttribute(XmlTags.EXTCHECKID, orderResponse.ExternalCheckId);
				// An empty or null internal id is left off; a present one is trimmed, so " 42 " is
				// written as "42".
				if (!String.IsNullOrEmpty(orderResponse.InternalCheckId))
				{
					addCheckElement.SetAttribute(XmlTags.INTCHECKID, orderResponse.InternalCheckId.Trim());
				}
				// A null PriceOnly omits the attribute; true writes Y and false writes N.
				if (orderResponse.PriceOnly != null)
				{
					addCheckElement.SetAttribute(XmlTags.PRICEONLY, orderResponse.PriceOnly.Value ? "Y" : "N");
				}
				// Each amount is written only when set, independently of the others, using F2 in
				// the current culture, so 12.5 becomes 12.50.
				if (orderResponse.TotalAmount != null)
				{
					// NOTE! Subtotal And Tax Should Have Been Set If Total Has Been Provided, So Don't Rush To Error On Their Non-Prescence
					addCheckElement.SetAttribute(XmlTags.POSCHECKTOTAL, String.Format("{0:F2}", orderResponse.TotalAmount.Value));
				}
				if (orderResponse.SubtotalAmount != null)
				{
					addCheckElement.SetAttribute(XmlTags.POSCHECKSUBTOTAL, String.Format("{0:F2}", orderResponse.SubtotalAmount.Value));
				}
				if (orderResponse.TaxAmount != null)
				{
					addCheckElement.SetAttribute(XmlTags.POSCHECKTAX, String.Format("{0:F2}", orderResponse.TaxAmount.Value));
				}

				var errorMessages = orderResponse.ErrorMessages;

				addCheckElement.AppendChild(orderResponse.LogMessages.Serialize(xmlDocument));
				addCheckElement.AppendChild(orderResponse.DebugMessages.Serialize(xmlDocument));
				addCheckElement.AppendChild(errorMessages.Serialize(xmlDocument));
				// Counts are written as plain integers, so three item errors give ITEMERRORS="3".
				addCheckElement.SetAttribute(XmlTags.ITEMERRORS, String.Format("{0}", errorMessages.GetCategoryCount(ErrorType.ItemError)));
				addCheckElement.SetAttribute(XmlTags.TENDERERRORS, String.Format("{0}", errorMessages.GetCategoryCount(ErrorType.TenderError)));
				addCheckElement.SetAttribute(XmlTags.SYSTEMERRORS, String.Format("{0}", errorMessages.GetCategoryCount(ErrorType.SystemError)));

				// Child order under ADDCHECK follows append order: the log, debug and error
				// elements come first, then ITEMREQUESTS.
				checkResponsesElement.AppendChild(addCheckElement);

				// A null or empty Items list writes no ITEMREQUESTS element at all.
				if (orderResponse.Items != null && orderResponse.Items.Count > 0)
				{
					var itemRequestsElement = xmlDocument.CreateElement(XmlTags.ITEMREQUESTS);
					addCheckElement.AppendChild(itemRequestsElement);

					foreach (var orderItem in orderResponse.Items)
					{
						var addItemElement = xmlDocument.CreateElement(XmlTags.ADDITEM);
						itemRequestsElement.AppendChild(addItemElement);

						addItemElement.SetAttribute(XmlTags.ITEMID, String.Format("{0}", orderItem.ItemId));
						// A null price and a zero price are treated alike and omitted, so
						// PRICE="0.00" is never written.
						if (orderItem.Price != null && orderItem.Price.Value != 0M)
						{
							addItemElement.SetAttribute(XmlTags.PRICE, String.Format("{0:F2}", orderItem.Price.Value));
						}

						if (orderItem.Modifiers != null && orderItem.Modifiers.Count > 0)
						{
							// Each modifier becomes a MODITEM child of its ADDITEM and follows the
							// same null-or-zero price rule.
							foreach (var itemModifier in orderItem.Modifiers)
							{
								var modItemElement = xmlDocument.CreateElement(XmlTags.MODITEM);
								addItemElement.AppendChild(modItemElement);
								modItemElement.SetAttribute(XmlTags.ITEMID, String.Format("{0}", itemModifier.ModifierItemId));
								if (itemModifier.Price != null && itemModifier.Price.Value != 0M)
								{
									modItemElement.SetAttribute(XmlTags.PRICE, String.Format("{0:F2}", itemModifier.Price.Value));
								}
							}
						}
					}
				}
			}

			// The root is attached only after its subtree is complete; no XML declaration is
			// added, so OuterXml begins at the POSRESPONSE tag.
			xmlDocument.AppendChild(posResponseElement);

			return xmlDocument.OuterXml;
		}

		#endregion
	}
}
