/*
 * Starts the result of one check by copying its order id, external id, internal id, price-only
 * flag and items, and by opening empty log, debug and error lists. The totals, tax and subtotal
 * stay null until set through their public setters.
 */
using System.Collections.Generic;

namespace DorroVia.Common.InfrastructureServices.OrderProcessing
{
	/// <summary>
	/// 	<see cref="ICheckResult" /> of one check, made from that check.
	/// </summary>
	public class CheckResult : ICheckResult
	{
		public LogDiagnosticMessages LogMessages { get; private set; }
		public DebugDiagnosticMessages DebugMessages { get; private set; }
		public ErrorDiagnosticMessages ErrorMessages { get; private set; }
		public string OrderId { get; set; }
		public string ExternalCheckId { get; private set; }
		public string InternalCheckId { get; set; }
		public bool? PriceOnly { get; set; }
		public decimal? TotalAmount { get; set; }
		public decimal? TaxAmount { get; set; }
		public decimal? SubtotalAmount { get; set; }
		public IList<IOrderItem> Items { get; private set; }

		public CheckResult(ICheck check)
		{
			LogMessages = new LogDiagnosticMessages();
			DebugMessages = new DebugDiagnosticMessages();
			ErrorMessages = new ErrorDiagnosticMessages();
			OrderId = check.OrderId;
			ExternalCheckId = check.ExternalCheckId;
			// Zero counts as no internal id, so InternalCheckId stays null; 57 becomes "57".
			if (check.InternalCheckId != 0)
			{
				InternalCheckId = check.InternalCheckId.ToString();
			}
			PriceOnly = check.PriceOnly;
			Items = check.OrderItems;
		}
	}
}
