/*
 * Sets up and tears down the add-in's menu command and CSV export filter for one host application.
 * ExcelExportAddIn calls Create when the host connects it and Dispose when it disconnects it.
 * Between those calls, the host reaches the command only through the three handlers Create
 * attaches. Dispose detaches the same handlers and drops every reference the command holds.
 */
using System;
using Elnerex.MindManager.Interop;

namespace Elnerex.MmExcelExportAddIn
{
    internal partial class InteractiveExportToExcelCommand
    {
        /// <summary>
        /// Creates the command "ExportToExcelCommand" and the export filter for CSV files, and attaches
        /// their handlers.
        /// </summary>
        internal static InteractiveExportToExcelCommand Create(Application application)
        {
            InteractiveExportToExcelCommand command = new InteractiveExportToExcelCommand();
            // The ProgId without its last dot-separated part, e.g. "Elnerex.MmExcelExportAddIn.1"
            // becomes "Elnerex.MmExcelExportAddIn"; the command and the filter are both registered
            // under it.
            string programId                        = ExcelExportUtilities.GetProgramId(false);

            // Stored first, since IsCommandEnabled and the export read it once the handlers run.
            command._application            = application;

            command._menuCommand            = application.Commands.Add(programId, _internalMenuCommandName);
            command._menuCommand.Caption    = MmExcelExportAddIn.CommandCaption;
            command._menuCommand.ToolTip    = MmExcelExportAddIn.CommandToolTip;
            command._menuCommand.ImagePath  = ExcelExportUtilities.ImagePath(_smallImageFilename);
            command._menuCommand.LargeImagePath = ExcelExportUtilities.ImagePath(_largeImageFilename);

            command._menuCommand.UpdateState    += command.OnUpdateState;
            command._menuCommand.Click          += command.OnClick;

            // The filter text is built from the same resource format as the save-file dialog's
            // filter in GetFilePath, so both show the same file type.
            command._exportFilter           = application.ExportFilters.Add(programId, _fileExtension,
                String.Format(MmExcelExportAddIn.FileDialogFilter, _fileExtension));
            command._exportFilter.Export    += command.OnExport;

            return command;
        }

        /// <summary>
        /// Detaches the handlers from the command and the export filter.
        /// </summary>
        public void Dispose()
        {
            // Each part is checked for null, so a second call only clears _application again.
            if (_menuCommand != null)
            {
                _menuCommand.UpdateState    -= OnUpdateState;
                _menuCommand.Click          -= OnClick;
                _menuCommand                = null;
            }

            if (_exportFilter != null)
            {
                _exportFilter.Export        -= OnExport;
                _exportFilter               = null;
            }

            // Cleared last, so IsCommandEnabled reports false from here on.
            _application    = null;
        }
    }
}
