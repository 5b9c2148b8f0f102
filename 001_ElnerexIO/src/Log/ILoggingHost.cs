using System;
namespace Elnerex.IO.Log
{
    /// <summary>
    /// Valid levels of logging
    /// </summary>
    /// <remarks>
    /// The valid log levels, in decreasing order of 'urgency'.  This enum used as
    /// a compare parameter for logging entries.  The higher the log level, the
    /// more indications of problems will be logged.
    /// </remarks>
    public enum LogLevel
    {
        LogEmergency = 0,
        LogCritical = 1,
        LogError = 2,
        LogWarning = 3,
        LogNotice = 4,
        LogInfo = 5,
        LogDebug = 6
    }

    public delegate string LogEntryFormatterCallback();

    /// <summary>
    /// Interface to log a diagnostic messages
    /// </summary>
    /// <remarks>
    /// This is a core interface provided to all logging clients.  Categories should be defined
    /// in published ILogReader inputs.
    /// </remarks>
    public interface ILoggingHost
    {
        /// <summary>
        /// Logs a message to a pre-defined category
        /// </summary>
        /// <param name="logLevel">Logging priority, lower numbers mean more importance</param>
        /// <param name="entryType">Category label: Used by log processor to filter entries</param>
        /// <param name="logEntryFormatterCallback">Message to log</param>
        void Log(LogLevel logLevel, string entryType, LogEntryFormatterCallback logEntryFormatterCallback);
    }

    public static class LogCategory
    {
        public const string Cache = "Cache";
        public const string Com = "COM";
        public const string VerboseCom = "VerboseCOM"; 
        public const string Exception = "Exception";
        public const string GlobalDirectory = "GlobalDirectory";
        public const string Management = "Management";
        public const string Messages = "Messages";
        public const string Protocols = "Protocols";
        public const string Web = "Web";
        public const string Xslt = "XSLT";
        public const string Xmpp = "XMPP";
        public const string Rest = "REST";
    }
}
