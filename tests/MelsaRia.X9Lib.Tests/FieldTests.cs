/*
 * Exercises field-level calls on small files built with the builder: reading and writing one field
 * by address, setting one field in every record of a type, reading through a loaded table of
 * contents, building a one-item template and an endorsed file, and splitting MICR lines and on-us
 * fields into parts. Each step writes into the per-test folder and reads outputs back as raw
 * records, so assertions compare exact column text.
 */
using System;
using System.Linq;
using MelsaRia.X9Lib;
using Xunit;
using B = MelsaRia.X9Lib.Tests.X9FileBuilder;

namespace MelsaRia.X9Lib.Tests
{
    /// <summary>Fields read and written, the TOC, template and endorsement, MICR and account parsing.</summary>
    public class FieldTests : LibraryCallTest
    {
        [Fact]
        public void GetField_SetField_SetAllFields_TOC_ReadAndWriteFields()
        {
            string file = B.Standard(100, 200, 300).Write(P("a.x9"));
            var lib = Lib();
            // As the values here show, the six numbers address cash letter, bundle, item, record
            // type, field and occurrence; item 2 of bundle 1 holds amount 200, read back
            // zero-padded to the ten-digit field.
            Assert.Equal(Ok, lib.GetField(file, 1, 1, 2, 25, 7, 1, out string data));
            Assert.Equal("0000000200", data);
            // The short value "250" is written right-justified with zeros, which the next read
            // confirms as "0000000250".
            Assert.Equal(Ok, lib.SetField(file, 1, 1, 2, 25, 7, 1, "250"));
            lib.GetField(file, 1, 1, 2, 25, 7, 1, out data);
            Assert.Equal("0000000250", data);
            Assert.Equal(Ok, lib.GetField(file, 1, 1, 3, 50, 8, 2, out data));
            Assert.Equal("1", data);
            // Item 0 addresses the bundle level, so the type 70 record is read; its field 2 is
            // "0003" for the three items.
            Assert.Equal(Ok, lib.GetField(file, 1, 1, 0, 70, 2, 1, out data));
            Assert.Equal("0003", data);
            Assert.Equal(Ok, lib.SetAllFields(file, 26, 8, "NEW PAYEE"));
            // Only the last two type 26 records are compared: 15 columns from column 59, each "NEW
            // PAYEE" padded with spaces to 15 characters.
            Assert.Equal("NEW PAYEE      NEW PAYEE      ", string.Concat(Recs(file).Where(r => B.Text(r, 1, 2) == "26").Skip(1).Select(r => B.Text(r, 59, 15))));

            // The returned count equals the number of records in the file, and the handle is
            // passed to every later TOC call until it is unloaded.
            Assert.Equal(Ok, lib.LoadTOC(file, out int count, out UIntPtr toc));
            Assert.Equal(Recs(file).Count, count);
            // The TOC read sees the 250 written by SetField above, because the TOC is loaded after
            // that write.
            Assert.Equal(Ok, lib.GetFieldTOC(count, toc, file, 1, 1, 2, 25, 7, 1, out data));
            Assert.Equal("0000000250", data);
            // Addresses of zero with record type 1 reach the file header; field 9 comes back as 18
            // padded characters.
            lib.GetFieldTOC(count, toc, file, 0, 0, 0, 1, 9, 1, out data);
            Assert.Equal("DEST BANK         ", data);
            Assert.Equal(Ok, lib.UnLoadTOC(toc));
            // Once unloaded, the same handle no longer reads and the call returns result code 2.
            Assert.Equal((X9Result)2, lib.GetFieldTOC(count, toc, file, 1, 1, 2, 25, 7, 1, out _));
        }

