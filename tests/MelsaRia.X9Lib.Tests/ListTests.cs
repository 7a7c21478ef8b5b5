/*
 * Checks the calls that write new files from chosen items of a source file: copying or deleting
 * one item, selecting items by pick list or by address into X9 or CSV, inserting an auxiliary
 * file's items before or after an addressed item, and writing pick lists of found values or
 * uncorrectable faults. Outputs are checked by record type sequence, item amounts in order and
 * balance.
 */
using System.IO;
using System.Linq;
using MelsaRia.X9Lib;
using Xunit;
using B = MelsaRia.X9Lib.Tests.X9FileBuilder;

namespace MelsaRia.X9Lib.Tests
{
    /// <summary>Items copied, deleted, selected, inserted and found.</summary>
    public class ListTests : LibraryCallTest
    {
        [Fact]
        public void ItemCopy_ItemDelete_Select_WriteTheChosenItems()
        {
            string file = B.Standard(100, 200, 300).Write(P("a.x9"));
            // A pick line is cash letter, bundle, item and a text; this one chooses the third
            // item, amount 300.
            string pick = Text("pick.txt", "1,1,3,problem\n");
            // The copy keeps the full file structure around item 2 alone.
            Assert.Equal(Ok, Lib(P("copy.x9")).ItemCopy(file, "", 1, 1, 2));
            Assert.Equal("01 10 20 25 26 50 52 50 52 70 90 99", Types(P("copy.x9")));
            Assert.Equal("200", Amounts(P("copy.x9")));
            AssertBalanced(P("copy.x9"));
            Assert.Equal(Ok, Lib(P("delete.x9")).ItemDelete(file, "", 1, 1, 2));
            Assert.Equal("100 300", Amounts(P("delete.x9")));
            AssertBalanced(P("delete.x9"));
            Assert.Equal(Ok, Lib(P("list.x9")).SelectList937(file, pick));
            Assert.Equal("300", Amounts(P("list.x9")));
            Assert.Equal(Ok, Lib(P("item.x9")).SelectItem937(file, 1, 1, 1));
            Assert.Equal("100", Amounts(P("item.x9")));

            Assert.Equal(Ok, Lib(P("list.csv")).SelectListCsv(file, pick));
            var lines = File.ReadAllLines(P("list.csv"));
            // Each CSV line starts with its record type, so the first two characters give the same
            // type sequence as the X9 file.
            Assert.Equal("01 10 20 25 26 50 52 50 52 70 90 99", string.Join(" ", lines.Select(l => l.Substring(0, 2))));
            Assert.Contains(",0000000300,", lines[3]);
            Assert.Equal(Ok, Lib(P("item.csv")).SelectItemCsv(file, 1, 1, 1));
            Assert.Contains(",0000000100,", File.ReadAllLines(P("item.csv"))[3]);
        }

        [Fact]
        public void Append_Prepend_InsertTheAuxiliaryItems()
        {
            string file = B.Standard(100, 200).Write(P("a.x9"));
            string aux = B.Standard(700).Write(P("aux.x9"));
            // Append places the auxiliary item after item 1 (100 700 200); Prepend places it
            // before (700 100 200).
            Assert.Equal(Ok, Lib(P("app.x9")).Append937(file, aux, 1, 1, 1));
            Assert.Equal("100 700 200", Amounts(P("app.x9")));
            AssertBalanced(P("app.x9"));
            Assert.Equal(Ok, Lib(P("pre.x9")).Prepend937(file, aux, 1, 1, 1));
            Assert.Equal("700 100 200", Amounts(P("pre.x9")));

            // The auxiliary file is turned into CSV first so that the CSV insert calls can read
            // it.
            Assert.Equal(Ok, Lib(P("aux.csv")).ConvertToCsvBlob(aux));
            Assert.Equal(Ok, Lib(P("appcsv.x9")).AppendCsv(file, P("aux.csv"), 1, 1, 2));
            Assert.Equal("100 200 700", Amounts(P("appcsv.x9")));
            AssertBalanced(P("appcsv.x9"));
            Assert.Equal(Ok, Lib(P("precsv.x9")).PrependCsv(file, P("aux.csv"), 1, 1, 2));
            Assert.Equal("100 700 200", Amounts(P("precsv.x9")));
            // Record 3 of pre.x9 and record 9 of precsv.x9 are both the inserted 700 item's type
            // 25 record (in precsv.x9, item 1's nine records come first), so X9 and CSV inserts
            // produce identical bytes.
            Assert.Equal(Recs(P("pre.x9"))[3], Recs(P("precsv.x9"))[9]);
        }

        [Fact]
        public void FindPick_CreateNotCorrectableListEx_WritePickLists()
        {
            string file = B.Standard(100, 200, 300).Write(P("a.x9"));
            var lib = new X9Lib { WorkingDirectory = dir, PickFile = P("found.txt") };
            // Values are matched against record 25, field 7; matches are listed in file order
            // (item 2, then 3) even though the values file lists 300 first.
            Assert.Equal(Ok, lib.FindPick(file, Text("values.txt", "300\n200\n"), 25, 7, 1));
            Assert.Equal(new[] { "1,1,2,FIND value found", "1,1,3,FIND value found" }, File.ReadAllLines(P("found.txt")));
            Assert.Equal(Ok, lib.FindPick(file, Text("payee.txt", "PAYEE NAME\n"), 26, 8, 0));
            // Every item's payee matches, and the pick file is replaced rather than extended:
            // three lines, not five.
            Assert.Equal(3, File.ReadAllLines(P("found.txt")).Length);

            lib.PickFile = P("hard.txt");
            string qualified = Text("qualified.txt", "1,1,1,NOTTIFF image is not TIFF\n1,1,2,ENDIAN big-endian TIFF\n");
            // Of the two qualified faults, only the NOTTIFF item is judged not correctable by
            // default, so the ENDIAN item is left out.
            Assert.Equal(Ok, lib.CreateNotCorrectableListEx(qualified, X9CorrectType.Default));
            Assert.Equal(new[] { "1,1,1,not correctable" }, File.ReadAllLines(P("hard.txt")));
        }
    }
}
