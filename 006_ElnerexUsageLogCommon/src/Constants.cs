/*
 * Holds the shared names and defaults for the usage log: the per-user data folder, registry key
 * paths relative to a hive, and the value names that SettingsManager reads and writes through
 * RegistryUtils. It also holds the defaults written back when a value is missing or zero, unit
 * factors used by the size helpers, and the file name, process name and window title by which
 * Utils starts and stops the log sender.
 */
using System;

namespace Elnerex.UsageLog.Common
{
    /// <summary>
    /// This class contains all the constants.
    /// </summary>
    public static class Constants
    {
        #region Default path to log folder

        /// <summary>
        /// Built on each read from the current user's local application data folder, so it follows
        /// whoever is logged on; SettingsManager.GetLogFolderPath uses it only when the registry
        /// holds no custom data directory.
        /// </summary>
        public static String DefaultLocalUserDataDirectory
        {
            get
            {
                return System.IO.Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData), @"Elnerex\MindManager\10");
            }
        }

        /// <summary>
        /// Appended to the data directory, custom or default, to form the folder that holds every
        /// log file.
        /// </summary>
        public static String DesignPartnerFolderName
        {
            get
            {
                return "DesignPartner";
            }
        }
            

        #endregion

        #region Keys for Elnerex Design Partner

        /// <summary>
        /// Subkey paths relative to a hive; SettingsManager opens the settings key under the
        /// current-user hive for most values and under the local-machine hive for the server URI,
        /// and reads the installer key from the local-machine hive.
        /// </summary>
        public const String MmKeyName = "Software\\Elnerex\\MindManager\\10\\";
        public const String MmSettingsKeyName = "Software\\Elnerex\\MindManager\\10\\Settings\\";
        public const String MmInstallerKeyName = "Software\\Elnerex\\MindManager\\10\\Installer\\";

        #endregion Keys for Elnerex Design Partner

        #region Keys for Windows Registry

        /// <summary>
        /// Per-user Run key; Utils stores the log sender's full path here when starting it and
        /// deletes that value when stopping it.
        /// </summary>
        public const String WinStartUpApplns = "Software\\Microsoft\\Windows\\CurrentVersion\\Run";

        #endregion Keys for Windows Registry

        #region Values for Elnerex Design Partner

        /// <summary>
        /// Value names under the settings key; renaming any of them makes values already stored
        /// under the old name unreachable.
        /// </summary>
        public const String UserGuidValueName = "UserGuid";
        public const String UsageLogBufferSizeValueName = "UsageLogBufferSize";
        public const String UsageLogFileSizeLimitValueName = "UsageLogFileSizeLimit";
        public const String UsageLogServerUriValueName = "UsageLogServerUri";
        public const String UsageLogLastUploadTimestampValueName = "UsageLogLastUploadTimestamp";
        public const String UsageLogUploadIntervalValueName = "UsageLogUploadInterval";
        public const String AllowLoggingValueName = "AllowLogging";
        public const String BetaLoggingValueName = "BetaLogging";
        public const String UsageLogFolderSizeLimitValueName = "UsageLogFolderSizeLimit";
        public const String UsageLogFailedAttmeptsValueName = "UsageLogFailedAttmepts";
        public const String ProductVersionMajorValueName = "ProductVersionMajor";
        public const String ProductVersionMinorValueName = "ProductVersionMinor";
        public const String ProductVersionBuildValueName = "ProductVersionBuild";
        public const String ResourceLanguageValueName = "ResourceLanguage";
        public const String MMInstallationPath = "MainDir";
        public const String LocalUserDataDirectoryValueName = "LocalUserDataDirectory";

        /// <summary>
        /// Used when a stored value is absent or zero; the file limit works out to 512 * 1024 =
        /// 524,288 bytes.
        /// </summary>
        public const int DefaultLogBufferSize = 50;
        public const int DefaultLogFolderSizeLimit = 50;            // MB
        public const long DefaultLogFileSizeLimit = 512 * 1024;     // bytes
        public const Boolean DefaultUsageLogEnabled = false;
        public const String DefaultServerUri = "http://usagelogserver.example/UsageLogServer/UsageLogServer.srf";
        public const int MaxFailedAttempts = 10;
        /// <summary>
        /// Computed in int and then widened: 240 * 60 * 1000 = 14,400,000 ms, and 96 * 60 * 60 *
        /// 1000 = 345,600,000 ms, both well below the int limit.
        /// </summary>
        public const long DefaultUploadInterval = 240 * 60 * 1000 ;  // 4 hours in milliseconds
        public const long MaxUploadInterval = 96 * 60 * 60 * 1000; // 96 hours in milliseconds

        #endregion Values for Elnerex Design Partner

        #region Other

        /// <summary>
        /// PathUtils divides a byte total by BytesPerMegabyte with integer division, so 1,572,864
        /// bytes reports as 1 MB.
        /// </summary>
        public const int BytesPerKilobyte = 1024;
        public const int BytesPerMegabyte = 1024 * 1024;
        public const int MillisecondsPerSecond = 1000;

        /// <summary>
        /// The file name is looked up in the installation folder and used as the Run value name,
        /// the process name has no extension for GetProcessesByName, and the title locates the
        /// window to close.
        /// </summary>
        public const String LogSenderApplnName          = "MmDesignPartner.exe";
        public const String LogSenderProcessName        = "MmDesignPartner";
        public const String LogSenderWindowTitle        = "MindManager DesignPartner Application";

        #endregion Other

        #region Log Viewer Constants
        public const String TestLogFileName = "TestData.xml";
        public const String TestOutputLogFileName = "TestData-0000-0000-0000-000000000000";           
        #endregion
    }
}
