using System;

namespace SyreRio.Common.Log4Net
{
	/// <summary>
	/// The logger the parts share; members are named as log4net's ILog.
	/// <see cref="DorroVia.Common.InfrastructureServices.Log4Net.LocalLogger" /> hands out one backed by log4net.
	/// </summary>
	public interface ILog
	{
		void Debug(object message);
		void Info(object message);
		void Warn(object message);
		void WarnFormat(string format, params object[] args);
		void Error(object message);
		void Fatal(object message);
	}
}
