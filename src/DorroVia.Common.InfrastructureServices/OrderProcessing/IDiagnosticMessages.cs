/*
 * Collects messages, with or without an identifier, and renders them as an XmlElement built from
 * the caller's document.
 */
using System.Xml;

namespace DorroVia.Common.InfrastructureServices.OrderProcessing
{
	/// <summary>
	/// 	<see cref="IDiagnosticMessages" />
	/// </summary>
	public interface IDiagnosticMessages
	{
		void AddMessage( string message );
        void AddMessage(string message, string identifier);
		XmlElement Serialize( XmlDocument xmlDocument );

	}
}
