using System;
using System.IO;
using System.IO.Compression;


namespace Elnerex.UsageLog.Common.Utilities
{
    /// <summary>
    /// static class Compression
    /// Handles file compression and decompression
    /// </summary>
    public static class Compression
    {
        /// <summary>
        /// Compress a file into a .gzip archive
        /// </summary>
        /// <param name="fullFileName">Path and filename of the original file</param>
        /// <param name="overwrite">Indicated whether to override an existing file</param>
        /// <param name="errMessage">Output variable that stores error messages</param>
        /// <returns>Indicates whether the function succeeds of fails</returns>
        public static bool CompressFile(ref string fullFileName, bool overwrite, string errMessage)
        {
            try
            {
                byte[] original;
                FileStream outputFile;

                FileInfo originalFileInfo = new FileInfo(fullFileName);

                // Load the original data file into memory
                original = new byte[(int)originalFileInfo.Length];
                FileStream originalFile = new FileStream(originalFileInfo.FullName, FileMode.Open);
                originalFile.Read(original, 0, (int)originalFileInfo.Length);
                originalFile.Close();
                
                // Modify the filename
                fullFileName = fullFileName + ".gzip";

                // Open an output file
                if (overwrite)
                    outputFile = new FileStream(fullFileName, FileMode.Create);
                else
                    outputFile = new FileStream(fullFileName, FileMode.CreateNew);

                // Save compressed file
                GZipStream zipStream = new GZipStream(outputFile, CompressionMode.Compress);
                zipStream.Write(original, 0, original.Length);
                zipStream.Close();

                return true;

            }
            catch(Exception e)
            {
                errMessage = e.Message;
                return false;
            }
        }

        /// <summary>
        /// Decompress the specified file and create an original XML file from it
        /// </summary>
        /// <param name="inputFileName">Compressed (.gzip) file to be decompressed</param>
        /// <param name="outputFileName">XML file to be created</param>
        /// <param name="overwrite">Indicated whether to override an existing file</param>
        /// <param name="errMessage">Output variable that stores error messages</param>
        /// <returns></returns>
        public static bool DecompressFile(string inputFileName, string outputFileName, bool overwrite, string errMessage)
        {
            try
            {
                FileInfo inputFileInfo = new FileInfo(inputFileName);

                FileStream inputFileStream = new FileStream(inputFileInfo.FullName, FileMode.Open); 
                GZipStream zipStream = new GZipStream(inputFileStream, CompressionMode.Decompress, true);
                FileStream outputFileStream = new FileStream(outputFileName, FileMode.Create);

                int nextByte;

                while ((nextByte = zipStream.ReadByte()) != -1)
                    outputFileStream.WriteByte((byte)nextByte);

                inputFileStream.Close();
                outputFileStream.Close();
                zipStream.Close();

                return true;

            }
            catch (Exception e)
            {
                errMessage = e.Message;
                return false;
            }
        }

    }
}
