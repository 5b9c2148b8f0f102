using System;
using System.ComponentModel;
using System.Runtime.InteropServices;              // used for ProgIdAttribute
using System.Windows.Forms;


namespace Elnerex.MmExcelExportAddIn
{
    /// <summary>
    /// This class, ExcelExportUtilities, contains a collection of helper methods
    /// for locating images, showing error messages and building the add-in's registry key.
    /// </summary>
    internal static class ExcelExportUtilities
    {
        /// <summary>
        /// This function returns the fullpath image file name given the
        /// file name. The images are expected to live in "sys" in the same
        /// directory as this add-in's assembly. The function always returns the
        /// path of the image even if it doesn't exist.
        /// </summary>
        /// <param name="fileName">Name of the image file to find.</param>
        /// <returns>The full path of the image.</returns>
        internal static string ImagePath(string fileName)
        {
            // Find the pathname for the DLL
            System.Reflection.Assembly thisA = System.Reflection.Assembly.GetExecutingAssembly();

            // Pick apart strings to build path
            String imagesPath     = thisA.Location;
            
            imagesPath            = System.IO.Path.GetDirectoryName(imagesPath);
            imagesPath            = System.IO.Path.Combine(imagesPath, "sys");

            imagesPath            = System.IO.Path.Combine(imagesPath, fileName);

            return imagesPath;
        }


        /// <summary>
        /// This function displays a message box with title, caption and OK button.
        /// </summary>
        /// <param name="se">The <see cref="System.Exception"/> thrown.</param>
        /// <param name="caption">The caption of the message box.</param>
        internal static void HandleError(System.Exception se, String caption)
        {      
            MessageBoxOptions mbOptions = new MessageBoxOptions();
            MessageBox.Show(null, se.Message, caption, MessageBoxButtons.OK, MessageBoxIcon.Hand,
                MessageBoxDefaultButton.Button1, mbOptions);
        }

        /// <summary>
        /// This function asks the user, in a save-file dialog, for the name of a file with the given
        /// extension. The active document's name is offered first.
        /// </summary>
        /// <returns>True if the user chose a file.</returns>
        internal static bool GetFilePath(bool overwritePrompt, Elnerex.MindManager.Interop.Application application,
            string fileExtension, out string filePath)
        {
            filePath    = String.Empty;

            using (SaveFileDialog dialog = new SaveFileDialog())
            {
                dialog.OverwritePrompt  = overwritePrompt;
                dialog.DefaultExt       = fileExtension;
                dialog.Filter           = String.Format(MmExcelExportAddIn.FileDialogFilter, fileExtension);

                if (application.ActiveDocument != null)
                {
                    dialog.FileName     = System.IO.Path.ChangeExtension(application.ActiveDocument.Name, fileExtension);
                }

                if (dialog.ShowDialog() != DialogResult.OK)
                {
                    return false;
                }

                filePath    = dialog.FileName;
            }

            return true;
        }

        internal static string GetProgramId(bool includeVersion)
        {
            AttributeCollection attributes  = TypeDescriptor.GetAttributes(typeof(ExcelExportAddIn));
            ProgIdAttribute progIdAttr      = (ProgIdAttribute)attributes[typeof(ProgIdAttribute)];

            if (includeVersion)
            {
                return progIdAttr.Value;
            }

            string revisedStr   = progIdAttr.Value;

            int versionStart    = progIdAttr.Value.LastIndexOf('.');

            if (versionStart > 0)
            {
                revisedStr  = progIdAttr.Value.Substring(0, versionStart);
            }

            return revisedStr;
        }

        internal static string GetAddInRegistryKey()
        {
            string strVersion   = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Major.ToString();

            return @"Software\Elnerex\MindManager\" + strVersion + @"\AddIns\" + GetProgramId(true);
        }
    }
}
