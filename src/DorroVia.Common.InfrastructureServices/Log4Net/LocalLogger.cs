using System;
using log4net;
using log4net.Config;

namespace DorroVia.Common.InfrastructureServices.Log4Net
{
	/// <summary>
	/// Hands out SyreRio.Common.Log4Net.ILog loggers written through log4net.
	/// </summary>
	/// <remarks>
	/// The programs configure log4net in their app .config file (a log4net section). The first
	/// Get calls XmlConfigurator.Configure() once when nothing has configured log4net yet, so
	/// that section takes effect without code in the programs; a configuration made earlier
	/// (e.g. by another part or a test) is kept.
	/// </remarks>
	public static class LocalLogger
	{
		/// <summary>
		/// Legacy debug levels at or below this go out as Info, the rest as Debug; it is the
		/// old GENERAL/DEBUGLEVEL default, under which those levels were shown.
		/// </summary>
		private const short LegacyInfoLevel = 25;

		private static readonly object ConfigureLock = new object();

		public static SyreRio.Common.Log4Net.ILog Get(string name = null)
		{
			lock (ConfigureLock)
			{
				if (!LogManager.GetRepository(typeof(LocalLogger).Assembly).Configured)
				{
					XmlConfigurator.Configure(LogManager.GetRepository(typeof(LocalLogger).Assembly));
				}
			}
			return new Logger(LogManager.GetLogger(typeof(LocalLogger).Assembly, name ?? "DorroVia"));
		}

		/// <summary>
		/// Writes a message of the old numeric debug levels (higher = more detail).
		/// </summary>
		public static void LogBasedOnLegacyLevel(SyreRio.Common.Log4Net.ILog logger, short level, string msg)
		{
			if (level <= LegacyInfoLevel)
			{
				logger.Info(msg);
			}
			else
			{
				logger.Debug(msg);
			}
		}

		private sealed class Logger : SyreRio.Common.Log4Net.ILog
		{
			private readonly log4net.ILog m_log;

			public Logger(log4net.ILog log)
			{
				m_log = log;
			}

			public void Debug(object message) { m_log.Debug(message); }
			public void Info(object message) { m_log.Info(message); }
			public void Warn(object message) { m_log.Warn(message); }
			public void WarnFormat(string format, params object[] args) { m_log.WarnFormat(format, args); }
			public void Error(object message) { m_log.Error(message); }
			public void Fatal(object message) { m_log.Fatal(message); }
		}
	}
}