        [Fact]
        public void Template_Endorse937_BuildFilesFromTheItems()
        {
            string file = B.Standard(100, 200).Write(P("a.x9"));
            // The template keeps only the addressed item, replaces its amount (record 25, field 7)
            // with 555 and writes the two routing numbers into the file and cash letter headers.
            Assert.Equal(Ok, Lib(P("t.x9")).Template(file, "011000015", "021000021", 1, 1, 2, 25, 7, "555", 3));
            var t = Recs(P("t.x9"));
            Assert.Equal("01 10 20 25 26 50 52 50 52 70 90 99", B.Types(t));
            Assert.Equal("011000015021000021", B.Text(t[0], 6, 18));
            Assert.Equal("C", B.Text(t[0], 73, 1));
            Assert.Equal("011000015021000021", B.Text(t[2], 5, 18));
            Assert.Equal("555", Amounts(P("t.x9")));
            AssertBalanced(P("t.x9"));

            // DepositorDate supplies the date that appears in the new endorsement record.
            var lib = new X9Lib { WorkingDirectory = dir, DestinationFile = P("e.x9"), DepositorDate = "20240201" };
            Assert.Equal(Ok, lib.Endorse937(file, "011000015", "FIRST BANK", "ACCT42", "JOHN DOE"));
            var e = Recs(P("e.x9"));
            // Each of the two items gains a second type 26 record.
            Assert.Equal("01 10 20 25 26 26 50 52 50 52 25 26 26 50 52 50 52 70 90 99", B.Types(e));
            // The first item's type 25 record now carries "02" in columns 77-78, matching its two
            // type 26 records.
            Assert.Equal("02", B.Text(e[3], 77, 2));
            // The new type 26 record, from column 3, is "2", the routing number, the depositor
            // date, a 15-digit 1, the account padded to 23 and the name padded to 15, then "Y".
            Assert.Equal("2011000015" + "20240201" + "000000000000001" + "ACCT42".PadRight(23) + "JOHN DOE".PadRight(15) + "Y", B.Text(e[5], 3, 72));
            AssertBalanced(P("e.x9"));
        }

        [Fact]
        public void MicrParse_ParseAccount_SplitTheFields()
        {
            var lib = new X9Lib();
            // With the default character set C, A and B delimit the fields; a C inside the on-us
            // field becomes "/", giving "9876543210/1234".
            Assert.Equal(Ok, lib.MicrParse("C123456C 5A123456780A 9876543210C1234B0000012345B", "", out string aux, out string epc, out string route, out string onus, out string amount));
            Assert.Equal(("123456", "5", "123456780", "9876543210/1234", "0000012345"), (aux, epc, route, onus, amount));
            // The second argument supplies another symbol set, so the lowercase letters act as
            // delimiters; absent fields come back empty and the on-us keeps a trailing "/".
            Assert.Equal(Ok, lib.MicrParse("c:t021000021t 55566c", "0123456789tacd *n", out aux, out epc, out route, out onus, out amount));
            Assert.Equal(("", "", "021000021", "55566/", ""), (aux, epc, route, onus, amount));
            // A line with none of the delimiter symbols is rejected.
            Assert.NotEqual(Ok, lib.MicrParse("12345 678", "", out _, out _, out _, out _, out _));

            // A plain on-us splits at its first "/": the account before it, the rest with the
            // slash, and type 1.
            Assert.Equal(Ok, lib.ParseAccount("", "", "9876543210/1234", out _, out _, out string account, out string rest, out int type));
            Assert.Equal(("9876543210", "/1234", 1), (account, rest, type));
            // With a leading slash and a second argument of "5555", the account between the
            // slashes is taken, the rest is "//" and the type is 2.
            Assert.Equal(Ok, lib.ParseAccount("", "5555", "/9876543210/", out _, out _, out account, out rest, out type));
            Assert.Equal(("9876543210", "//", 2), (account, rest, type));
            // A four-character first argument takes just the first four digits as the account and
            // leaves the remainder.
            Assert.Equal(Ok, lib.ParseAccount("AAAA", "", "9876543210/1234", out _, out _, out account, out rest, out _));
            Assert.Equal(("9876", "543210/1234"), (account, rest));
        }
    }
}
