/*
 * Checks that LocalLogger's log writes through log4net and that legacy levels 3 and 25 become INFO
 * while 150 becomes DEBUG.
 */
using DorroVia.Common.InfrastructureServices.Log4Net;
using Xunit;

namespace DorroVia.Common.InfrastructureServices.Tests
{
	public class LocalLoggerTests
	{
		[Fact]
		public void LoggerWritesThroughLog4NetAndLegacyLevelsMapToInfoOrDebug()
		{
			var log = TestLog.Start();
			log.Error("order failed");
			// TestLog's memory appender returns each level's messages in the order written.
			LocalLogger.LogBasedOnLegacyLevel(log, 3, "Checking for Orders...");
			LocalLogger.LogBasedOnLegacyLevel(log, 25, "Sending Request");
			LocalLogger.LogBasedOnLegacyLevel(log, 150, "processHTTPPOSRequests");

			Assert.Equal(new[] { "order failed" }, TestLog.Lines("ERROR"));
			Assert.Equal(new[] { "Checking for Orders...", "Sending Request" }, TestLog.Lines("INFO"));
			Assert.Equal(new[] { "processHTTPPOSRequests" }, TestLog.Lines("DEBUG"));
		}
	}
}
