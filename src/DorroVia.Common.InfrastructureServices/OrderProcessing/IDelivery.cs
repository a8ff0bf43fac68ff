/*
 * Read-only delivery details reached through ICheck.Delivery, with three address lines and
 * CityState alongside separate City and State members.
 */
namespace DorroVia.Common.InfrastructureServices.OrderProcessing
{
	/// <summary>
	/// 	<see cref="IDelivery" />
	/// </summary>
	public interface IDelivery
	{
		string DeliveryAcct { get; }
		string DeliveryNote { get; }
		string Address1 { get; }
		string Address2 { get; }
		string Address3 { get; }
		string City { get; }
		string State { get; }
		string PostalCode { get; }
		string CrossStreet { get; }
		string CityState { get; }
	}
}
