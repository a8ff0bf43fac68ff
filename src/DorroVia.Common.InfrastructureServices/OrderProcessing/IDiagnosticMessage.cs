/*
 * One diagnostic entry: its text, an identifier, and when it was reported.
 */
using System;

namespace DorroVia.Common.InfrastructureServices.OrderProcessing
{
	/// <summary>
	/// 	<see cref="IDiagnosticMessage" />
	/// </summary>
	public interface IDiagnosticMessage
	{
		string Content { get; }
		string Identifier { get; }
		DateTime Reported { get; }
	}
}
