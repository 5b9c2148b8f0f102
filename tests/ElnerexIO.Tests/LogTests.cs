/*
 * Tests the client log through the one writer ClientLogManager.LogWriter exposes. The static
 * constructor creates a new temporary directory and initializes logging once, at Info level, with
 * Messages, Exception and Web included and Web excluded. Each test writes entries and reads back
 * only the text its own writes appended to messages.proxy.txt. A lock serializes each
 * write-and-read, so the offset taken before a write still marks where that write's entries begin.
 */
using System;
using System.IO;
using System.Net;
using Elnerex.IO.Log;
using Xunit;

namespace ElnerexIO.Tests
{
    // ClientLogManager keeps one logging host a process, set by its first InitializeClientLog call.
    public class LogTests
    {
        /// <summary>
        /// Ends in a separator because file names are appended to it by plain string concatenation.
        /// </summary>
        static readonly string Dir = Path.Combine(Path.GetTempPath(), "elnerex-log-" + Guid.NewGuid().ToString("N")) + "/";
        static readonly object Gate = new object();

        static LogTests()
        {
            Directory.CreateDirectory(Dir);
            // Web is both included and excluded, and the filtering test expects Web messages to be
            // dropped, so exclusion must win.
            new ClientLogManager().InitializeClientLog(Dir, true, false, LogLevel.LogInfo,
                new StringList(new[] { LogCategory.Messages, LogCategory.Exception, LogCategory.Web }),
                new StringList(new[] { LogCategory.Web }));
            // A second call changes nothing.
            new ClientLogManager().InitializeClientLog(Dir, true, true, LogLevel.LogDebug, null, null);
        }

        static string Log(Action write)
        {
            lock (Gate)
            {
                // Remembers the file length before writing, 0 if the file doesn't exist yet, so
                // only what write adds is read back.
                long start = File.Exists(Dir + "messages.proxy.txt") ? new FileInfo(Dir + "messages.proxy.txt").Length : 0;
                write();
                using (var stream = File.OpenRead(Dir + "messages.proxy.txt"))
                {
                    stream.Position = start;
                    return new StreamReader(stream).ReadToEnd();
                }
            }
        }

        static void Message(LogLevel level, string category, string text)
        {
            // The entry text is supplied as a delegate that formats it with
            // LogFormatter.LogWithType at the same level and category.
            ClientLogManager.LogWriter.Log(level, category, () => LogFormatter.LogWithType(level, text, category));
        }

        [Fact]
        public void MessagesAreWrittenAndFilteredByLevelAndCategory()
        {
            string text = Log(() =>
            {
                Message(LogLevel.LogInfo, LogCategory.Messages, "kept-info");
                Message(LogLevel.LogError, LogCategory.Messages, "kept-error");
                // Debug is below the Info level set at initialization, Xmpp is not an included
                // category, and Web is excluded. None of these may be written, and all carry
                // "dropped" so one DoesNotContain check covers them.
                Message(LogLevel.LogDebug, LogCategory.Messages, "dropped-debug");
                Message(LogLevel.LogInfo, LogCategory.Xmpp, "dropped-not-included");
                Message(LogLevel.LogInfo, LogCategory.Web, "dropped-excluded");
            });
            Assert.Contains("<l:Category>Messages</l:Category><l:Severity>Info</l:Severity>", text);
            Assert.Contains("<l:Body>kept-info</l:Body>", text);
            Assert.Contains("<l:Body>kept-error</l:Body>", text);
            Assert.DoesNotContain("dropped", text);
        }

        [Fact]
        public void ExceptionsAreWrittenAsXml()
        {
            string text = Log(() =>
            {
                ClientLogManager.LogWriter.LogException(new InvalidOperationException("plain <failure>"), LogLevel.LogError);
                ClientLogManager.LogWriter.LogException(new WebException("no route", WebExceptionStatus.ConnectFailure), LogLevel.LogError);
                // A 200 KiB message must produce a notice that the entry is too long.
                ClientLogManager.LogWriter.LogException(new Exception(new string('x', 200 * 1024)), LogLevel.LogError);
                // Below the Info level, so this exception must not be written.
                ClientLogManager.LogWriter.LogException(new Exception("too detailed"), LogLevel.LogDebug);
            });
            Assert.Contains("<Type>InvalidOperationException</Type>", text);
            // The message goes into a CDATA section, which keeps its angle brackets as text.
            Assert.Contains("<Message><![CDATA[plain <failure>]]></Message>", text);
            Assert.Contains("<Type>WebException</Type><Status>ConnectFailure</Status>", text);
            Assert.Contains("Log entry is too long", text);
            Assert.DoesNotContain("too detailed", text);
        }

        [Fact]
        public void FormatterStripsTheXmlDeclarationOfTheBody()
        {
            // Builds the entry text directly, with no file involved. The body's XML declaration
            // must be removed so the body holds just <a/>.
            string entry = LogFormatter.LogWithDescriptionById(LogLevel.LogWarning, "<?xml version=\"1.0\"?><a/>", "REST", "what", Guid.Empty);
            Assert.Contains("<l:Category>REST</l:Category><l:Severity>Warning</l:Severity>", entry);
            Assert.Contains("<l:Description>what</l:Description><l:Body><a/></l:Body>", entry);
        }
    }
}
