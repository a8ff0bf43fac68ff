/*
 * Checks FieldExtractor on one ADDITEM element: a numeric value converts, an unconvertible, empty
 * or missing value gives null, and a null element gives 0.
 */
using System.Xml;
using DorroVia.Common.InfrastructureServices.Helpers.Xml;
using Xunit;

namespace DorroVia.Common.InfrastructureServices.Tests
{
	public class FieldExtractorTests
	{
		[Fact]
		public void MissingEmptyAndUnconvertibleValuesGiveDefaultsAndOnlyMissingOrBadOnesAreLogged()
		{
			var log = TestLog.Start();
			var document = new XmlDocument();
			document.LoadXml("<ADDITEM ITEMID='12' QTY='two' PRICE='' FOR=''/>");
			var element = document.DocumentElement;

			Assert.Equal(12, FieldExtractor.Int(element, "ITEMID", log));
			Assert.Null(FieldExtractor.NullableInt(element, "QTY", log));
			Assert.Null(FieldExtractor.NullableDecimal(element, "PRICE", log));
			Assert.Null(FieldExtractor.String(element, "FOR", log));
			Assert.Null(FieldExtractor.NullableDateTime(element, "READYDATETIME", log));
			Assert.Equal(0, FieldExtractor.Int(null, "ITEMID", log));

			// Only the missing READYDATETIME warns; QTY='two' and the empty PRICE and FOR add no
			// WARN line, and exactly one FATAL event is expected.
			Assert.Equal(new[] { "Field READYDATETIME Missing For Element ADDITEM" }, TestLog.Lines("WARN"));
			Assert.Single(TestLog.Lines("FATAL"));
		}
	}
}
