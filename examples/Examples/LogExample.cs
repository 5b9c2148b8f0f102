/*
 * Initializes the client log in DIR at info level with Xmpp in the category list, writes each
 * message argument through the static LogWriter, adds two entries that the filtering drops and one
 * caught exception, then prints messages.proxy.txt.
 */
using System;
using System.IO;
using Elnerex.IO.Log;

namespace Examples
{
    // log DIR MESSAGE...: writes each message and one exception to DIR/messages.proxy.txt.
    static class LogExample
    {
        public static int Run(string[] args)
        {
            if (args.Length < 2)
            {
                Console.Error.WriteLine("usage: log DIR MESSAGE...");
                return 2;
            }
            // A trailing separator is added because the log file's path below is built by plain
            // concatenation.
            string dir = Path.GetFullPath(args[0]) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(dir);
            new ClientLogManager().InitializeClientLog(dir, true, true, LogLevel.LogInfo, null, new StringList(new[] { LogCategory.Xmpp }));
            for (int i = 1; i < args.Length; i++)
            {
                // Copied into a loop-local so each lambda captures its own message; the lambda
                // body runs only if the writer invokes it.
                string message = args[i];
                ClientLogManager.LogWriter.Log(LogLevel.LogInfo, LogCategory.Messages, () => LogFormatter.LogMessage(LogLevel.LogInfo, message));
            }
            // Filtered out: above the level, and an excluded category.
            ClientLogManager.LogWriter.Log(LogLevel.LogDebug, LogCategory.Messages, () => LogFormatter.LogMessage(LogLevel.LogDebug, "debug detail"));
            ClientLogManager.LogWriter.Log(LogLevel.LogInfo, LogCategory.Xmpp, () => LogFormatter.LogMessage(LogLevel.LogInfo, "xmpp detail"));
            try
            {
                throw new InvalidOperationException("example failure");
            }
            catch (Exception e)
            {
                ClientLogManager.LogWriter.LogException(e, LogLevel.LogError);
            }
            Console.WriteLine(File.ReadAllText(dir + "messages.proxy.txt"));
            return 0;
        }
    }
}
