using System;
using System.Collections.Generic;
using System.Xml;
using DorroVia.Common.InfrastructureServices.Helpers.Xml;
using SyreRio.Common.Log4Net;

namespace DorroVia.Common.InfrastructureServices.OrderProcessing
{
	/// <summary>
	/// 	<see cref="IOrderRequest" /> read from a POSREQUEST element.
	/// </summary>
	public class OrderRequest : IOrderRequest
	{
		public IList<ICheck> Checks { get; private set; }

		/// <summary>
		/// A null element (no POSREQUEST root) gives no checks.
		/// </summary>
		public OrderRequest(XmlElement element, ILog logger)
		{
			Checks = (element == null ? null : DataExtractor<ICheck, Check>.ExtractListFromQuery(element, XmlTags.OrderChecksQuery, logger))
				?? new List<ICheck>();
		}

		public ICheck Lookup(string orderId)
		{
			foreach (var check in Checks)
			{
				if (String.Equals(check.OrderId, orderId)) return check;
			}
			return null;
		}
	}
}
