/*
 * Checks calls that restructure and reorder files: splitting by bundle or cash letter, merging
 * files, cash letters and bundles, limiting bundle size, many sort orders, and duplicate detection
 * within a file or against a history file. Each sort writes s.x9, which the Sorted helper checks
 * for success and balance before returning its amounts.
 */
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using MelsaRia.X9Lib;
using Xunit;
using B = MelsaRia.X9Lib.Tests.X9FileBuilder;

namespace MelsaRia.X9Lib.Tests
{
    /// <summary>Split and merge, sorts and duplicates.</summary>
    public class SortTests : LibraryCallTest
    {
        /// <summary>
        /// Types are two-digit codes separated by spaces, so a pattern like "20" matches only whole
        /// type codes.
        /// </summary>
        static int Count(string types, string type) => Regex.Matches(types, type).Count;

        [Fact]
        public void Split_Merge_Limit_RestructureTheFile()
        {
            // Cash letter 1 holds a bundle with item 1 and a bundle with items 2 and 3; cash
            // letter 2 holds one bundle with item 4.
            string file = new B().FileHeader().CashLetter().Bundle().Item(1, B.Tiff(), B.Tiff()).EndBundle()
                .Bundle().Item(2, B.Tiff(), B.Tiff()).Item(3, B.Tiff(), B.Tiff()).EndBundle().EndCashLetter()
                .CashLetter().Bundle().Item(4, B.Tiff(), B.Tiff()).EndBundle().EndCashLetter().EndFile().Write(P("a.x9"));
            // Each bundle goes to its own file named with the cash letter and bundle numbers, so
            // a.x9_1_2.937 holds items 2 and 3.
            Assert.Equal(Ok, Lib().Split(file));
            Assert.Equal("2 3", Amounts(P("a.x9_1_2.937")));
            Assert.Equal("4", Amounts(P("a.x9_2_1.937")));
            AssertBalanced(P("a.x9_1_2.937"));
            Assert.Equal(Ok, Lib().SplitCashLetter(file));
            // One file per cash letter; cash letter 1 keeps its two bundles.
            Assert.Equal("1 2 3", Amounts(P("a.x9_1.937")));
            Assert.Equal(2, Count(Types(P("a.x9_1.937")), "20"));

            // Merge combines the given file with AuxillaryFile into DestinationFile, keeping both
            // cash letters.
            var lib = new X9Lib { WorkingDirectory = dir, DestinationFile = P("m.x9"), AuxillaryFile = P("a.x9_2_1.937") };
            Assert.Equal(Ok, lib.Merge(P("a.x9_1_2.937")));
            Assert.Equal("2 3 4", Amounts(P("m.x9")));
            Assert.Equal(2, Count(Types(P("m.x9")), "10"));
            AssertBalanced(P("m.x9"));
            // The list file names one path per line; amounts follow the listed order, so 1 2 3 4
            // is followed by 2 3 4.
            Assert.Equal(Ok, Lib(P("mf.x9")).MergeFiles(Text("files.txt", file + "\n" + P("m.x9") + "\n"), false, false));
            Assert.Equal("1 2 3 4 2 3 4", Amounts(P("mf.x9")));

            Assert.Equal(Ok, Lib(P("cl.x9")).MergeCashLetters(file, X9CharType.Ascii, X9ByteOrder.Intel, X9ByteOrder.Unknown, false, false));
            // All bundles end up in one cash letter, each bundle kept as it was.
            Assert.Equal("01 10 20 25 26 50 52 50 52 70 20 25 26 50 52 50 52 25 26 50 52 50 52 70 20 25 26 50 52 50 52 70 90 99", Types(P("cl.x9")));
            B.Read(P("cl.x9"), out bool ebcdic, out bool motorola);
            // The requested ASCII and Intel output shows as both builder flags being false.
            Assert.False(ebcdic || motorola);
            Assert.Equal(Ok, Lib(P("bu.x9")).MergeBundles(file, X9CharType.Unknown, X9ByteOrder.Unknown, X9ByteOrder.Unknown, false, false));
            // Bundles are merged within each cash letter, leaving one bundle per cash letter.
            Assert.Equal(2, Count(Types(P("bu.x9")), "20"));
            AssertBalanced(P("bu.x9"));
            var limit = new X9Lib { WorkingDirectory = dir, DestinationFile = P("lim.x9"), MaxBundleItems = 1 };
            Assert.Equal(Ok, limit.LimitBundles(file, X9CharType.Unknown, X9ByteOrder.Unknown, X9ByteOrder.Unknown, false, false));
            var recs = Recs(P("lim.x9"));
            // With at most one item per bundle, columns 49-52 of the bundle headers run 0001 0002
            // 0003 in cash letter 1 and restart at 0001 in cash letter 2.
            Assert.Equal("0001 0002 0003 0001", string.Join(" ", recs.Where(r => B.Text(r, 1, 2) == "20").Select(r => B.Text(r, 49, 4))));
            AssertBalanced(P("lim.x9"));
        }

