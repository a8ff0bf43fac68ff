using System;
using DorroVia.Common.InfrastructureServices.Log4Net;
using SyreRio.Common.Log4Net;
using System.Xml;

namespace DorroVia.Common.InfrastructureServices.OrderProcessing
{
	/// <summary>
	/// 	<see cref="Service" />
	/// </summary>
	public class Service : IService
	{
		#region IService Members

		/// <summary>
		/// This can be replaced on each Deserialize call, so later calls on the same Service keep
		/// whichever logger was passed most recently.
		/// </summary>
		private ILog Logger { get; set; }

		/// <summary>
		/// 	<see cref="IService" />
		/// </summary>
		public Service(ILog logger)
		{
			Logger = logger;
		}

		/// <summary>
		/// 	<see cref="IService" />
		/// </summary>
		public IOrderRequest Deserialize(string contents, ILog logger)
		{
			// NOTE! We Allow To Set Logger Here To Avoid Sharing Static Logger ~~ IE Deserialize Should Need A Logger
			//       For Context Purposes, But Is Also A Static-Friendly Operation, So By Achieving Both Scenarios, Clients
			//       Of The InfrastructureServices DLL Don't Need To Share Same Logger Between Deserialize and OrderRequest
			//       Constructor Calls
			if (logger != null)
			{
				// A null logger keeps the one already held, which is the one given to the
				// constructor unless an earlier call replaced it.
				Logger = logger;
			}
			if (String.IsNullOrEmpty(contents))
			{
				Logger.Error("Service.Deserialize - contents null or empty");
				// Empty input gives null rather than an exception, and callers must handle that.
				return null;
			}
			// Trimming first lets a bare check preceded by whitespace still match the StartsWith
			// test.
			contents = contents.Trim();

			// NOTE! A BARE <ADDCHECK> IS WRAPPED WITHIN A POSREQUEST NODE AND CHECKREQUESTS NODE
			//       ACCORDINGLY AND THUS SERVE-CYCLED INTO A DECONSTRUCTABLE POSREQUEST
			if (contents.StartsWith("<" + XmlTags.ADDCHECK, StringComparison.InvariantCultureIgnoreCase))
			{
				// Example: "<ADDCHECK .../>" becomes "<POSREQUEST><CHECKREQUESTS><ADDCHECK
				// .../></CHECKREQUESTS></POSREQUEST>". The match ignores case, but the wrapper
				// tags are always upper case.
				contents = String.Format("<{0}><{1}>{2}</{1}></{0}>", XmlTags.POSREQUEST, XmlTags.CHECKREQUESTS, contents);
			}
			var document = new XmlDocument();
			// With no resolver, external DTDs and entities are not fetched while loading.
			document.XmlResolver = null;
			// Malformed XML throws here; nothing in this method catches it.
			document.LoadXml(contents);
			// The XPath is relative to the document, so it only matches a root named exactly
			// POSREQUEST. Otherwise null is passed to OrderRequest.
			return new OrderRequest(document.SelectSingleNode(XmlTags.POSREQUEST) as XmlElement, Logger);
		}

		#endregion
	}
}
