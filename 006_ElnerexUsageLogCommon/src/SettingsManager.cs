using System;
using Elnerex.UsageLog.Common.Utilities;
using Microsoft.Win32;
using System.IO;
using System.Management;

namespace Elnerex.UsageLog.Common
{
    /// <summary>
    /// This class is responsible for managing the Design Partner settings, which are held in both the Registry and are hard-coded (read-only)
    /// </summary>
    public sealed class SettingsManager
    {
        private const string LogFileExtension = "txt";
        private const string TimestampFormat = "yyyyMMddHHmmssfff";
        private const string ArchiveNameFormat = "{0}.{1}.{2}";

        #region Singleton object

        private static SettingsManager _instance;

        #endregion Singleton object

        private Guid _userGuid;
        private int _logBufferSize;
        private int _logFolderSizeLimit;
        private long _logFileSizeLimit;
        private String _logFilename;
        private String _logFolderPath;
        private String _installationPath;
        private Uri _serverUri;
        private DateTime _lastUploadTimestamp;
        private long _uploadInterval;

        /// <summary>
        /// Private constructor as the GetSettings() method will instantiate this class
        /// </summary>
        private SettingsManager()
        {
        }

        #region Public

        /// <summary>
        /// Returns the singleton instance of the class
        /// </summary>
        /// <returns></returns>
        public static SettingsManager GetSettings()
        {
            if (_instance == null)
            {
                _instance = new SettingsManager();
            }
            return _instance;
        }

        /// <summary>
        /// Obtains the file extension for the log file
        /// </summary>
        /// <returns>Log filename extension</returns>
        public String GetLogFileExtension()
        {
            return LogFileExtension;
        }

        /// <summary>
        /// Obtains the logfile folder path
        /// </summary>
        /// <returns>Full path of the folder in which all logfiles will be stored</returns>
        public String GetLogFolderPath()
        {
            if (String.IsNullOrEmpty(_logFolderPath))
            {
                // obtain the custom local user directory from MindManager (if set)
                String localUserDataDirectory = (String)RegistryUtils.ReadHkcuRegistryValue(Constants.MmSettingsKeyName, Constants.LocalUserDataDirectoryValueName);

                if (String.IsNullOrEmpty(localUserDataDirectory))
                    _logFolderPath = Path.Combine(Constants.DefaultLocalUserDataDirectory, Constants.DesignPartnerFolderName);
                else
                    _logFolderPath = Path.Combine(localUserDataDirectory, Constants.DesignPartnerFolderName);
            }
            return _logFolderPath;
        }

        /// <summary>
        /// Obtains the log filename
        /// </summary>
        /// <returns>Logfile filename (excluding Logfile folder path)</returns>
        public String GetLogFilename()
        {
            if (String.IsNullOrEmpty(_logFilename))
            {
                _logFilename = String.Format("{0}.{1}", GetUserGuid().ToString(), LogFileExtension);
            }
            return _logFilename;
        }

        /// <summary>
        ///  Obtains the full logfile path and name
        /// </summary>
        /// <returns>Full path and filename of the logfile</returns>
        public String GetLogFilePath()
        {
            return Path.Combine(GetLogFolderPath(), GetLogFilename());
        }

        /// <summary>
        ///  Obtains the name of the archived file
        /// </summary>
        /// <returns>Name of the archived file</returns>
        public String GetLogArchiveFilename()
        {
            return String.Format(ArchiveNameFormat, Path.GetFileNameWithoutExtension(GetLogFilename()), DateTime.UtcNow.ToString(TimestampFormat), LogFileExtension);
        }

        /// <summary>
        /// Method to obtain the currently-logged in user GUID from the Design Partner Registry 
        /// </summary>
        /// <returns>User GUID</returns>
        public Guid GetUserGuid()
        {
            if (_userGuid == Guid.Empty)
            {
                String userGuidString = (String)RegistryUtils.ReadHkcuRegistryValue(Constants.MmSettingsKeyName, Constants.UserGuidValueName);
                if (String.IsNullOrEmpty(userGuidString))
                {
                    _userGuid = Guid.NewGuid();
                    RegistryUtils.WriteHkcuRegistryValue(Constants.MmSettingsKeyName, Constants.UserGuidValueName, _userGuid.ToString(), RegistryValueKind.String);
                }
                else
                {
                    _userGuid = new Guid(userGuidString);
                }
            }
            return _userGuid;
        }

