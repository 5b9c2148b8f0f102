/*
 * Provides COM-exposed helpers for client logging. StringList wraps a List<string> so callers can
 * pass category names. ClientLogManager builds one process-wide LoggingHost and ClientLogWriter
 * and copies the settings and category arrays into the host.
 */
namespace Elnerex.IO.Log
{
	using System;
	using Elnerex.IO.Log.Client;
	
	using System.Runtime.InteropServices;
	
	[Guid("CBFEF122-8912-498e-B195-53212596366C")]
	[ClassInterface(ClassInterfaceType.None)]
	public class StringList: IStringList
	{
		private System.Collections.Generic.List<string> _strings = new System.Collections.Generic.List<string>();
		public StringList(){}
		
		public StringList(System.Collections.Generic.IEnumerable<string> strs)
		{
			_strings = new System.Collections.Generic.List<string>(strs);
		}
		
		public int GetCount()
		{
			return _strings.Count;
		}
		
		public string GetAt(int index)
		{
			// An index at or past Count returns null; a negative index reaches the list indexer,
			// which throws.
			if(index < _strings.Count)
				return _strings[index];
			return null;
		}
		
		public void Add(string str)
		{
			_strings.Add(str);
		}
		
		public string[] GetArray()
		{
			return _strings.ToArray();
		}
	}
	
	public class ClientLogManager : IClientLogManager
	{
		private static LoggingHost __loggingHost;
		private static ClientLogWriter __clientLogWriter;
		
		public ClientLogManager(){ }
		
		public void InitializeClientLog(string logDirectoryPath, bool isEnabled,
									    bool isIncludeAll, LogLevel logLevel, IStringList includedCategoryList, IStringList excludedCategoryList)
		{
			// Only the first call configures anything, and later calls keep the first settings.
			// LogWriter stays null until that first call.
			if(__loggingHost == null)
			{
				__loggingHost = new LoggingHost();
				__clientLogWriter = new ClientLogWriter(__loggingHost);
				
				__loggingHost.LogDirectoryPath = logDirectoryPath;
				__loggingHost.Enabled = isEnabled;
				__loggingHost.IncludeAll = isIncludeAll;	
				__loggingHost.LogLevel = logLevel;	
				// A null list leaves that category list empty on the new host.
				if(includedCategoryList != null)
					__loggingHost.IncludedCategories = includedCategoryList.GetArray();
				if(excludedCategoryList != null)
					__loggingHost.ExcludedCategories = excludedCategoryList.GetArray();
			}
		}
		
		public static IClientLogWriter LogWriter
		{
			get { return __clientLogWriter; }
		}
	}
}
