/*
 * Exercises the usage-log library's settings, compression, folder-size and date helpers, with the
 * registry kept as files under the temporary HOME. The static constructor runs once, before any
 * test, and leaves HOME existing and, under /tmp/elnerex-, emptied. So the settings tests start
 * from a registry with no values. The file tests each work in their own subfolder from Temp, so
 * they never see each other's files. What the library writes is read back through its own
 * RegistryUtils, or found on disk as Mono's values.xml files.
 */
using System;
using System.IO;
using Elnerex.UsageLog.Common;
using Elnerex.UsageLog.Common.Utilities;
using Microsoft.Win32;
using Xunit;

namespace ElnerexUsageLogCommon.Tests
{
    // Mono keeps HKCU under $HOME/.mono/registry and HKLM under $MONO_REGISTRY_PATH: home.runsettings points both at a temporary folder.
    public class UsageLogTests
    {
        /// <summary>
        /// Must be set when the tests run: a null HOME makes StartsWith in the static constructor
        /// throw.
        /// </summary>
        static readonly string Home = Environment.GetEnvironmentVariable("HOME");

        static UsageLogTests()
        {
            // Start from an empty registry, and never touch a real home.
            if (Home.StartsWith("/tmp/elnerex-") && Directory.Exists(Home))
                Directory.Delete(Home, true);
            // Runs whether or not the delete happened, so a HOME outside /tmp/elnerex- is kept as
            // it is but is still sure to exist.
            Directory.CreateDirectory(Home);
        }