        /// <summary>
        /// Obtains the amount of memory that can be utilised for logging the Design Partner events
        /// </summary>
        /// <returns>Log buffer size</returns>
        public int GetLogBufferSize()
        {
            if (_logBufferSize == 0)
            {
                _logBufferSize = (int)RegistryUtils.InitializeHkcuRegistryValue(
                    Constants.MmSettingsKeyName,
                    Constants.UsageLogBufferSizeValueName,
                    Constants.DefaultLogBufferSize,
                    RegistryValueKind.DWord);

                if (_logBufferSize == 0)
                {
                    _logBufferSize = Constants.DefaultLogBufferSize;
                    RegistryUtils.WriteHkcuRegistryValue(Constants.MmSettingsKeyName, Constants.UsageLogBufferSizeValueName, Constants.DefaultLogBufferSize, RegistryValueKind.DWord);
                }
            }
            return _logBufferSize;
        }

        /// <summary>        
        /// Obtains the Default size limit of a Log Folder        
        /// </summary>        
        /// <returns>Default sie of the log folder</returns>        
        public int GetLogFolderSizeLimit()
        {
            if (_logFolderSizeLimit == 0)
            {
                _logFolderSizeLimit = (int)RegistryUtils.InitializeHkcuRegistryValue(
                    Constants.MmSettingsKeyName,
                    Constants.UsageLogFolderSizeLimitValueName,
                    Constants.DefaultLogFolderSizeLimit,
                    RegistryValueKind.DWord);

                if (_logFolderSizeLimit == 0)
                {
                    _logFolderSizeLimit = Constants.DefaultLogFolderSizeLimit;
                    RegistryUtils.WriteHkcuRegistryValue(Constants.MmSettingsKeyName, Constants.UsageLogFolderSizeLimitValueName, Constants.DefaultLogFolderSizeLimit, RegistryValueKind.DWord);
                }
            }
            return _logFolderSizeLimit;
        }

        /// <summary>
        /// Obtains the maximum amount of memory that each logfile can utilise
        /// </summary>
        /// <returns>Maximum size in bytes</returns>
        public long GetLogFileSizeLimit()
        {
            if (_logFileSizeLimit == 0)
            {
                object registryValue = RegistryUtils.InitializeHkcuRegistryValue(Constants.MmSettingsKeyName, Constants.UsageLogFileSizeLimitValueName, Constants.DefaultLogFileSizeLimit, RegistryValueKind.QWord);

                if (registryValue != null && registryValue is int)
                    _logFileSizeLimit = (int)registryValue;
                else if (registryValue != null && registryValue is long)
                    _logFileSizeLimit = (long)registryValue;
                else
                    _logFileSizeLimit = Constants.DefaultLogFileSizeLimit;
                
                if (_logFileSizeLimit == 0)
                {
                    _logFileSizeLimit = Constants.DefaultLogFileSizeLimit;
                    RegistryUtils.WriteHkcuRegistryValue(Constants.MmSettingsKeyName, Constants.UsageLogFileSizeLimitValueName, Constants.DefaultLogFileSizeLimit, RegistryValueKind.DWord);
                }
            }
            return _logFileSizeLimit;
        }

        /// <summary>
        /// Obtains the URI of the Log Server (where the logs are to be uploaded to)
        /// </summary>
        /// <returns>Server web URI</returns>
        public Uri GetServerUri()
        {
            if (_serverUri == null)
            {
                String uri = (String)RegistryUtils.ReadHklmRegistryValue(Constants.MmSettingsKeyName, Constants.UsageLogServerUriValueName);
                if (String.IsNullOrEmpty(uri))
                {
                    _serverUri = new Uri(Constants.DefaultServerUri);
                    RegistryUtils.WriteHklmRegistryValue(Constants.MmSettingsKeyName, Constants.UsageLogServerUriValueName, Constants.DefaultServerUri, RegistryValueKind.String);
                }
                else
                {
                    _serverUri = new Uri(uri);
                }
            }
            return _serverUri;
        }

        /// <summary>
        /// Obtains the timestamp of the last time the logfile was uploaded to the server
        /// </summary>
        /// <returns>Server upload timestamp</returns>
        public DateTime GetLastUploadTimestamp()
        {
            if (_lastUploadTimestamp == DateTime.MinValue)
            {
                Object registryValue = RegistryUtils.ReadHkcuRegistryValue(Constants.MmSettingsKeyName, Constants.UsageLogLastUploadTimestampValueName);
                Int64 lastUploadTimestamp = registryValue == null ? 0 : (Int64)registryValue;
                if (lastUploadTimestamp == 0)
                {
                    return DateTime.MinValue;
                }
                _lastUploadTimestamp = new DateTime(lastUploadTimestamp);
            }
            return _lastUploadTimestamp;
        }

