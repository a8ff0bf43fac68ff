/*
 * Exposes only setters, so store, business date and address values can be pushed into an
 * implementer but never read back through this interface.
 */
using System;

namespace DorroVia.Common.InfrastructureServices.Menus
{
	public interface IStoreMenu
    {
        Int32 SubscriberId { set; }
        string LocationId { set; }
        DateTime DateOfBusiness { set; }
        string UnitName { set; }
        string Address1 { set; }
        string City { set; }
        string State { set; }
        string PostalCode { set; }
        string Phone1 { set; }
    }
}
