/*
 * Read-only contact details reached through ICheck.Contact; FullName is a separate member beside
 * FirstName and LastName.
 */
namespace DorroVia.Common.InfrastructureServices.OrderProcessing
{
	/// <summary>
	/// 	<see cref="IContact" />
	/// </summary>
	public interface IContact
	{
		string FirstName { get; }
		string LastName { get; }
		string Phone1 { get; }
		string Phone2 { get; }
		string Email { get; }
		string Company { get; }
		string Department { get; }
		string FullName { get; }
	}
}
