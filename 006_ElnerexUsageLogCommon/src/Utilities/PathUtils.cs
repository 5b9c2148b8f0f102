using System;
using System.IO;

namespace Elnerex.UsageLog.Common.Utilities
{
    /// <summary>
    /// A utility class with methods that manipulate paths in a file system.
    /// </summary>
    public class PathUtils
    {
        /// <summary>
        ///  Deletes the oldest file off the logfile folder to gain room to log new events.
        /// </summary>
        /// <param name="folderPath"></param>
        public static void DeleteOldestFile(String folderPath)
        {
            try
            {
                DirectoryInfo dir = new DirectoryInfo(folderPath);

                FileInfo[] files = dir.GetFiles();

                // Initialize the variable holding the oldest timestamp.
                DateTime oldestTime = DateTime.Now;

                FileInfo oldestFile = null;

                foreach (FileInfo file in files)
                {
                    if (file.CreationTime < oldestTime)
                    {
                        oldestTime = file.CreationTime;
                        oldestFile = file;
                    }
                }

                File.Delete(oldestFile.FullName);
            }
            catch
            {
                throw;
            }
        }

        /// <summary>
        /// Calculates and returns the cumulative size of all the files in a folder.
        /// </summary>
        /// <param name="folderPath">Folder who's size is to be returned.</param>
        /// <returns>The size in megabytes.</returns>
        public static long GetFolderSizeInMegabytes(String folderPath)
        {
            long folderSize = 0; // in bytes.

            try
            {
                DirectoryInfo dir = new DirectoryInfo(folderPath);

                FileInfo[] files = dir.GetFiles();

                foreach (FileInfo file in files)
                {
                    folderSize += file.Length;
                }
            }
            catch
            {
                throw;
            }

            return folderSize / Constants.BytesPerMegabyte;
        }
    }
}
