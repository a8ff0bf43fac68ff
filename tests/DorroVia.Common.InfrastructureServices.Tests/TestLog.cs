using System.Linq;
using DorroVia.Common.InfrastructureServices.Log4Net;
using log4net;
using log4net.Appender;
using log4net.Config;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace DorroVia.Common.InfrastructureServices.Tests
{
	/// <summary>
	/// log4net set up with a memory appender, so the tests read what the loggers of LocalLogger wrote.
	/// </summary>
	internal static class TestLog
	{
		private static readonly MemoryAppender Memory = new MemoryAppender();

		static TestLog()
		{
			BasicConfigurator.Configure(LogManager.GetRepository(typeof(LocalLogger).Assembly), Memory);
		}

		public static SyreRio.Common.Log4Net.ILog Start()
		{
			Memory.Clear();
			return LocalLogger.Get(null);
		}

		public static string[] Lines(string level)
		{
			return Memory.GetEvents().Where(e => e.Level.Name == level).Select(e => e.RenderedMessage).ToArray();
		}
	}
}
