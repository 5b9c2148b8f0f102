using System;
using System.Runtime.InteropServices;
using Extensibility;
using Elnerex.MindManager.Interop;

namespace Elnerex.MmExcelExportAddIn
{
    /// <summary>
    /// The add-in class the host creates by its ProgId: it creates the export command when it is
    /// connected and disposes of it when it is disconnected.
    /// </summary>
    [Guid("5C37DDCE-F1F4-44DD-8A1D-B9C839463692"), ProgId("Elnerex.MmExcelExportAddIn.1")]
    public class ExcelExportAddIn : IDTExtensibility2
    {
        private InteractiveExportToExcelCommand _exportCommand;

        public void OnConnection(object application, ext_ConnectMode connectMode, object addInInst, ref Array custom)
        {
            _exportCommand  = InteractiveExportToExcelCommand.Create((Application)application);
        }

        public void OnDisconnection(ext_DisconnectMode removeMode, ref Array custom)
        {
            if (_exportCommand != null)
            {
                _exportCommand.Dispose();
                _exportCommand  = null;
            }
        }

        public void OnAddInsUpdate(ref Array custom)
        {
        }

        public void OnStartupComplete(ref Array custom)
        {
        }

        public void OnBeginShutdown(ref Array custom)
        {
        }
    }
}
