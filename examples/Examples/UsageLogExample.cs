/*
 * Prints each usage-log setting read through the SettingsManager instance, and when a file is
 * named, compresses it, decompresses the result to FILE.restored and compares that text with the
 * original. The exit code is 0 only when compression reported success and the restored text
 * matches.
 */
using System;
using System.IO;
using Elnerex.UsageLog.Common;
using Elnerex.UsageLog.Common.Utilities;

namespace Examples
{
    // usagelog [FILE]: prints the usage-log settings (kept in the registry), then gzips FILE and restores it.
    static class UsageLogExample
    {
        public static int Run(string[] args)
        {
            SettingsManager settings = SettingsManager.GetSettings();
            Console.WriteLine("UserGuid          {0}", settings.GetUserGuid());
            Console.WriteLine("LogFolderPath     {0}", settings.GetLogFolderPath());
            Console.WriteLine("LogFilePath       {0}", settings.GetLogFilePath());
            Console.WriteLine("LogArchive        {0}", settings.GetLogArchiveFilename());
            Console.WriteLine("LogBufferSize     {0}", settings.GetLogBufferSize());
            Console.WriteLine("LogFolderLimit    {0}", settings.GetLogFolderSizeLimit());
            Console.WriteLine("LogFileLimit      {0}", settings.GetLogFileSizeLimit());
            Console.WriteLine("ServerUri         {0}", settings.GetServerUri());
            Console.WriteLine("LastUpload        {0}", settings.GetLastUploadTimestamp());
            Console.WriteLine("UploadInterval    {0}", settings.GetUploadInterval());
            Console.WriteLine("FailedAttempts    {0}", settings.GetFailedAttempts());
            Console.WriteLine("AllowLogging      {0}", settings.GetAllowLogging());
            Console.WriteLine("InstallationPath  {0}", settings.GetInstallationPath());
            // With no file argument only the settings are printed, and the run ends with 0.
            if (args.Length == 0)
                return 0;

            string file = args[0];
            string restored = file + ".restored";
            // file is passed by reference, so after the call it holds whatever path CompressFile
            // left in it; that path is printed and then decompressed.
            bool compressed = Compression.CompressFile(ref file, true, null);
            Console.WriteLine("compressed to {0}: {1}", file, compressed);
            bool decompressed = Compression.DecompressFile(file, restored, true, null);
            // The original is read through args[0], since file may no longer name it; && skips
            // both reads when decompression failed.
            bool same = decompressed && File.ReadAllText(restored) == File.ReadAllText(args[0]);
            Console.WriteLine("restored to {0}: {1}, same content: {2}", restored, decompressed, same);
            return compressed && same ? 0 : 1;
        }
    }
}
