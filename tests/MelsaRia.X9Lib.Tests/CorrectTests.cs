/*
 * Each test builds X9 files with X9FileBuilder in its own temporary folder, runs one correcting or
 * converting X9Lib call and reads the result back. Lib makes a library rooted in that folder with
 * the given destination. With an empty destination, BadCharCorrection reports its result but
 * writes no out.x9.
 */
using System;
using System.IO;
using System.Linq;
using MelsaRia.X9Lib;
using Xunit;
using B = MelsaRia.X9Lib.Tests.X9FileBuilder;

namespace MelsaRia.X9Lib.Tests
{
    /// <summary>The correcting and converting jobs through the stand-in engine.</summary>
    public class CorrectTests
    {
        /// <summary>
        /// xUnit creates a new instance for each test, so every test gets a fresh GUID-named
        /// folder.
        /// </summary>
        readonly string dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "x9c" + Guid.NewGuid().ToString("N"))).FullName;
        string Out => Path.Combine(dir, "out.x9");
        X9Lib Lib(string destination = "") => new X9Lib { WorkingDirectory = dir, DestinationFile = destination };

        [Fact]
        public void BadCharCorrection_FindsBadCharactersAndStarsThemInTheDestination()
        {
            var b = B.Standard(100);
            string clean = b.Write(Path.Combine(dir, "clean.x9"));
            // Position 59 of a 26 record starts the Payee Name field, and the BEL character put
            // there is what the check must find.
            b.Set(b.IndexOf("26"), 59, "\u0007");
            string file = b.Write(Path.Combine(dir, "bad.x9"));
            Assert.Equal(X9Result.Success, Lib().BadCharCorrection(clean));
            Assert.Equal((X9Result)156, Lib().BadCharCorrection(file));
            Assert.False(File.Exists(Out));
            // Code 156 comes back both with and without a destination, but only with one is a
            // corrected file written. In that file the bad byte becomes a star and the record
            // stays EBCDIC.
            Assert.Equal((X9Result)156, Lib(Out).BadCharCorrection(file));
            var records = B.Read(Out, out bool ebcdic, out _);
            Assert.True(ebcdic);
            Assert.Equal("*AYEE", B.Text(records[b.IndexOf("26")], 59, 5));
        }

        [Fact]
        public void ConvertFrom937Ex_WritesTheAskedFormWithImagesAndControlsMended()
        {
            var b = new B().FileHeader().CashLetter().Bundle().Item(100, B.Tiff(motorola: true), B.Tiff(motorola: true)).EndBundle().EndCashLetter().EndFile();
            // Position 25 of the 99 record is the File Total Amount, and the output must carry the
            // real 100 again.
            b.Set(b.IndexOf("99"), 25, "0000000000000999");
            string file = b.Write(Path.Combine(dir, "a.x9"));
            var r = Lib(Out).ConvertFrom937Ex(file, X9CharType.Ascii, X9ByteOrder.Intel, X9ByteOrder.Intel, true, false, "", out string report, out int length);
            Assert.Equal(X9Result.Success, r);
            Assert.True(length > 0);
            Assert.Contains("TIFF images rewritten", report);
            var records = B.Read(Out, out bool ebcdic, out bool motorola);
            Assert.False(ebcdic);
            Assert.False(motorola);
            Assert.Equal("0000000000000100", B.Text(records.Last(), 25, 16));
            // The record count does not change, so the 52 index is the same in input and output.
            // Position 118 is its first image byte, now in Intel order.
            Assert.Equal("II", B.Text(records[b.IndexOf("52")], 118, 2));
        }

        [Fact]
        public void ConvertToUCD_WritesEbcdicWithBigEndianLengths()
        {
            var b = B.Standard(100, 200);
            b.Ebcdic = false;
            b.Motorola = false;
            string file = b.Write(Path.Combine(dir, "a.x9"));
            Assert.Equal(X9Result.Success, Lib(Out).ConvertToUCD(file));
            var records = B.Read(Out, out bool ebcdic, out bool motorola);
            Assert.True(ebcdic && motorola);
            Assert.Equal(B.Types(b.Records), B.Types(records));
        }

        [Fact]
        public void MicrCorrection_MendsOnlyTheListedItemsItCan()
        {
            // Position 27 of a 25 record is the payor routing check digit, and the first two items
            // get "5" there.
            var b = new B().FileHeader().CashLetter().Bundle().Item(100, B.Tiff(), B.Tiff(), checkDigit: "5")
                .Item(200, B.Tiff(), B.Tiff(), checkDigit: "5").Item(300, B.Tiff(), B.Tiff()).EndBundle().EndCashLetter().EndFile();
            string file = b.Write(Path.Combine(dir, "a.x9")), pick = Path.Combine(dir, "a.lst");
            File.WriteAllText(pick, "1,1,1,MICRMISMATCH\n");
            Assert.Equal(X9Result.Success, Lib(Out).MicrCorrection(file, pick));
            var records = B.Read(Out, out _, out _);
            // Only the listed first item is rewritten to "0"; the unlisted second keeps its "5".
            Assert.Equal("0", B.Text(records[b.IndexOf("25", 1)], 27, 1));
            Assert.Equal("5", B.Text(records[b.IndexOf("25", 2)], 27, 1));
            File.WriteAllText(pick, "1,1,3,MICRMISMATCH\n");
            // Listing the third item, which was built without a checkDigit argument, returns 151
            // instead.
            Assert.Equal((X9Result)151, Lib(Out).MicrCorrection(file, pick));
        }

        [Fact]
        public void ListCopyAndListDelete_SplitTheListedItemsIntoBalancedFiles()
        {
            string file = B.Standard(100, 200, 300).Write(Path.Combine(dir, "a.x9")), pick = Path.Combine(dir, "a.lst");
            // List lines address an item as cash letter, bundle, item, so this line picks the
            // second item.
            File.WriteAllText(pick, "1,1,2,COMPRESSIONG4 front image\n");
            string copy = Path.Combine(dir, "a.x9_COPY.937");
            Assert.Equal(X9Result.Success, Lib().ListCopy(file, pick));
            var records = B.Read(copy, out _, out _);
            Assert.Equal("01 10 20 25 26 50 52 50 52 70 90 99", B.Types(records));
            Assert.Equal("0000000000000200", B.Text(records.Last(), 25, 16));
            // ListDelete writes to the same _COPY.937 path, which then holds the two unlisted
            // items: a count of 2 at position 17 and a total of 100 + 300.
            Assert.Equal(X9Result.Success, Lib().ListDelete(file, pick));
            records = B.Read(copy, out _, out _);
            Assert.Equal("00000002", B.Text(records.Last(), 17, 8));
            Assert.Equal("0000000000000400", B.Text(records.Last(), 25, 16));
        }

        [Fact]
        public void CreateNotCorrectableList_KeepsTheItemsCorrectionCannotMend()
        {
            string pick = Path.Combine(dir, "a.lst"), nc = Path.Combine(dir, "a_nc.lst");
            File.WriteAllText(pick, "1,1,1,MISSMATCH front image is 9 bytes; X937ADDENDA addendum count\n1,1,2,MISSMATCH back; COMPRESSIONG4 front image\n");
            var lib = Lib();
            lib.PickFile = nc;
            Assert.Equal(X9Result.Success, lib.CreateNotCorrectableList(pick));
            // Only the second listed line, the one with MISSMATCH back and COMPRESSIONG4, ends up
            // in the not-correctable list.
            Assert.StartsWith("1,1,2,", File.ReadAllLines(nc).Single());
        }
    }
}
