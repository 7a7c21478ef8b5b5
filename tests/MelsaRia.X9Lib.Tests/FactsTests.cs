/*
 * Queries and checks files built with X9FileBuilder through X9Lib. It covers counts, encoding and
 * byte orders, control totals, and exchange and print readiness. It also checks the result codes
 * for missing files, addresses outside the file and unbalanced input. P, Lib, Recs, Ok and
 * AssertBalanced come from the LibraryCallTest base.
 */
using System.IO;
using MelsaRia.X9Lib;
using Xunit;
using B = MelsaRia.X9Lib.Tests.X9FileBuilder;

namespace MelsaRia.X9Lib.Tests
{
    /// <summary>Counts, file type, balance and readiness of a file, and the error paths of the library calls.</summary>
    public class FactsTests : LibraryCallTest
    {
        [Fact]
        public void GetItemsInFile_GetFileType_CountItemsAndTellTheForm()
        {
            string file = B.Standard(100, 250).Write(P("a.x9"));
            Assert.Equal(Ok, Lib().GetItemsInFile(file, out int items, out int cls, out int records, out long amount));
            // The 18 records are 01, 10 and 20, six per item (25, 26 and two 50 and 52 pairs),
            // then 70, 90 and 99; the amount 350 is 100 + 250.
            Assert.Equal((2, 1, 18, 350L), (items, cls, records, amount));
            Assert.Equal(Ok, Lib().GetFileType(file, out var encoding, out var order, out var tiff));
            // The third value is the TIFF byte order. The default build writes Intel images inside
            // EBCDIC records with Motorola lengths, and the build below flips all three.
            Assert.Equal((X9CharType.Ebcdic, X9ByteOrder.Motorola, X9ByteOrder.Intel), (encoding, order, tiff));

            var b = new B { Ebcdic = false, Motorola = false }.FileHeader().CashLetter().Bundle()
                .Item(5, B.Tiff(motorola: true), null).EndBundle().EndCashLetter().EndFile();
            Assert.Equal(Ok, Lib().GetFileType(b.Write(P("b.x9")), out encoding, out order, out tiff));
            Assert.Equal((X9CharType.Ascii, X9ByteOrder.Intel, X9ByteOrder.Motorola), (encoding, order, tiff));
        }

        [Fact]
        public void TestBalance_Balance_FindAndMendWrongControls()
        {
            var b = B.Standard(100, 250);
            AssertBalanced(b.Write(P("good.x9")));
            // Position 7 of the 70 record is the Bundle Total Amount. Putting 999 there instead of
            // 350 makes TestBalance return 152, and Balance writes 350 back.
            b.Set(b.IndexOf("70"), 7, "000000000999");
            string bad = b.Write(P("bad.x9"));
            var lib = Lib();
            Assert.Equal((X9Result)152, lib.TestBalance(bad));
            Assert.Contains("balance", lib.LastMessage);
            Assert.Equal(Ok, Lib(P("mended.x9")).Balance(bad));
            AssertBalanced(P("mended.x9"));
            Assert.Equal("000000000350", B.Text(Recs(P("mended.x9"))[b.IndexOf("70")], 7, 12));
        }

        [Fact]
        public void TestExchangeReady_TestPrintReady_ReportOnTheImages()
        {
            string good = B.Standard(100).Write(P("good.x9"));
            Assert.Equal(Ok, Lib().TestExchangeReady(good, out string data, out int length));
            Assert.True(length > 0 && data.Length == length);
            Assert.Equal(Ok, Lib().TestPrintReady(good, out data, out _));
            Assert.Contains("0 of 1 items not print ready", data);

            // The second item has a front image built with compression 1 and no back image. That
            // fails the exchange check and gives print code 150.
            var b = new B().FileHeader().CashLetter().Bundle().Item(100, B.Tiff(), B.Tiff())
                .Item(200, B.Tiff(compression: 1), null).EndBundle().EndCashLetter().EndFile();
            string bad = b.Write(P("bad.x9"));
            Assert.NotEqual(Ok, Lib().TestExchangeReady(bad, out data, out _));
            var lib = new X9Lib { WorkingDirectory = dir, PickFile = P("print.txt") };
            Assert.Equal((X9Result)150, lib.TestPrintReady(bad, out data, out _));
            Assert.Contains("Item 1,1,2: back image missing", data);
            // PickFile receives the failing item as a list line in the same comma form that
            // MicrCorrection and ListCopy read in CorrectTests.
            Assert.StartsWith("1,1,2,PRINTREADY", File.ReadAllText(P("print.txt")));
        }

        [Fact]
        public void ErrorPaths_MissingFileBadAddressUnbalancedInput()
        {
            string missing = P("none.x9");
            Assert.Equal((X9Result)24, Lib().GetItemsInFile(missing, out _, out _, out _, out _));
            Assert.Equal((X9Result)24, Lib().Split(missing));

            var b = B.Standard(100, 200);
            string file = b.Write(P("a.x9"));
            // Addresses beyond the two-item file, and a field number beyond the layout, give 30,
            // but a zero first address argument gives ItemNotFound instead.
            Assert.Equal((X9Result)30, Lib().ItemCopy(file, "", 1, 1, 3));
            Assert.Equal((X9Result)30, Lib().GetField(file, 1, 2, 1, 25, 7, 1, out _));
            Assert.Equal((X9Result)30, Lib().GetField(file, 1, 1, 1, 25, 99, 1, out _));
            Assert.Equal(X9Result.ItemNotFound, Lib().WriteReturnItem(file, "011000015", "20240201", "A", 0, 1, 1, ""));
            Assert.Equal((X9Result)30, Lib().WriteReturnItem(file, "011000015", "20240201", "A", 1, 1, 5, ""));
            // Field 7 of the 25 layout is the ten-digit Item Amount, so an eleven-digit value
            // gives 2.
            Assert.Equal((X9Result)2, Lib().SetField(file, 1, 1, 1, 25, 7, 1, "12345678901"));
            Assert.Equal((X9Result)23, Lib().Merge(file));

            // A wrong File Total Amount makes both calls below return 152. The verify writes no
            // NSF, and the print report names the field.
            b.Set(b.IndexOf("99"), 25, "0000000000000999");
            string bad = b.Write(P("bad.x9"));
            Assert.Equal((X9Result)152, Lib().Verify937ToNsfBlob(bad, X9VerifyMode.Default, 1));
            Assert.False(File.Exists(P("bad.x9.nsf")));
            Assert.Equal((X9Result)152, Lib().TestPrintReady(bad, out string data, out _));
            Assert.Contains("file total amount", data);
        }
    }
}