        /// <summary>
        /// Folder name is a GUID in format N (32 hex digits, no hyphens), so each call gets a
        /// fresh, empty folder below HOME.
        /// </summary>
        static string Temp()
        {
            string dir = Path.Combine(Home, Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            return dir;
        }

        [Fact]
        public void SettingsRoundTripThroughTheRegistry()
        {
            SettingsManager settings = SettingsManager.GetSettings();
            // On an empty registry the first call is expected to create a non-empty GUID and store
            // it in HKCU under the settings key, as the next two asserts check.
            Guid user = settings.GetUserGuid();
            Assert.NotEqual(Guid.Empty, user);
            Assert.Equal(user.ToString(), RegistryUtils.ReadHkcuRegistryValue(Constants.MmSettingsKeyName, Constants.UserGuidValueName));
            // Proves the value reached disk: Mono keeps each key as a values.xml file somewhere
            // below $HOME/.mono/registry.
            Assert.NotEmpty(Directory.GetFiles(Path.Combine(Home, ".mono", "registry"), "values.xml", SearchOption.AllDirectories));
            // The log file name is the GUID's default string form plus .txt.
            Assert.Equal(user + ".txt", settings.GetLogFilename());
            Assert.Equal(Constants.DefaultLogBufferSize, settings.GetLogBufferSize());
            Assert.Equal(Constants.DefaultLogFileSizeLimit, settings.GetLogFileSizeLimit());
            Assert.Equal(new Uri(Constants.DefaultServerUri), settings.GetServerUri());
            // The default server URI is expected not only to be returned but also written to HKLM.
            Assert.Equal(Constants.DefaultServerUri, RegistryUtils.ReadHklmRegistryValue(Constants.MmSettingsKeyName, Constants.UsageLogServerUriValueName));

            settings.SetUploadInterval(1234);
            // Zero is expected to be ignored: after 1234 then 0, the stored interval is still
            // 1234.
            settings.SetUploadInterval(0);
            Assert.Equal(1234L, settings.GetUploadInterval());
            settings.SetFailedAttempts(3);
            Assert.Equal(3, settings.GetFailedAttempts());
        }

        [Fact]
        public void LoggingIsAllowedOnlyWhenAllowLoggingExists()
        {
            SettingsManager settings = SettingsManager.GetSettings();
            // Trace of the states: BetaLogging=1 alone gives false; adding AllowLogging=0 gives
            // true; BetaLogging=0 with AllowLogging=0 gives false; AllowLogging=1 gives true
            // again.
            RegistryUtils.WriteHkcuRegistryValue(Constants.MmSettingsKeyName, Constants.BetaLoggingValueName, 1, RegistryValueKind.DWord);
            Assert.False(settings.GetAllowLogging());
            RegistryUtils.WriteHkcuRegistryValue(Constants.MmSettingsKeyName, Constants.AllowLoggingValueName, 0, RegistryValueKind.DWord);
            Assert.True(settings.GetAllowLogging());
            RegistryUtils.WriteHkcuRegistryValue(Constants.MmSettingsKeyName, Constants.BetaLoggingValueName, 0, RegistryValueKind.DWord);
            Assert.False(settings.GetAllowLogging());
            RegistryUtils.WriteHkcuRegistryValue(Constants.MmSettingsKeyName, Constants.AllowLoggingValueName, 1, RegistryValueKind.DWord);
            Assert.True(settings.GetAllowLogging());
        }

        [Fact]
        public void CompressedFileIsGzipAndRestores()
        {
            string file = Path.Combine(Temp(), "log.txt");
            File.WriteAllText(file, "<entry>usage</entry>\n");
            string original = file;
            Assert.True(Compression.CompressFile(ref file, true, null));
            // The ref argument is expected to come back as the compressed file's path, the
            // original name plus .gzip.
            Assert.Equal(original + ".gzip", file);
            byte[] gz = File.ReadAllBytes(file);
            // 0x1f 0x8b are the two magic bytes every gzip stream starts with (RFC 1952).
            Assert.Equal(new byte[] { 0x1f, 0x8b }, new[] { gz[0], gz[1] });
            string again = original;
            // A second compression of the same source with false is expected to fail and leave the
            // existing .gzip bytes as they were.
            Assert.False(Compression.CompressFile(ref again, false, null));
            Assert.Equal(gz, File.ReadAllBytes(file));
            Assert.True(Compression.DecompressFile(file, original + ".out", true, null));
            Assert.Equal("<entry>usage</entry>\n", File.ReadAllText(original + ".out"));

            string missing = Path.Combine(Home, "missing.txt");
            // Failures come back as false rather than as exceptions: here for a source that does
            // not exist, and next for decompressing the original path instead of the .gzip.
            Assert.False(Compression.CompressFile(ref missing, true, null));
            Assert.False(Compression.DecompressFile(original, original + ".bad", true, null));
        }

        [Fact]
        public void FolderHelpersDeleteTheOldestFileAndSumSizes()
        {
            string dir = Temp();
            File.WriteAllBytes(Path.Combine(dir, "old"), new byte[Constants.BytesPerMegabyte]);
            // Creation times, not names or write order, decide which file is oldest: "old" is set
            // two days back, "new" one day back.
            File.SetCreationTime(Path.Combine(dir, "old"), DateTime.Now.AddDays(-2));
            File.WriteAllBytes(Path.Combine(dir, "new"), new byte[Constants.BytesPerMegabyte + 10]);
            File.SetCreationTime(Path.Combine(dir, "new"), DateTime.Now.AddDays(-1));
            // 1 MiB plus 1 MiB + 10 bytes is expected to report 2, so the 10 extra bytes do not
            // push the total to 3.
            Assert.Equal(2, PathUtils.GetFolderSizeInMegabytes(dir));
            PathUtils.DeleteOldestFile(dir);
            Assert.Equal(new[] { "new" }, Array.ConvertAll(Directory.GetFiles(dir), Path.GetFileName));
        }

        [Fact]
        public void RegistryDateTimeIsParsedAsUtc()
        {
            // Month-day-year, then a pipe, then the time; the result must carry DateTimeKind.Utc,
            // and a dotted date must throw ArgumentException.
            DateTime parsed = Utils.ParseMmRegistryDateTime("8-21-2012|09:31:16");
            Assert.Equal(new DateTime(2012, 8, 21, 9, 31, 16, DateTimeKind.Utc), parsed);
            Assert.Equal(DateTimeKind.Utc, parsed.Kind);
            Assert.Throws<ArgumentException>(() => Utils.ParseMmRegistryDateTime("21.08.2012"));
        }
    }
}
