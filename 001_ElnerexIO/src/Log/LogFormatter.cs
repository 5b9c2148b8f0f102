namespace Elnerex.IO.Log
{
	using System;
	using System.Diagnostics;
	using System.Threading;
	using System.Text;

	/// <summary>
	/// LogFormatter - Static class for getting correct file locations
	/// and formatting log entries.
	/// </summary>
	public static class LogFormatter
	{
		#region Constants
		
		private const string EntryBodyBeginTag = "<l:Body>";
		private const string EntryBodyEndTag = "</l:Body>";
		private const string EntryFooter = "</l:LogEntry>\n";
		private const bool _stdOutEnabled = false;
		#endregion
		
		#region Public Static Methods
		
		/// <summary>
		/// Returns a LogEntry message formatted.
		/// </summary>
		/// <param name="logLevel">The level to log the message at.</param>
		/// <param name="entry">The message that should be logged.</param>
		/// <returns>A log entry message.</returns>
		public static string LogMessage(LogLevel logLevel, string entry)
		{
			return FormatLogEntry(logLevel, entry, "General", string.Empty, string.Empty);
		}
		
		/// <summary>
		/// Returns a LogEntry message formatted to include a unique id.
		/// </summary>
		/// <param name="logLevel">The level to log the message at.</param>
		/// <param name="entry">The message that should be logged.</param>
		/// <param name="entryId">A unique message id.</param>
		/// <returns>A LogEntry message.</returns>
		public static string LogMessageById(LogLevel logLevel, string entry, Guid entryId)
		{
			return FormatLogEntry(logLevel, entry, "General", string.Empty, GetEntryId(entryId));
		}
		
		/// <summary>
		/// Returns a LogEntry message formatted to include an entry type.
		/// </summary>
		/// <param name="logLevel">The level to log the message.</param>
		/// <param name="entry">The message that should be logged.</param>
		/// <param name="entryType">The type of entry.</param>
		/// <returns>A LogEntry message.</returns>
		public static string LogWithType(LogLevel logLevel, string entry, string entryType)
		{
			return FormatLogEntry(logLevel, entry, GetEntryType(entryType), string.Empty, string.Empty);
		}
		
		/// <summary>
		/// Returns a LogEntry message formatted to include an entry type and an entry id.
		/// </summary>
		/// <param name="logLevel">The level to log the message.</param>
		/// <param name="entry">The message that should be logged.</param>
		/// <param name="entryType">The type of entry.</param>
		/// <param name="entryId">A unique message id.</param>
		/// <returns>A LogEntry message.</returns>
		public static string LogWithTypeById(LogLevel logLevel, string entry, string entryType, Guid entryId)
		{
			return FormatLogEntry(logLevel, entry, GetEntryType(entryType), string.Empty, GetEntryId(entryId));
		}
		
		/// <summary>
		/// Returns a LogEntry message formatted to include an entry type and a description.
		/// </summary>
		/// <param name="logLevel">The level to log the message.</param>
		/// <param name="entry">The message that should be logged.</param>
		/// <param name="entryType">The type of entry.</param>
		/// <param name="description">A descriptions of the entry.</param>
		/// <returns>A LogEntry message.</returns>
		public static string LogWithDescription(LogLevel logLevel, string entry, string entryType, string description)
		{
			return FormatLogEntry(logLevel, entry, GetEntryType(entryType), description, string.Empty);
		}
		
		/// <summary>
		/// Returns a LogEntry message formatted to include an entry type, description, and entry id.
		/// </summary>
		/// <param name="logLevel">The level to log the message.</param>
		/// <param name="entry">The message that should be logged.</param>
		/// <param name="entryType">The type of entry.</param>
		/// <param name="description">A descriptions of the entry.</param>
		/// <param name="entryId">A unique message id.</param>
		/// <returns>A LogEntry message.</returns>
		public static string LogWithDescriptionById(LogLevel logLevel, string entry, string entryType, string description, Guid entryId)
		{
			return FormatLogEntry(logLevel, entry, GetEntryType(entryType), description, GetEntryId(entryId));
		}
		#endregion
		
		#region Public Static month, time, and date formatting methods
		/// <summary>
		/// Gets the name of a month.
		/// </summary>
		/// <param name="month">The number of a given month. January: 1, February: 2, etc...</param>
		/// <param name="isAbbreviated">True if abbreviated name should be returned or not.</param>
		/// <returns>The name of the month.</returns>
		public static string GetMonthName(int month, bool isAbbreviated)
		{
			switch(month)
			{
				case 1:
					return isAbbreviated ? "Jan" : "January";
				case 2:
					return isAbbreviated ? "Feb" : "February";
				case 3:
					return isAbbreviated ? "Mar" : "March";
				case 4:
					return isAbbreviated ? "Apr" : "April";
				case 5:
					return isAbbreviated ? "May" : "May";
				case 6:
					return isAbbreviated ? "Jun" : "June";
				case 7:
					return isAbbreviated ? "Jul" : "July";
				case 8:
					return isAbbreviated ? "Aug" : "August";
				case 9:
					return isAbbreviated ? "Sep" : "September";
				case 10:
					return isAbbreviated ? "Oct" : "October";
				case 11:
					return isAbbreviated ? "Nov" : "November";
				case 12:
					return isAbbreviated ? "Dec" : "December";
			}
			return string.Empty;
		}
		
		/// <summary>
		/// Formats the time number to include a 0 in front of 1 digit numbers (0-9),
		/// or just returns the number as a string is the number is greater than 9.
		/// </summary>
		/// <param name="number">A number.</param>
		/// <returns>The number as a string properly formatted.</returns>
		public static string FormatTime(int number)
		{
			string timeNumber;
			if(number >= 0 && number <= 9)
				timeNumber = "0" + number;
			else
				timeNumber = number.ToString();
			return timeNumber;
		}
		#endregion
		
		#region Private Static Methods
		
		/// <summary>
		/// FormatLogEntry - This helper formats the log entry with header and body.
		/// </summary>
		/// <param name="logLevel"></param>
		/// <param name="entry">The message to used as the body content.</param>
		/// <param name="entryType">The type of log entry that should be reported.</param>
		/// <param name="description">The description to be put in the LogEntry's header.</param>
		/// <param name="entryId">The id of the entry, so a programmer can lookup additional
		/// information about the error.</param>
		/// <returns>A log message that contain both header and body information.</returns>
		private static string FormatLogEntry(LogLevel logLevel, string entry, string entryType, string description, string entryId)
		{
			if(!string.IsNullOrEmpty(entry) && StdOutEnabled)
				Trace.WriteLine(entry);
			
			StringBuilder logEntry = new StringBuilder(EntryHeader(entryType, logLevel, entryId, description));
			
			logEntry.Append(EntryBodyBeginTag);
			logEntry.Append(PrepareXml(entry));
			logEntry.Append(EntryBodyEndTag);
			logEntry.Append(EntryFooter);
			
			return logEntry.ToString();
		}
		
		/// <summary>
		/// Removes xml headers from the message.
		/// </summary>
		/// <param name="message">The message to strip the xml header from.</param>
		/// <returns>the message without an xml header.</returns>
		private static string PrepareXml(string message)
		{
			string msg = message;
			if(message.Length != 0)
			{
				int index = message.IndexOf("?>");
				if(index > -1)
					msg = message.Length > index+2 ? 
						message.Substring(index+2) : string.Empty;
			}
			return msg;
		}
		
		/// <summary>
		/// Create a header given the relevant pieces of information.
		/// </summary>
		/// <param name="category">The category to log the message under</param>
		/// <param name="logLevel">The level to log the message at</param>
		/// <param name="entryId">A unique Id to identify the event</param>
		/// <param name="description">Additional information about the message</param>
		/// <returns>A LogEntry header</returns>
		private static string EntryHeader(string category, LogLevel logLevel, string entryId, string description)
		{
			DateTime entryTimestamp = DateTime.Now;
			
			StringBuilder buffer = new StringBuilder();
			
			buffer.AppendFormat("<l:LogEntry><l:Timestamp>{0} {1} {2}:{3}:{4}:{5}</l:Timestamp><l:Tid>{6}</l:Tid>" + 
			                    "<l:Category>{7}</l:Category><l:Severity>{8}</l:Severity><l:Id>{9}</l:Id>" + 
			                    "<l:Description>{10}</l:Description>"
			                    , GetMonthName(entryTimestamp.Month, true)
			                    , FormatTime(entryTimestamp.Day)
			                    , FormatTime(entryTimestamp.Hour)
			                    , FormatTime(entryTimestamp.Minute)
			                    , FormatTime(entryTimestamp.Second)
			                    , entryTimestamp.Millisecond
			                    , Thread.CurrentThread.ManagedThreadId
			                    , category
			                    , GetSeverity(logLevel)
			                    , entryId
			                    , description);
			
			return buffer.ToString();
		}
		
		/// <summary>
		/// Gets the severity to be logged out depending on a given log level.,
		/// </summary>
		/// <param name="logLevel">The log level to report.</param>
		/// <returns></returns>
		private static string GetSeverity(LogLevel logLevel)
		{
			switch(logLevel)
			{
				case LogLevel.LogDebug:
					return "Debug";
				case LogLevel.LogInfo:
					return "Info";
				case LogLevel.LogNotice:
					return "Notice";
				case LogLevel.LogWarning:
					return "Warning";
				case LogLevel.LogError:
					return "Error";
				case LogLevel.LogCritical:
					return "Critical";
				case LogLevel.LogEmergency:
					return "Emergency";
			}
			return string.Empty;
		}
		
		/// <summary>
		/// Gets the type of entry that needs to be reported.
		/// </summary>
		/// <param name="entryType">The type of entry that should be reported under.</param>
		/// <returns>The name of the source the log message came from.</returns>
		private static string GetEntryType(string entryType)
		{
			return string.IsNullOrEmpty(entryType) ? "General" : entryType;
		}
		
		/// <summary>
		/// Retrieves the formatted entry id.
		/// </summary>
		/// <param name="entryId">The Guid used to identity the event.</param>
		/// <returns>Unique id for each event.</returns>
		private static string GetEntryId(Guid entryId)
		{
			string id = string.Empty;
			if(entryId != Guid.Empty)
				id = entryId.ToString();
			return id;
		}
		
		/// <summary>
		/// Indicates whether or not the log message will get reported to standard out.
		/// </summary>
		private static bool StdOutEnabled
		{
			get{ return _stdOutEnabled; }
		}
		#endregion
		
	} // end class definition
} // end namespace
