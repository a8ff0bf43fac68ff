/*
 * Adds per-category bookkeeping to diagnostic messages: each message is filed under an ErrorType,
 * and counts are read back per category.
 */
namespace DorroVia.Common.InfrastructureServices.OrderProcessing
{
	public enum ErrorType
	{
        SystemError,
        ItemError,
		TenderError
	}

	/// <summary>
	/// 	<see cref="ICategorizedDiagnosticMessages" />
	/// </summary>
	public interface ICategorizedDiagnosticMessages : IDiagnosticMessages
	{
		/// <summary>
		/// OrderResult.Serialize asks for each category's count to fill its ITEMERRORS,
		/// TENDERERRORS and SYSTEMERRORS attributes.
		/// </summary>
		int GetCategoryCount( ErrorType whichCategory );
		void AddMessage( ErrorType whichCategory, string message );
        void AddMessage(ErrorType whichCategory, string message, string identifier);
	}
}
