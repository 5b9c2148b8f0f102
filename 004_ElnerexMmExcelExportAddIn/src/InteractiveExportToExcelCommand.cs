using System;
using Elnerex.MindManager.Interop;

namespace Elnerex.MmExcelExportAddIn
{
    /// <summary>
    /// Implementation of an interactive command (i.e. a command for which UI elements are added to the application
    /// by the client).
    /// </summary>
    internal partial class InteractiveExportToExcelCommand : InteractiveCommandBase, IDisposable
    {
        #region "Private Members"

        private const string _smallImageFilename    = "DocCSV_16x16.png";
        private const string _largeImageFilename    = "DocCSV_32x32.png";
        private const string _fileExtension         = "csv";

        /// <summary>
        /// This name is used for the internal command and the name associated with the UpdateState function pointer.
        /// </summary>
        private const string _internalMenuCommandName       = "ExportToExcelCommand";

        /// <summary>
        /// This member is used to hold a reference of the command we created so it can be properly disposed
        /// of when the add-in is unloaded.
        /// </summary>
        private Command _menuCommand;
        private ExportFilter _exportFilter;

        #endregion


        #region "Construction"

        private InteractiveExportToExcelCommand()
        {
        }

        #endregion


        #region "MindManager Interop (Called by MindManager)"

        private void OnUpdateState(ref bool isEnabled, ref bool isChecked)
        {
            isChecked = false;
            isEnabled = IsCommandEnabled();
        }

        private void OnExport(Document document, string filePath, out bool isSucceeded)
        {
            isSucceeded =
                Execute(document, null, LockableOptions.None, filePath, true, _enableTaskInfoExport);
        }

        private void OnClick()
        {
            String filePath = String.Empty;

            if (ExcelExportUtilities.GetFilePath(true, _application, _fileExtension, out filePath))
            {
                Execute(_application.ActiveDocument, null, LockableOptions.None, filePath, true, _enableTaskInfoExport);
            }
        }

        #endregion    
    }
}
