using Elnerex.IO.Log;
using Elnerex.IO.Log.Client;

namespace Elnerex.Wildcat.RestClient
{
  /// <summary>
  /// Writes the REST client's entries to the client log (category REST), once the host has initialized it
  /// through <see cref="ClientLogManager"/>.
  /// </summary>
  internal static class LogWriter
  {
    public static void LogInfo(string message)
    {
      Log(LogLevel.LogInfo, message);
    }

    public static void LogInternalError(string message)
    {
      Log(LogLevel.LogError, message);
    }

    private static void Log(LogLevel level, string message)
    {
      IClientLogWriter writer = ClientLogManager.LogWriter;
      if (writer != null)
      {
        writer.Log(level, LogCategory.Rest, () => LogFormatter.LogMessage(level, message));
      }
    }
  }
}
