/*
 * Collects timestamped diagnostic messages for a check result and writes each list out as XML.
 * DiagnosticMessages keeps the messages in the order they were added and serializes them under the
 * list and item tags a subclass passes in. The log and debug lists differ only in those tags. The
 * error list also records a category for each message and writes its items with different
 * attributes.
 */
using System;
using System.Collections.Generic;
using System.Xml;

namespace DorroVia.Common.InfrastructureServices.OrderProcessing
{
	/// <summary>
	/// 	<see cref="IDiagnosticMessage" />, reported now.
	/// </summary>
	public class DiagnosticMessage : IDiagnosticMessage
	{
		public string Content { get; private set; }
		public string Identifier { get; private set; }
		public DateTime Reported { get; private set; }

		public DiagnosticMessage(string content, string identifier)
		{
			Content = content;
			Identifier = identifier;
			// Local time when the message is created; serialization prints this stamp, not the
			// time of writing.
			Reported = DateTime.Now;
		}
	}

	/// <summary>
	/// A list of messages written as a container element with a COUNT and one element per
	/// message whose TEXT is "MM/dd HH:mm:ss [identifier: ]content".
	/// </summary>
	public abstract class DiagnosticMessages : IDiagnosticMessages
	{
		private readonly string m_listTag;
		private readonly string m_itemTag;

		protected List<IDiagnosticMessage> Messages { get; private set; }

		protected DiagnosticMessages(string listTag, string itemTag)
		{
			m_listTag = listTag;
			m_itemTag = itemTag;
			Messages = new List<IDiagnosticMessage>();
		}

		public void AddMessage(string message)
		{
			// Calls the virtual overload, so on an ErrorDiagnosticMessages the one-argument form
			// also lands in the SystemError category.
			AddMessage(message, null);
		}

		public virtual void AddMessage(string message, string identifier)
		{
			Messages.Add(new DiagnosticMessage(message, identifier));
		}

		public XmlElement Serialize(XmlDocument xmlDocument)
		{
			var listElement = xmlDocument.CreateElement(m_listTag);
			listElement.SetAttribute(DiagnosticMessageXmlTags.COUNT, Messages.Count.ToString());
			foreach (var message in Messages)
			{
				var itemElement = xmlDocument.CreateElement(m_itemTag);
				SerializeMessage(message, itemElement);
				listElement.AppendChild(itemElement);
			}
			return listElement;
		}

		protected virtual void SerializeMessage(IDiagnosticMessage message, XmlElement itemElement)
		{
			// For content "Timeout" reported 5 March at 14:03:09, identifier "POS" gives "03/05
			// 14:03:09 POS: Timeout", and a null or empty identifier gives "03/05 14:03:09
			// Timeout".
			itemElement.SetAttribute(DiagnosticMessageXmlTags.TEXT, String.IsNullOrEmpty(message.Identifier)
				? String.Format("{0:MM/dd HH:mm:ss} {1}", message.Reported, message.Content)
				: String.Format("{0:MM/dd HH:mm:ss} {1}: {2}", message.Reported, message.Identifier, message.Content));
		}
	}

	/// <summary>
	/// 	LOGS of a check result.
	/// </summary>
	public class LogDiagnosticMessages : DiagnosticMessages
	{
		public LogDiagnosticMessages() : base(XmlTags.LOGS, DiagnosticMessageXmlTags.LOG) { }
	}

	/// <summary>
	/// 	DEBUGS of a check result.
	/// </summary>
	public class DebugDiagnosticMessages : DiagnosticMessages
	{
		public DebugDiagnosticMessages() : base(XmlTags.DEBUGS, DiagnosticMessageXmlTags.DEBUG) { }
	}

	/// <summary>
	/// 	ERRORS of a check result, each in a category (a system error unless told); the
	/// identifier is written as ERRNUM.
	/// </summary>
	public class ErrorDiagnosticMessages : DiagnosticMessages, ICategorizedDiagnosticMessages
	{
		/// <summary>
		/// One category per message, in the same order as Messages: every add on this class appends
		/// to both lists back to back, so index i in each refers to the same error.
		/// </summary>
		private readonly List<ErrorType> m_categories = new List<ErrorType>();

		public ErrorDiagnosticMessages() : base(XmlTags.ERRORS, DiagnosticMessageXmlTags.ERROR) { }

		public override void AddMessage(string message, string identifier)
		{
			AddMessage(ErrorType.SystemError, message, identifier);
		}

		public void AddMessage(ErrorType whichCategory, string message)
		{
			AddMessage(whichCategory, message, null);
		}

		public void AddMessage(ErrorType whichCategory, string message, string identifier)
		{
			base.AddMessage(message, identifier);
			m_categories.Add(whichCategory);
		}

		public int GetCategoryCount(ErrorType whichCategory)
		{
			// Scans the whole list; two SystemError adds and one of another category give 2 for
			// SystemError.
			return m_categories.FindAll(category => category == whichCategory).Count;
		}

		protected override void SerializeMessage(IDiagnosticMessage message, XmlElement itemElement)
		{
			// Unlike the other lists, ERRNUM appears only when an identifier was given, and TEXT
			// leaves the identifier out. ERRORDATETIME repeats the MM/dd HH:mm:ss stamp on its
			// own.
			if (!String.IsNullOrEmpty(message.Identifier))
			{
				itemElement.SetAttribute(DiagnosticMessageXmlTags.ERRNUM, message.Identifier);
			}
			itemElement.SetAttribute(DiagnosticMessageXmlTags.TEXT, String.Format("{0:MM/dd HH:mm:ss} {1}", message.Reported, message.Content));
			itemElement.SetAttribute(DiagnosticMessageXmlTags.ERRORDATETIME, String.Format("{0:MM/dd HH:mm:ss}", message.Reported));
		}
	}
}
