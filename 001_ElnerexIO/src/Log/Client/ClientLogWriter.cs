using System;
using System.IO;
using System.Net;
using System.Xml;

namespace Elnerex.IO.Log.Client
{
    /// <summary>
    /// Decorator class that provides a ClientLog-specific Log interface
    /// </summary>
    /// <remarks>
    /// This class is a supplemental interface that allows the developer more direct log access.
    /// </remarks>
    class ClientLogWriter : IClientLogWriter
    {
        private const int MaxMessage = 1024 * 100;

        private ILoggingHost _logWriter;

        internal ClientLogWriter(ILoggingHost logWriter)
        {
            _logWriter = logWriter;
        }

        #region IClientLogWriter Members
        /// <summary>
        /// Logs an entry through the underlying logging host.
        /// </summary>
        /// <param name="logLevel"></param>
        /// <param name="entryType"></param>
        /// <param name="logEntryFormatterCallback"></param>
        public void Log(LogLevel logLevel, string entryType, LogEntryFormatterCallback logEntryFormatterCallback)
        {
            _logWriter.Log(logLevel, entryType, logEntryFormatterCallback);
        }

        /// <summary>
        /// Logs an exception.
        /// </summary>
        /// <param name="logLevel"></param>
        /// <param name="e"></param>
        public void LogException(Exception e, LogLevel logLevel)
        {
            XmlWriterSettings settings = new XmlWriterSettings();
            settings.OmitXmlDeclaration = true;
            settings.Indent = false;
            settings.Encoding = System.Text.Encoding.UTF8;
            settings.ConformanceLevel = ConformanceLevel.Fragment;

            using (MemoryStream stream = new MemoryStream())
            {
                // The exception is serialized to the log entry in XML format
                using (XmlWriter writer = XmlWriter.Create(stream, settings))
                {
                    writer.WriteElementString("Type", e.GetType().Name);
                    WebException webEx = e as WebException;
                    if (webEx != null)
                    {
                        writer.WriteElementString("Status", webEx.Status.ToString());
                        if (webEx.Response != null)
                            writer.WriteElementString("Response", webEx.Response.ToString());
                    }
                    writer.WriteElementString("Trace", e.StackTrace);
                    writer.WriteStartElement("Message");
                    writer.WriteCData(e.Message);
                    writer.WriteEndElement();
                }
                stream.Seek(0, SeekOrigin.Begin);
                _logWriter.Log(logLevel, LogCategory.Exception, () => LogFormatter.LogWithType(logLevel, GetLoggableEntry(new StreamReader(stream).ReadToEnd()), LogCategory.Exception));
      
            }

        }

        private static string GetLoggableEntry(String entry)
        {
            if (entry.Length > MaxMessage)
            {
                return string.Format("Log entry is too long - size is {0}", entry.Length);
            }

            return entry;
        }

        #endregion
    }
}
