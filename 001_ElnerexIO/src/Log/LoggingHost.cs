using System.IO;
using System;
using System.Collections.Generic;
using System.Text;

namespace Elnerex.IO.Log
{
	internal class LoggingHost : ILoggingHost
    {
        #region Private Instance Members
        private List<string> _includedCategoryList = new List<string>();
        private List<string> _excludedCategoryList = new List<string>();
        private bool _isEnabled = false;
        private string _logDirectoryPath = @"c:/Elnerex.Log/";
        private string _logFileName = "messages.proxy.txt";
        private bool _isIncludeAll = false;
        private LogLevel _logLevel = LogLevel.LogDebug;
        #endregion
		
        #region Public Instance Methods
		public void Log(LogLevel logLevel, string entryType, LogEntryFormatterCallback logEntryFormatterCallback)
		{
			// only log at or below the current log level
			if (!this.Enabled || logLevel > this.LogLevel)
				return;
			
			// check to include/exclude types of logging
			if (this.IncludeAll)
			{
				if (this.IsCategoryExcluded(entryType))
					return;
			}
			else if (this.IsCategoryExcluded(entryType) || !this.IsCategoryIncluded(entryType))
				return;
			
			// begin logging callback
			lock(__loggingGuard)
			{
				string logEntry = logEntryFormatterCallback();
				if(!string.IsNullOrEmpty(logEntry))
					this.WriteToLogFile(logEntry);
			}
			// end logging callback
		}
		
		#region Internal Properties
		internal string LogDirectoryPath
		{
			set{ _logDirectoryPath = value; }
		}
		
		internal bool Enabled
		{
			get{ return _isEnabled; }
			set{ _isEnabled = value; }
		}
		
		internal bool IncludeAll
		{
			get{ return _isIncludeAll; }
			set{ _isIncludeAll = value; }
		}
		
		internal LogLevel LogLevel
		{
			get{ return _logLevel; }
			set{ _logLevel = value; }
		}
		
		internal string[] IncludedCategories
		{
			set
			{
				_includedCategoryList.Clear();
				_includedCategoryList.AddRange(value);
			}
		}
		
		internal string[] ExcludedCategories
		{
			set
			{
				_excludedCategoryList.Clear();
				_excludedCategoryList.AddRange(value);
			}
		}
		#endregion
		
		#endregion
		
		#region Private Instance Methods
		private bool IsCategoryIncluded(string category)
		{
			return _includedCategoryList.Contains(category);
		}
		
		private bool IsCategoryExcluded(string category)
		{
			return _excludedCategoryList.Contains(category);
		}
		
		/// <summary>
		/// Instance method used to create a new log file when specific conditions are met.
		/// </summary>
		/// <param name="originalFilePath">The current log file.</param>
		private void ArchiveLogFile(string originalFilePath)
		{
			try
			{
				string archiveFilePath = _logDirectoryPath + LoggingHost.GetFileNameTimestamp() + ".txt";

				System.IO.File.Move(originalFilePath, archiveFilePath);
			}
			catch
			{
			}
		}
		
		/// <summary>
		/// Static method that writes a log entry to the end of the log file.
		/// </summary>
		/// <param name="logEntry">The entry that should be written to disk.</param>
		/// <param name="filePath">The path to the location of the log file.</param>
        private static long WriteLogEntry(string logEntry, string filePath)
        {
            using(FileStream loggingFileStream = new FileStream(filePath, FileMode.OpenOrCreate,
                                                     FileAccess.ReadWrite))
            {
                using(StreamWriter loggingWriter = new StreamWriter(loggingFileStream, Encoding.UTF8))
                {
                    loggingWriter.BaseStream.Seek(0, SeekOrigin.End);
                    loggingWriter.WriteLine(logEntry);
                    return loggingWriter.BaseStream.Length;
                }
            }
        }
		
		/// <summary>
		/// Instance method used to contained error prone logic for writing a log
		/// entry to a log file.
		/// </summary>
		/// <param name="logEntry">The entry that should be written to disk.</param>
		private void WriteToLogFile(string logEntry)
		{
			string filePath = _logDirectoryPath + _logFileName;
			
			try
			{
				long fileLength = WriteLogEntry(logEntry, filePath);
				if(fileLength > LoggingHost.__maxLogFileLength)
					this.ArchiveLogFile(filePath);
			}
			catch
			{
				try
				{
					this.ArchiveLogFile(filePath);
					WriteLogEntry(logEntry, filePath);
				}
				catch
				{
					this.Enabled = false;
				}
			}
		}
		
		/// <summary>
		/// The static method used to timestamp the log file if the log file needs
		/// to be "closed" or archived.
		/// </summary>
		/// <returns>string formatted with the current date and time.</returns>
		private static string GetFileNameTimestamp()
		{
			DateTime today = DateTime.Now;
			
			StringBuilder buffer = new StringBuilder();
			
			buffer.AppendFormat("{0}-{1}-{2}-{3}-{4}-{5}-{6}.proxy", 
			                    today.DayOfWeek.ToString(), 
			                    LogFormatter.GetMonthName(today.Month, false),
			                    LogFormatter.FormatTime(today.Day),
			                    today.Year, 
			                    LogFormatter.FormatTime(today.Hour), 
			                    LogFormatter.FormatTime(today.Minute),
			                    LogFormatter.FormatTime(today.Second));
			
			return buffer.ToString();
		}
		#endregion
		
		#region Private static members
		private static long __maxLogFileLength = 20000000;
		private static Object __loggingGuard = new Object();
		#endregion
    }
}
