using System;
using SyreRio.Common.Log4Net;
using System.Xml;

namespace DorroVia.Common.InfrastructureServices.Helpers.Xml
{
	public static class FieldExtractor
	{
		private static class GenericHelper<T>
		{
			/// <summary>
			/// Returns default(T) when the element is null, the attribute is missing, the attribute
			/// is empty, or the conversion fails. Only a missing attribute logs a warning, and a
			/// failed conversion logs Fatal.
			/// </summary>
			public static T ExtractField(XmlElement element, string fieldName, ILog logger)
			{
				var returnedValue = default(T);
				if (element != null)
				{
					XmlAttribute attribute = element.GetAttributeNode(fieldName);
					if (attribute == null)
					{
						logger.WarnFormat("Field {0} Missing For Element {1}", fieldName, element.Name);
					}
					else if (attribute.Value.Length > 0)
					{
						// NOTE! Started Getting Exceptions Trying Direct Conversions From Strings To T (ie GenericHelper<DateTime?> Wouldn't Know
						//       How To Handle Conversion Directly) ~~ One Workaround Would Be To SetAttribute Fields Directly To Their Right Types,
						//       But Instead Of Changing Turning Generic Back Into A What Is Functionally Alot Of Redundant Code, We'll Perform Some
						//       Simple Type Logic On Top Of The Generic To To ensure Supported Conversions
						Type effectiveType = typeof(T);
						// Convert.ChangeType cannot target Nullable<T>, so the underlying type is
						// used instead; for int? that is int.
						if (effectiveType.IsGenericType)
						{
							effectiveType = effectiveType.GetGenericArguments()[0];
						}

						try
						{
							// The conversion uses the current culture, so decimals and dates are
							// parsed according to the machine's locale.
							returnedValue = (T)Convert.ChangeType(attribute.Value, effectiveType);
						}
						catch ( Exception ex )
						{
							logger.Fatal( ex );
						}
					}
				}
				return returnedValue;
			}
		}

		/// <summary>
		/// This name hides System.String inside this class, so other members here cannot refer to
		/// that type by its short name.
		/// </summary>
		public static string String(XmlElement element, string fieldName, ILog logger)
		{
			return GenericHelper<string>.ExtractField(element, fieldName, logger);
		}

		public static DateTime? NullableDateTime(XmlElement element, string fieldName, ILog logger)
		{
			return GenericHelper<DateTime?>.ExtractField(element, fieldName, logger);
		}

		public static int? NullableInt(XmlElement element, string fieldName, ILog logger)
		{
			return GenericHelper<int?>.ExtractField(element, fieldName, logger);
		}

		public static decimal? NullableDecimal(XmlElement element, string fieldName, ILog logger)
		{
			return GenericHelper<decimal?>.ExtractField(element, fieldName, logger);
		}

		/// <summary>
		/// A missing or bad value gives 0, which cannot be told apart from a real 0.
		/// </summary>
		public static int Int(XmlElement element, string fieldName, ILog logger)
		{
			return GenericHelper<int>.ExtractField(element, fieldName, logger);
		}
	}
}
