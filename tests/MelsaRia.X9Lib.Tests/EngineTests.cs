/*
 * Checks the X9Lib calls that leave X9 files unchanged: version, the licence queries, reading the
 * 01 header, and the trace and logging switches. Each instance works in its own temporary folder.
 */
using System;
using System.IO;
using MelsaRia.Licensing;
using MelsaRia.X9Lib;
using Xunit;
using B = MelsaRia.X9Lib.Tests.X9FileBuilder;

namespace MelsaRia.X9Lib.Tests
{
    /// <summary>Version, licence, header and trace calls of the stand-in engine.</summary>
    public class EngineTests
    {
        readonly string dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "x9e" + Guid.NewGuid().ToString("N"))).FullName;

        [Fact]
        public void GetVersion_NamesTheStandIn()
        {
            Assert.Equal(X9Result.Success, new X9Lib().GetVersion(out string name, out int major, out _, out _, out _));
            Assert.Contains("stand-in", name);
            Assert.Equal(1, major);
        }

        [Fact]
        public void Licence_IsAlwaysRefused()
        {
            // The licence calls report a free version with zero bits and no users available, and
            // enabling an apps file fails.
            var lib = new X9Lib();
            Assert.Equal(X9Result.Success, lib.GetLicenseInfo(out string expiry, out int bits));
            Assert.Equal("Free Version", expiry);
            Assert.Equal(0, bits);
            lib.UsersAvailable(LicProductCode.Ax9Lib, out _, out int available);
            Assert.Equal(0, available);
            Assert.Equal(X9Result.Error, lib.SecurityEnableAppsFile(Path.Combine(dir, "keys"), 104, "user", 1, 2));
        }

        [Fact]
        public void GetHeaderInFile_ReadsThe01Record()
        {
            var lib = new X9Lib { WorkingDirectory = dir };
            string file = B.Standard(100).Write(Path.Combine(dir, "a.x9"));
            // The destination routing, name and creation date read here are the ones the builder's
            // standard header writes.
            Assert.Equal(X9Result.Success, lib.GetHeaderInFile(file, out string destRouting, out _, out string destName, out _, out string date, out _, out _));
            Assert.Equal("123456780", destRouting);
            Assert.Equal("DEST BANK", destName);
            Assert.Equal("20240131", date);
            File.WriteAllText(file, "no header");
            // A file that no longer starts with a 01 record gives code 24, the same code
            // FactsTests gets for a missing file.
            Assert.Equal((X9Result)24, lib.GetHeaderInFile(file, out _, out _, out _, out _, out _, out _, out _));
        }

        [Fact]
        public void Trace_WritesMessagesWhileOnAndErrorsAlways()
        {
            string trace = Path.Combine(dir, "DebugLog.txt");
            var lib = new X9Lib { WorkingDirectory = dir, EnableVerboseLogging = true };
            // The second argument turns tracing on or off. Once it is off, plain messages are
            // dropped, but LogErrorMessage still writes.
            lib.EnableTrace(trace, true);
            lib.LogMessage("first message");
            lib.EnableTrace(trace, false);
            lib.LogMessage("second message");
            lib.LogErrorMessage("an error");
            string text = File.ReadAllText(trace);
            Assert.Contains("first message", text);
            Assert.DoesNotContain("second message", text);
            Assert.Contains("an error", text);

            string file = B.Standard(100).Write(Path.Combine(dir, "a.x9"));
            // With logging off, reading a file must neither create a.log beside it nor switch
            // logging back on.
            var quiet = new X9Lib { WorkingDirectory = dir, EnableLogging = false };
            Assert.Equal(X9Result.Success, quiet.GetItemsInFile(file, out _, out _, out _, out _));
            Assert.False(quiet.EnableLogging);
            Assert.False(File.Exists(Path.Combine(dir, "a.log")));
        }
    }
}
