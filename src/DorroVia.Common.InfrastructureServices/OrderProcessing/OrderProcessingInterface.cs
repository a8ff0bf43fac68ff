/*
 * Read-only contracts for a parsed order request, which lists checks and looks one up by order id,
 * and for its parts: items with modifiers and kitchen messages, and payments. A result contract
 * collects check results and turns them back into text.
 */
using System;
using System.Collections.Generic;

namespace DorroVia.Common.InfrastructureServices.OrderProcessing
{

    public interface IOrderRequest
    {
        IList<ICheck> Checks { get; }
        ICheck Lookup(string orderId);
    }

    public interface IOrderItemModifier
    {
        int ModifierItemId { get; }
        int ModifierGroupId { get; }
        int ModifierCode { get; }
        decimal? Price { get; }
        /// <summary>
        /// Modifiers can nest here, so walking a full modifier tree means recursing through this
        /// list.
        /// </summary>
        IList<IOrderItemModifier> Modifiers { get; }
    }

    public interface IOrderItemKitchenMsg
    {
        string Message { get; }
    }

    public interface IOrderItem
    {
        int ItemId { get; }
        /// <summary>
        /// Nullable, so a request may omit quantity, price id or price.
        /// </summary>
        int? Quantity { get; }
        int? PriceId { get; }
        decimal? Price { get; }
        string ForWho { get; }
        IList<IOrderItemModifier> Modifiers { get; }
        IList<IOrderItemKitchenMsg> KitchenMessages { get; }
    }

    public interface IPayment
    {
        string CardAccount { get; }
        string ExpirationDate { get; }
        decimal? Amount { get; }
        decimal? Tip { get; }
        string TenderType { get; }
        string PaymentReferenceId { get; }
        bool IsPreauthorized { get; }
        string AuthorizationCode { get; }
        int TenderId { get; }
        DateTime? ParsedExpirationDate { get; }
    }

    public interface IOrderResult
    {
        IList<ICheckResult> Checks { get; }
        string Serialize();
    }
}
