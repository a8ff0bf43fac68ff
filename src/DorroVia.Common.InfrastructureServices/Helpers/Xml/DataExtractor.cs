using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Reflection;
using System.Xml;
using SyreRio.Common.Log4Net;

namespace DorroVia.Common.InfrastructureServices.Helpers.Xml
{
	// NOTE! Reflection Based As Constraints Don't Include Complex Constructor Syntax.
	//       Use Of Reflection Also Refactors As We No Longer Need To Have DataExtractor
	//       And Parent Function With Any Direct Knowledge Of Type (IE For CheckResult From Check)
	internal static class DataExtractor<TInterface, TConcrete>
		where TInterface : class
		where TConcrete : TInterface
	{
		/// <summary>
		/// Shared across all threads, so a concurrent dictionary: two threads' first use may both add the type.
		/// </summary>
		private static readonly ConcurrentDictionary<Type, ConstructorInfo> ConstructorCache = new ConcurrentDictionary<Type, ConstructorInfo>();

		public static TInterface SingleOrDefault(XmlElement context, string xPathQuery, ILog logger)
		{
			var elements = ExtractListFromQuery( context, xPathQuery, logger );

			// A failed query and an empty result both give null here.
			return (elements == null || elements.Count <= 0) ? default(TInterface) : elements[0];
		}

		public static IList<TInterface> ExtractListFromQuery(XmlElement context, string xPathQuery, ILog logger)
		{
			try
			{
				var elements = context.SelectNodes(xPathQuery);

				// The concrete type must declare a public constructor taking (XmlElement, ILog).
				if (elements == null) return null;

				var returnedValue = new List<TInterface>();

				var concreteType = typeof(TConcrete);

				ConstructorInfo typeConstructor;
				if (!ConstructorCache.ContainsKey(concreteType))
				{
					Type[] signatureTypes = { typeof(XmlElement), typeof(ILog) };
					typeConstructor = concreteType.GetConstructor(signatureTypes);
					if (typeConstructor == null)
					{
						var error = String.Format("DataExtractor.ExtractListFromQuery: Type ({0}) Missing Valid Dynamic Constructor(XmlElement,ILog)", concreteType);
						logger.Fatal(error);
						// This throw is caught by the catch below, so callers see null and a Fatal
						// log, not an exception.
						throw new Exception(error);
					}
					ConstructorCache.TryAdd(concreteType, typeConstructor);
				}
				else
				{
					typeConstructor = ConstructorCache[concreteType];
				}

				if (typeConstructor != null)
				{
					// Only XmlElement nodes are expected; a query that matches attributes or text
					// would make this cast fail.
					foreach (XmlElement element in elements)
					{
						// Exceptions from the constructor also end up in the catch, and the whole
						// list is dropped as null.
						returnedValue.Add((TConcrete) typeConstructor.Invoke(new Object[] {element, logger}));
					}
				}

				return returnedValue;
			}
			catch (Exception ex)
			{
				logger.Fatal(ex);
				return null;
			}
		}
	}
}
