/*
 * Read-only view of one parsed check: header values, contact and delivery details, item and
 * payment lists, and an OriginalRequest string.
 */
using System;
using System.Collections.Generic;

namespace DorroVia.Common.InfrastructureServices.OrderProcessing
{
	/// <summary>
	/// 	<see cref="ICheck" />
	/// </summary>
	public interface ICheck
	{
		string OrderId { get; }
		int OrderMode { get; }
		bool PriceOnly { get; }
		string ExternalCheckId { get; }
		string LoginEmployee { get; }
		int InternalCheckId { get; }
		int TableNumber { get; }
		string ReadyMessage { get; }
		/// <summary>
		/// ReadyAt and OrderModeFee are nullable, so an absent value stays distinct from a default
		/// DateTime or zero fee.
		/// </summary>
		DateTime? ReadyAt { get; }
		string OrderNote { get; }
		decimal? OrderModeFee { get; }

		IContact Contact { get; }
		IDelivery Delivery { get; }
		IList<IOrderItem> OrderItems { get; }
		IList<IPayment> Payments { get; }
		string OriginalRequest { get; }
	}
}
