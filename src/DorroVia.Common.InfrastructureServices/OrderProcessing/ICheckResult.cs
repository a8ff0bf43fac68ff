using System.Collections.Generic;

namespace DorroVia.Common.InfrastructureServices.OrderProcessing
{
	/// <summary>
	///     <see cref="ICheckResult" />
	/// </summary>
	public interface ICheckResult
	{
		/// <summary>
		///     <see cref="ICheckResult" />
		/// </summary>
		LogDiagnosticMessages LogMessages { get; }

		/// <summary>
		///     <see cref="ICheckResult" />
		/// </summary>
		DebugDiagnosticMessages DebugMessages { get; }

		/// <summary>
		///     <see cref="ICheckResult" />
		/// </summary>
		ErrorDiagnosticMessages ErrorMessages { get; }

		/// <summary>
		///     <see cref="ICheckResult" />
		/// </summary>
		string OrderId { get; set; }

		/// <summary>
		///     <see cref="ICheckResult" />
		/// </summary>
		string ExternalCheckId { get; }

		/// <summary>
		///     <see cref="ICheckResult" />
		/// </summary>
		string InternalCheckId { get; set; }

		/// <summary>
		///     <see cref="ICheckResult" />
		/// </summary>
		bool? PriceOnly { get; set; }

		/// <summary>
		///     <see cref="ICheckResult" />
		/// </summary>
		decimal? TotalAmount { get; set; }

		/// <summary>
		///     <see cref="ICheckResult" />
		/// </summary>
		decimal? TaxAmount { get; set; }

		/// <summary>
		///     <see cref="ICheckResult" />
		/// </summary>
		decimal? SubtotalAmount { get; set; }

		/// <summary>
		///     <see cref="ICheckResult" />
		/// </summary>
		IList<IOrderItem> Items { get; }
	}
}