        [Fact]
        public void Sorts_ReorderItemsByTheirFields()
        {
            var b = Items(("33333333", 300), ("11111111", 100), ("22222222", 200));
            // Only the third item, amount 200, gets "ACCOUNT0" at column 36 of its type 26 record,
            // so the account-based sorts below move it first.
            b.Set(b.IndexOf("26", 3), 36, "ACCOUNT0");
            string file = b.Write(P("a.x9"));
            string Sorted(X9Result r) { Assert.Equal(Ok, r); AssertBalanced(P("s.x9")); return Amounts(P("s.x9")); }
            var lib = Lib(P("s.x9"));
            Assert.Equal("300 100 200", Sorted(lib.Sort(file, 2)));
            // After Sort with 2 the amounts keep their order, and the file header's column 73
            // reads "B".
            Assert.Equal("B", B.Text(Recs(P("s.x9"))[0], 73, 1));
            // Ascending payor routing gives 111..., 222..., 333..., so 100 200 300.
            Assert.Equal("100 200 300", Sorted(lib.SortPayor(file, 0, "")));
            // Routing numbers listed in the order file (with check digit) come first, so 300
            // leads, followed by 100 and 200.
            Assert.Equal("300 100 200", Sorted(lib.SortPayor(file, 0, Text("order.txt", "333333330\n"))));
            Assert.Equal("300 100 200", Sorted(lib.SortBofd(file, 0, "")));
            Assert.Equal("200 300 100", Sorted(lib.SortBofdAccount(file, 0, "")));
            // Descending on the fourth MICR field alone reverses the items to 300 200 100.
            Assert.Equal("300 200 100", Sorted(lib.SortMicrFields(file, X9SortOrder.None, X9SortOrder.None, X9SortOrder.None, X9SortOrder.Descending, X9SortOrder.None, "")));
            // Sorting on record 25, field 7 orders by amount.
            Assert.Equal("100 200 300", Sorted(lib.SortItems(file, 25, 7)));
            Assert.Equal("300 200 100", Sorted(lib.CutterSort(file, 2)));
            Assert.Equal("200 300 100", Sorted(lib.GroupAccount(file, 0, "")));
            Assert.Equal(2, Count(Types(P("s.x9")), "20"));

            // Items 1 and 4 are identical; item 5 shares item 2's routing number but not its
            // amount.
            file = Items(("33333333", 300), ("11111111", 100), ("22222222", 200), ("33333333", 300), ("11111111", 500)).Write(P("d.x9"));
            var dl = new X9Lib { WorkingDirectory = dir, DestinationFile = P("s.x9"), PickFile = P("dups.txt"), SourcePickFile = P("orig.txt") };
            Assert.Equal(Ok, dl.SortDetectDups(file, false, 1, out int count));
            Assert.Equal(1, count);
            // The pick file names the later copy and what it duplicates; the source pick file
            // marks the earlier one.
            Assert.Equal(new[] { "1,1,4,DUPLICATE of 1,1,1" }, File.ReadAllLines(P("dups.txt")));
            Assert.Equal(new[] { "1,1,1,DUPLICATED" }, File.ReadAllLines(P("orig.txt")));
            // Output is ordered by routing number, with the 100 and 500 items together and the two
            // 300 items last.
            Assert.Equal("100 500 200 300 300", Amounts(P("s.x9")));
            // With the flag true and 1 the count rises to 2; with 5 it falls back to 1.
            Assert.Equal(Ok, dl.SortDetectDups(file, true, 1, out count));
            Assert.Equal(2, count);
            Assert.Equal(Ok, dl.SortDetectDups(file, true, 5, out count));
            Assert.Equal(1, count);
        }

        [Fact]
        public void TestDup_TestAddDup_FindItemsOfTheHistory()
        {
            // Items 1 and 3 are identical, so the file duplicates itself.
            string file = Items(("33333333", 300), ("11111111", 100), ("33333333", 300)).Write(P("a.x9"));
            string other = Items(("44444444", 400)).Write(P("b.x9")), hist = P("history.txt");
            var lib = Lib();
            // No history exists yet, so TestDup reports no duplicates and adds nothing.
            Assert.Equal(Ok, lib.TestDup(file, hist, out string data));
            // TestAddDup finds item 3 repeating item 1 within the file, returns 170 and adds only
            // the two distinct items to the history.
            Assert.Equal((X9Result)170, lib.TestAddDup(file, hist, out data));
            Assert.Contains("Item 1,1,3 is a duplicate", data);
            Assert.Equal(2, File.ReadAllLines(hist).Length);
            // Now every item of the file is in the history, and LastMessage reports duplicates.
            Assert.Equal((X9Result)170, lib.TestDup(file, hist, out data));
            Assert.Contains("3 of 3 items already in the history", data);
            Assert.Equal("Duplicate items were found", lib.LastMessage);
            // Items of another file are new, get added, and are then found by TestDup.
            Assert.Equal(Ok, lib.TestAddDup(other, hist, out data));
            Assert.Equal((X9Result)170, lib.TestDup(other, hist, out _));
        }
    }
}

