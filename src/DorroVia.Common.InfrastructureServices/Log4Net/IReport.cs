/*
 * Declares a reporting contract with log, leveled debug, error, exception and optional-data calls;
 * four take a trailing flag defaulting to false.
 */
using System;

namespace DorroVia.Common.InfrastructureServices.Log4Net
{
    public interface IReport
    {
        void ReportLog(string msg, bool eventlog = false);
        void ReportDebug( short level, string msg, bool eventlog = false);
        void ReportErr( string msg, bool eventlog = false);
        void ReportEx(Exception ex);
        void ReportOptional(string data, bool writeToDebug = false);
    }

}
