/*
 * Runs the qualifier X9qLib.TestExchangeReadyEx on generated files and checks its return code,
 * non-conforming item count and summary text, along with the pick, XML report and analysis files
 * it writes. Faults are injected by building bad images or overwriting record columns before the
 * file is written; a bit mask chooses which checks run. File-type detection, unreadable input and
 * stopping through the progress callback are covered too.
 */
using System;
using System.IO;
using System.Linq;
using MelsaRia.X9Lib;
using Xunit;
using B = MelsaRia.X9Lib.Tests.X9FileBuilder;

namespace MelsaRia.X9Lib.Tests
{
    /// <summary>The qualifier (TestExchangeReadyEx) through the stand-in engine.</summary>
    public class QualifierTests
    {
        /// <summary>
        /// Has bits 0 to 29 set, so every check the mask can select is enabled.
        /// </summary>
        const int AllTests = 0x3FFFFFFF;
        readonly string dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "x9q" + Guid.NewGuid().ToString("N"))).FullName;

        /// <summary>
        /// Each call makes a new X9qLib whose pick, report and analysis outputs land in this
        /// instance's folder.
        /// </summary>
        X9qLib Lib() => new X9qLib
        {
            WorkingDirectory = dir,
            PickFile = Path.Combine(dir, "a.lst"),
            ReportFile = Path.Combine(dir, "a.xml"),
            AnalysisFile = Path.Combine(dir, "a.ana"),
        };

        /// <summary>
        /// The builder's file is always written to a.x9, so a second call in one test overwrites
        /// the first; the returned text length must equal the text.
        /// </summary>
        X9Result Test(B b, X9qLib lib, out int count, out string text, int mask = AllTests)
        {
            string file = b.Write(Path.Combine(dir, "a.x9"));
            var r = lib.TestExchangeReadyEx(file, 0, mask, 0, out count, out text, out int length);
            Assert.Equal(text.Length, length);
            return r;
        }

        [Fact]
        public void TestExchangeReadyEx_GoodFilePassesAndWritesItsReports()
        {
            var lib = Lib();
            // As FileType_IsReadFromTheDataAndComparedWithTheAskedOne shows, this pair names the
            // expected file type; (2, 1) matches the builder's default output.
            lib.SetQATypeParams(2, 1);
            Assert.Equal(X9Result.Success, Test(B.Standard(1500, 2500), lib, out int count, out string text));
            Assert.Equal(0, count);
            Assert.Contains("Non-conforming items: 0", text);
            // The pick file is written even when nothing fails, but left empty.
            Assert.Equal(0, new FileInfo(lib.PickFile).Length);
            Assert.Contains("nonConforming=\"0\"", File.ReadAllText(lib.ReportFile));
            Assert.Equal(5, File.ReadAllLines(lib.AnalysisFile).Length);
        }

        [Theory]
        [InlineData("tags", 151, "COMPRESSIONG4")]
        [InlineData("noback", 150, "IMAGEMISSING")]
        [InlineData("size", 138, "MISSMATCH")]
        [InlineData("field", 132, "X937FORMAT")]
        public void FailingItem_IsPickedWithTheCodeOfItsKind(string fault, int code, string key)
        {
            // The first item is always good and only the second carries the fault, so the single
            // pick line starts with "1,1,2,".
            var b = new B().FileHeader().CashLetter().Bundle().Item(100, B.Tiff(), B.Tiff());
            // An uncompressed, 240-dpi, Motorola-order front image is reported under code 151 with
            // key COMPRESSIONG4.
            if (fault == "tags") b.Item(200, B.Tiff(compression: 1, dpi: 240, motorola: true), B.Tiff());
            else if (fault == "noback") b.Item(200, B.Tiff(), null);
            else b.Item(200, B.Tiff(), B.Tiff());
            b.EndBundle().EndCashLetter().EndFile();
            // The third type 50 record is item 2's front image view; seven characters from column
            // 25 are overwritten, giving code 138.
            if (fault == "size") b.Set(b.IndexOf("50", 3), 25, "0000001");
            // Non-digit characters at column 13 of item 2's type 26 record give a format fault,
            // code 132.
            if (fault == "field") b.Set(b.IndexOf("26", 2), 13, "2024AB31");
            var lib = Lib();
            Assert.Equal((X9Result)code, Test(b, lib, out int count, out _));
            Assert.Equal(1, count);
            string line = File.ReadAllLines(lib.PickFile).Single();
            Assert.StartsWith("1,1,2,", line);
            Assert.Contains(key, line);
            Assert.Contains("item=\"2\"", File.ReadAllText(lib.ReportFile));
            // Only the tests the mask selects are run.
            Assert.Equal(X9Result.Success, Test(b, lib, out count, out _, 0x4000000));
            Assert.Equal(0, count);
        }

        [Fact]
        public void UnbalancedFile_Returns152WithNoItemCounted()
        {
            var b = B.Standard(100, 200);
            // The bundle control total at column 7 becomes 999 while the items total 300, so the
            // file fails balancing with code 152 and no item is blamed.
            b.Set(b.IndexOf("70"), 7, "000000000999");
            var lib = Lib();
            Assert.Equal((X9Result)152, Test(b, lib, out int count, out string text));
            Assert.Equal(0, count);
            Assert.Contains("bundle total amount", text);
            Assert.Contains("balanced=\"no\"", File.ReadAllText(lib.ReportFile));
        }

        [Fact]
        public void FileType_IsReadFromTheDataAndComparedWithTheAskedOne()
        {
            var b = B.Standard(100);
            // Switching both flags off makes the builder write ASCII text in Intel byte order.
            b.Ebcdic = false;
            b.Motorola = false;
            var lib = Lib();
            lib.SetQATypeParams(2, 1);
            // The detected type is reported in the text and differs from the asked one, giving
            // code 161.
            Assert.Equal((X9Result)161, Test(b, lib, out _, out string text));
            Assert.Contains("ASCII, Intel", text);
            lib.SetQATypeParams(1, 2);
            Assert.Equal(X9Result.Success, Test(b, lib, out _, out _));
        }

        [Fact]
        public void UnreadableFile_Returns24()
        {
            var lib = Lib();
            string file = Path.Combine(dir, "junk.x9");
            File.WriteAllText(file, "this is not an X9.37 file");
            // Unreadable content and a missing file both give code 24.
            Assert.Equal((X9Result)24, lib.TestExchangeReadyEx(file, 0, AllTests, 0, out _, out _, out _));
            Assert.Equal((X9Result)24, lib.TestExchangeReadyEx(Path.Combine(dir, "none.x9"), 0, AllTests, 0, out _, out _, out _));
        }

        [Fact]
        public void StopFromTheProgressCallback_EndsTheTest()
        {
            var lib = Lib();
            int calls = 0;
            // The callback asks to stop on its first call; the run returns 31 after exactly one
            // callback and sets LastMessage.
            lib.ProgressCallback = (total, current, text) => { calls++; lib.ProgressStatus = X9ProgressStatus.Stop; return X9ProgressStatus.Stop; };
            Assert.Equal((X9Result)31, Test(B.Standard(100, 200, 300), lib, out _, out _));
            Assert.Equal(1, calls);
            Assert.Equal("The operation was stopped", lib.LastMessage);
        }
    }
}