        /// <summary>
        /// gets the number of milliseconds between attempts to upload the log file to the server
        /// </summary>
        /// <returns>milliseconds as a long value</returns>
        public long GetUploadInterval()
        {
            _uploadInterval = (long)RegistryUtils.InitializeHkcuRegistryValue(
                Constants.MmSettingsKeyName,
                Constants.UsageLogUploadIntervalValueName,
                Constants.DefaultUploadInterval,
                RegistryValueKind.QWord);

            if (_uploadInterval == 0)
            {
                _uploadInterval = Constants.DefaultUploadInterval;
                RegistryUtils.WriteHkcuRegistryValue(Constants.MmSettingsKeyName, Constants.UsageLogUploadIntervalValueName, Constants.DefaultUploadInterval, RegistryValueKind.QWord);
            }

            return _uploadInterval;

        }

        /// <summary>
        /// sets the number of milliseconds between attempts to upload the log file to the server
        /// </summary>
        /// <param name="uploadInterval"></param>
        public void SetUploadInterval(long uploadInterval)
        {
            if (uploadInterval > 0)
            {
                RegistryUtils.WriteHkcuRegistryValue(Constants.MmSettingsKeyName, Constants.UsageLogUploadIntervalValueName, uploadInterval, RegistryValueKind.QWord);
            }
        }

        public int GetFailedAttempts()
        {
            Object failedAttmempts = RegistryUtils.ReadHkcuRegistryValue(Constants.MmSettingsKeyName, Constants.UsageLogFailedAttmeptsValueName);
            if (failedAttmempts != null)
            {
                return Int32.Parse(failedAttmempts.ToString());
            }
            return 0;
        }

        public void SetFailedAttempts(Int32 failedAttempts)
        {
           RegistryUtils.WriteHkcuRegistryValue(Constants.MmSettingsKeyName, Constants.UsageLogFailedAttmeptsValueName, failedAttempts, RegistryValueKind.QWord);
        }


        /// <summary>
        /// Obtains whether the data collection should be done (enabled or disabled) based on the Registry flag
        /// </summary>
        /// <returns>True if the data collection should be enabled, False otherwise</returns>
        public Boolean GetAllowLogging()
        {
            Boolean allowLogging = false;
            object registryValue = RegistryUtils.ReadHkcuRegistryValue(Constants.MmSettingsKeyName, Constants.AllowLoggingValueName);
            object betaValue = RegistryUtils.ReadHkcuRegistryValue(Constants.MmSettingsKeyName, Constants.BetaLoggingValueName);

            if (registryValue != null)
            {
                if(Int32.Parse(registryValue.ToString()) == 1 || (betaValue != null && Int32.Parse(betaValue.ToString()) == 1))
                    allowLogging = true;
            }
            return allowLogging;
        }

        /// <summary>
        /// Obtains the installation folder path of MindManager Design Partner
        /// </summary>
        /// <returns>Installation folder of MindManager Design Partner</returns>
        public String GetInstallationPath()
        {
            if (String.IsNullOrEmpty(_installationPath))
            {
                _installationPath = RegistryUtils.ReadHklmRegistryValue(Constants.MmInstallerKeyName, Constants.MMInstallationPath) as String;
            }
            return _installationPath;
        }

        #endregion Public

        #region Private

        /// <summary>
        /// Obtains the currently-logged in username using WMI
        /// </summary>
        /// <returns></returns>
        private String GetCurrentUsername()
        {
            //
            // Obtain the currently-logged in username via WMI
            //
            String username = null;

            ManagementClass usr = new ManagementClass("Win32_ComputerSystem");
            ManagementObjectCollection usercoll = usr.GetInstances();                        

            // We want to make sure we do not have an empty string for the username.
            foreach (ManagementObject usrprop in usercoll)
            {
                String puttativeUsername = (string)usrprop["Username"];
                if (puttativeUsername != null && puttativeUsername.Length > 0)
                {
                    username = puttativeUsername;
                    break;                   
                }
            }
            int index = username.LastIndexOf(@"\");
            if (index != -1)
            {
                username = username.Substring(index + 1);
            }            

            return username;
        }

        #endregion Private

    }
}
