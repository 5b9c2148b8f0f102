using System.Threading;
using System.Windows.Forms;

namespace Elnerex.Wildcat.RestClient
{
  /// <summary>
  /// Keeps a Windows Forms synchronization context on the thread that sends the requests, so that responses come
  /// back on that (UI) thread.
  /// </summary>
  internal static class RestSyncronizationContext
  {
    private static WindowsFormsSynchronizationContext _context;

    public static void SetSynchronizationContext()
    {
      if (!(SynchronizationContext.Current is WindowsFormsSynchronizationContext))
      {
        _context = new WindowsFormsSynchronizationContext();
        SynchronizationContext.SetSynchronizationContext(_context);
      }
    }

    public static void VerifyCurrentSynchronizationContext()
    {
      if (!(SynchronizationContext.Current is WindowsFormsSynchronizationContext))
      {
        LogWriter.LogInternalError("REST response received outside the UI thread");
      }
    }

    public static void DisposeSynchronizationContext()
    {
      if (_context != null)
      {
        _context.Dispose();
        _context = null;
      }
    }
  }
}
