/*
 * Names used in diagnostic message XML; LOG, DEBUG, ERROR, TEXT and ERRNUM repeat XmlTags values,
 * and ERRORDATETIME equals XmlTags.ERRDATETIME.
 */
namespace DorroVia.Common.InfrastructureServices.OrderProcessing
{
	/// <summary>
	///     <see cref="DiagnosticMessageXmlTags" />
	/// </summary>
	public static class DiagnosticMessageXmlTags
	{
		public const string LOG = "LOG";
		public const string DEBUG = "DEBUG";
		public const string ERROR = "ERROR";
		public const string COUNT = "COUNT";
		public const string TEXT = "TEXT";
		public const string ERRNUM = "ERRNUM";
		public const string ERRORDATETIME = "ERRORDATETIME";
	}
}
