/*
 * Wraps registry access for the current-user and local-machine hives, where the hive-specific
 * methods only choose the root key. Reads open the key read-only and yield null when the key or
 * the value is missing. Writes create any missing key path and turn every exception into a false
 * result. Initialize joins the two: if nothing is stored it writes the default and returns it,
 * otherwise it returns the stored object unchanged.
 */
using System;
using Microsoft.Win32;


namespace Elnerex.UsageLog.Common.Utilities
{
    /// <summary>
    /// This class supplies local registry access.
    /// </summary>
    public static class RegistryUtils
    {
        #region Read Public Members
        public static Object ReadHkcuRegistryValue(String keyName, String valueName)
        {
            return ReadRegistryValue(Registry.CurrentUser, keyName, valueName);
        }

        public static Object ReadHklmRegistryValue(String keyName, String valueName)
        {
            return ReadRegistryValue(Registry.LocalMachine, keyName, valueName);
        }

        /// <summary>
        /// The key is opened inside using so its handle is released right after the read; GetValue
        /// returns an object typed by the stored kind, such as int for DWord, long for QWord and
        /// string for String, which callers then cast.
        /// </summary>
        public static Object ReadRegistryValue(RegistryKey hive, String keyName, String valueName)
        {
            Object value = null;
            using (RegistryKey key = hive.OpenSubKey(keyName))
            {
                if (key != null)
                {
                    value = key.GetValue(valueName);
                }
            }
            return value;
        }

        #endregion Read Public Members

        #region Write Public Members
        public static Boolean WriteHkcuRegistryValue(String keyName, String valueName, Object value, RegistryValueKind kind)
        {
            return WriteRegistryValue(Registry.CurrentUser, keyName, valueName, value, kind);
        }

        public static Boolean WriteHklmRegistryValue(String keyName, String valueName, Object value, RegistryValueKind kind)
        {
            return WriteRegistryValue(Registry.LocalMachine, keyName, valueName, value, kind);
        }

        public static Boolean WriteRegistryValue(RegistryKey hive, String keyName, String valueName, Object value, RegistryValueKind kind)
        {
            Boolean result = true;
            try
            {
                // CreateSubKey opens the key for writing, creating any path segments that do not
                // yet exist.
                using (RegistryKey key = hive.CreateSubKey(keyName))
                {
                    key.SetValue(valueName, value, kind);
                }
            }
            catch
            {
                // Any failure, for example no write access to the local-machine hive, is reported
                // as false instead of propagating.
                result = false;
            }
            return result;
        }
        #endregion Write Public Members

        #region Initialize Public Members

        public static Object InitializeHkcuRegistryValue(String keyName, String valueName, Object defaultValue, RegistryValueKind kind)
        {
            return InitializeRegistryValue(Registry.CurrentUser, keyName, valueName, defaultValue, kind);
        }

        public static Object InitializeHklmRegistryValue(String keyName, String valueName, Object defaultValue, RegistryValueKind kind)
        {
            return InitializeRegistryValue(Registry.LocalMachine, keyName, valueName, defaultValue, kind);
        }

        /// <summary>
        /// The default is returned even when writing it fails, because the write result is not
        /// checked; a stored value is returned as found, whatever its kind, which is why
        /// SettingsManager.GetLogFileSizeLimit accepts either int or long.
        /// </summary>
        public static Object InitializeRegistryValue(RegistryKey hive, String keyName, String valueName, Object defaultValue, RegistryValueKind kind)
        {
            Object value = defaultValue;

            // Read registry value 
            Object registryValue = ReadRegistryValue(hive, keyName, valueName);

            // If value does not exist ... 
            if (registryValue == null)
            {                
                WriteRegistryValue(hive, keyName, valueName, defaultValue, kind);
            }
            else
            {
                value = registryValue;
            }
            return value;
        }

        #endregion
    }
}
