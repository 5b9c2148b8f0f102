/*
 * Offers error dialogs, parsing of month-day-year registry date strings, and starting or stopping
 * the log sender executable. The executable is located in the installation folder that
 * SettingsManager reads from the registry. Both the start and stop routines return quietly when
 * that path is empty or the executable is absent. Starting skips any launch while a process with
 * the sender's name is running; otherwise it launches the executable and records it in the
 * per-user Run key. Stopping sends WM_CLOSE to the window found by its title and removes that Run
 * entry.
 */
using System;
using System.Windows.Forms;
using Elnerex.UsageLog.Common;

namespace Elnerex.UsageLog.Common.Utilities
{
    /// <summary>
    /// General utility methods.
    /// </summary>
    public static class Utils
    {
        /// <summary>
        /// 0x10 is the Win32 WM_CLOSE message identifier, which asks a window to close.
        /// </summary>
        private static readonly UInt32 WM_CLOSE = 0x10;
        private static readonly String ExceptionDialogCaption = "Elnerex MindManager";

        #region DLL import.

        [System.Runtime.InteropServices.DllImport("User32.dll")]
        public static extern Int64 SendMessage(UInt32 hwnd, UInt32 wMsg, IntPtr wParam, IntPtr lParam);

        [System.Runtime.InteropServices.DllImport("User32.dll")]
        public static extern UInt32 FindWindow(String lpClassName, String lpWindowName);
        #endregion DLL import.

        /// <summary>
        /// Displays exception dialog to the user.
        /// </summary>
        /// <param name="ex">Exception object.</param>
        public static void HandleError(Exception ex)
        {
            // The stack trace follows the message on a new line, so the dialog shows where the
            // exception arose.
            String errorMessage = String.Format("{0}\n{1}", ex.Message, ex.StackTrace);
            MessageBox.Show(null, errorMessage, ExceptionDialogCaption, MessageBoxButtons.OK, MessageBoxIcon.Error);
        }


        public static void ShowExceptionDialog(String message)
        {
            MessageBox.Show(message, ExceptionDialogCaption, MessageBoxButtons.OK, MessageBoxIcon.Error);
        }

        /// <summary>
        /// Converts a date/time string in the Design Partner Registry database (e.g. "8-21-2012|09:31:16") to a DateTime object.
        /// </summary>
        /// <param name="dateTime">date/time string.</param>
        /// <returns>DateTime object for the specified date/time string.</returns>
        public static DateTime ParseMmRegistryDateTime(String dateTime)
        {
            DateTime parsedDateTime = DateTime.MinValue;
            char[] separators = { '-', '|', ':' };
            // Splitting on all three separators turns "8-21-2012|09:31:16" into six parts read as
            // month 8, day 21, year 2012, then 9, 31 and 16.
            String[] comps = dateTime.Split(separators);

            try
            {
                int month = int.Parse(comps[0]);
                int day = int.Parse(comps[1]);
                int year = int.Parse(comps[2]);
                int hours = int.Parse(comps[3]);
                int minutes = int.Parse(comps[4]);
                int seconds = int.Parse(comps[5]);

                // The result is marked UTC; no time zone conversion is applied to the parsed
                // fields.
                parsedDateTime = new DateTime(year, month, day, hours, minutes, seconds, DateTimeKind.Utc);
            }
            catch (Exception)
            {
                // Too few parts, a non-numeric part or an out-of-range date all surface as this
                // one ArgumentException with a fixed message.
                throw new System.ArgumentException("Cannot parse date/time string.");
            }

            return parsedDateTime;
        }

        public static void StartLogSenderService()
        {
            String installPath = SettingsManager.GetSettings().GetInstallationPath();

            if (String.IsNullOrEmpty(installPath))
                return;

            if (!installPath.EndsWith(@"\"))
                installPath += @"\";

            // FileInfo resolves the built string to a full path, and that full path is what gets
            // launched and stored in the Run key.
            System.IO.FileInfo file = new System.IO.FileInfo(installPath + @"\" + Constants.LogSenderApplnName);
            if (!file.Exists)
                return;

            // If any process with the sender's name is already running, nothing is launched and
            // the Run entry is not written.
            System.Diagnostics.Process[] proc = System.Diagnostics.Process.GetProcessesByName(Constants.LogSenderProcessName);
            if (proc.Length > 0)
                return;

            System.Diagnostics.Process process = new System.Diagnostics.Process();
            process.StartInfo.FileName = file.FullName;
            process.EnableRaisingEvents = true;
            process.Start();

            using (Microsoft.Win32.RegistryKey key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(Constants.WinStartUpApplns, true))
            {
                // The value name is the executable's file name, the same name StopLogSenderService
                // deletes.
                key.SetValue(Constants.LogSenderApplnName, file.FullName);
            }
        }

        public static void StopLogSenderService()
        {
            String installPath = SettingsManager.GetSettings().GetInstallationPath();

            if (String.IsNullOrEmpty(installPath))
                return;

            if (!installPath.EndsWith(@"\"))
                installPath += @"\";

            System.IO.FileInfo file = new System.IO.FileInfo(installPath + @"\" + Constants.LogSenderApplnName);
            if (!file.Exists)
                return;

            try
            {
                // The window is matched by title alone, with a null class name.
                uint hwnd = FindWindow(null, Constants.LogSenderWindowTitle);
                SendMessage(hwnd, WM_CLOSE, IntPtr.Zero, IntPtr.Zero);

                // Because this follows SendMessage inside the same try, an exception there leaves
                // the Run entry in place, and the empty catch hides it.
                using (Microsoft.Win32.RegistryKey key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(Constants.WinStartUpApplns, true))
                {
                    key.DeleteValue(Constants.LogSenderApplnName);
                }
            }
            catch (Exception)
            {
            }
        }
    }
}
