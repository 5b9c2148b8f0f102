using System;

namespace Elnerex.IO.Log.Client
{
    /// <summary>
    /// Logging interface to write log entries.
    /// </summary>
    public interface IClientLogWriter : ILoggingHost
    {
        /// <summary>
        /// Logs an exception.
        /// </summary>
        /// <param name="logLevel"></param>
        /// <param name="e"></param>
        void LogException(Exception e, LogLevel logLevel);
    }
}
