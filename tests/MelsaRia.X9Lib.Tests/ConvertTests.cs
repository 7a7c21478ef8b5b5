/*
 * Sends a two-item standard file through the CSV, NSF, MAL, SOP and X9.180 conversions and back,
 * reading the results to check that records, images and amounts survive. P, Lib, Recs, Ok and
 * AssertBalanced come from the LibraryCallTest base.
 */
using System.IO;
using System.Linq;
using MelsaRia.X9Lib;
using Xunit;
using B = MelsaRia.X9Lib.Tests.X9FileBuilder;

namespace MelsaRia.X9Lib.Tests
{
    /// <summary>Conversions to CSV, NSF, MAL, SOP and X9.180, and back.</summary>
    public class ConvertTests : LibraryCallTest
    {
        [Fact]
        public void ConvertToOtherForms_AndBack_KeepTheRecords()
        {
            var b = B.Standard(100, 250);
            string file = b.Write(P("a.x9"));
            var records = Recs(file);

            Assert.Equal(Ok, Lib().ConvertToCsvBlob(file));
            Assert.Equal(records.Count, File.ReadAllLines(P("a.x9.csv")).Length);
            // Converting the CSV back as EBCDIC with Motorola lengths must reproduce the original
            // bytes exactly, because the builder writes in that form.
            Assert.Equal(Ok, Lib(P("blob.x9")).ConvertFromCsv(P("a.x9.csv"), X9CharType.Ebcdic, X9ByteOrder.Motorola, X9ByteOrder.Unknown));
            Assert.Equal(File.ReadAllBytes(file), File.ReadAllBytes(P("blob.x9")));
            Assert.Equal(Ok, Lib(P("sit.csv")).ConvertToCsvSit(file));
            Assert.Equal(B.Tiff(height: 560), File.ReadAllBytes(P("sit.csv_4.tif")));
            Assert.Equal(Ok, Lib(P("sit.x9")).ConvertFromCsv(P("sit.csv"), X9CharType.Ascii, X9ByteOrder.Intel, X9ByteOrder.Motorola));
            var sit = B.Read(P("sit.x9"), out bool ebcdic, out bool motorola);
            Assert.False(ebcdic || motorola);
            Assert.Equal(B.Types(records), B.Types(sit));
            // Position 118 of a 52 record is the first image byte, so "MM" shows that the last
            // argument set the image byte order.
            Assert.Equal("MM", B.Text(sit[6], 118, 2));

            Assert.Equal(Ok, Lib().ConvertToNsfBlob(file));
            Assert.Equal(Ok, Lib(P("nsf.x9")).ConvertFromNsf(P("a.x9.nsf"), "011000015", "021000021", "7", false, X9CharType.Unknown, X9ByteOrder.Unknown));
            var nsf = Recs(P("nsf.x9"));
            // The NSF output has no 26 addenda, so each index runs one behind per earlier item.
            // records[9] pairs with nsf[8], and records[14], the second item's back 52, pairs with
            // nsf[12].
            Assert.Equal("01 10 20 25 50 52 50 52 25 50 52 50 52 70 90 99", B.Types(nsf));
            Assert.Equal("011000015021000021", B.Text(nsf[0], 6, 18));
            Assert.Equal(B.Text(records[9], 3, 55) + "000000000000008", B.Text(nsf[8], 3, 70));
            Assert.Equal(records[14].Skip(117), nsf[12].Skip(117));
            AssertBalanced(P("nsf.x9"));
            Assert.Equal(Ok, Lib(P("sit.nsf")).ConvertToNsfSit(file));
            Assert.True(File.Exists(P("sit.nsf_4.tif")));
            Assert.Equal(Ok, Lib(P("v.nsf")).Verify937ToNsfBlob(file, X9VerifyMode.Default, 2));
            // Verifying to an NSF blob must write the same text as the plain conversion.
            Assert.Equal(File.ReadAllText(P("a.x9.nsf")), File.ReadAllText(P("v.nsf")));

            Assert.Equal(Ok, Lib(P("m.mal")).ConvertToMal(file));
            Assert.StartsWith("X9MAL,123456780,123456780,20240131,CL000001", File.ReadAllText(P("m.mal")));
            Assert.Equal(Ok, Lib(P("mal.x9")).ConvertFromMal(P("m.mal")));
            Assert.Equal("100 250", Amounts(P("mal.x9")));
            Assert.Equal(records[6].Skip(117), Recs(P("mal.x9"))[5].Skip(117));

            Assert.Equal(Ok, Lib().ConvertToSOP(file));
            // The amounts 100 and 250 give 350, shown as the 3.50 total.
            Assert.Contains("File: 2 items, total 3.50", File.ReadAllText(P("a.x9.sop")));
            // Position 19 of a 25 record starts the Payor Bank Routing Number. The second item
            // gets another value there before the X9.180 conversion, which must then mark exactly
            // one line credit="yes".
            b.Set(b.IndexOf("25", 2), 19, "12345679");
            Assert.Equal(Ok, Lib(P("x.xml")).ConvertTo180(b.Write(P("c.x9")), true));
            string xml = File.ReadAllText(P("x.xml"));
            Assert.Contains("<Field n=\"7\" name=\"Item Amount\">0000000250</Field>", xml);
            Assert.Single(xml.Split('\n'), l => l.Contains("credit=\"yes\""));
        }
    }
}
