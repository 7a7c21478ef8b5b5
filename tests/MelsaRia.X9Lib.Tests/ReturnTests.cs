/*
 * Turns forward items of a generated file into return items (type 31 with 32 and 33 addenda) and
 * back into forward items, through single-item, pick-list, find-list and all-items calls. Outputs
 * are checked by record types, amounts, return reason characters, exact record columns and
 * balance; repeated calls with the same X9Lib overwrite r.x9 each time.
 */
using System.Linq;
using MelsaRia.X9Lib;
using Xunit;
using B = MelsaRia.X9Lib.Tests.X9FileBuilder;

namespace MelsaRia.X9Lib.Tests
{
    /// <summary>Return files, and returns turned back into forward items.</summary>
    public class ReturnTests : LibraryCallTest
    {
        /// <summary>
        /// Column 42 of a type 31 record is the return reason, so one character per returned item
        /// is joined.
        /// </summary>
        static string Reasons(string path) => string.Concat(Recs(path).Where(r => B.Text(r, 1, 2) == "31").Select(r => B.Text(r, 42, 1)));

        [Fact]
        public void WriteReturn_AndToForward_TurnItemsIntoReturnsAndBack()
        {
            string file = B.Standard(100, 200, 300).Write(P("a.x9"));
            var lib = Lib(P("r.x9"));
            // Item 2 (amount 200) is returned with reason "A"; the last argument appears as the
            // final 15-digit field of the return record.
            Assert.Equal(Ok, lib.WriteReturnItem(file, "021000021", "20240215", "A", 1, 1, 2, "100"));
            var r = Recs(P("r.x9"));
            Assert.Equal("01 10 20 31 32 33 50 52 50 52 70 90 99", B.Types(r));
            // The cash letter header carries "03" followed by two routing numbers.
            Assert.Equal("03123456780021000021", B.Text(r[1], 3, 20));
            // From column 3: payor routing and check digit, on-us padded to 20, amount 200, reason
            // "A", then "01", "G", a date and the last argument 100 as 15 digits.
            Assert.Equal("12345678" + "0" + "9876543210/".PadRight(20) + "0000000200" + "A" + "01" + "G" + "20240131" + "000000000000100", B.Text(r[3], 3, 66));
            Assert.Equal("123456", B.Text(r[5], 21, 6));
            AssertBalanced(P("r.x9"));

            Assert.Equal(Ok, Lib(P("f.x9")).WriteReturnToForwardItem(P("r.x9"), "123456780", "20240220", "A", 1, 1, 1, ""));
            var f = Recs(P("f.x9"));
            Assert.Equal("01 10 20 25 26 50 52 50 52 70 90 99", B.Types(f));
            Assert.Equal("01", B.Text(f[1], 3, 2));
            // The rebuilt type 25 record equals item 2's record in the source file (its record 9)
            // except the 15-digit field, which holds 100 there instead of 2.
            Assert.Equal(B.Text(Recs(file)[9], 3, 70), B.Text(f[3], 3, 70).Replace("000000000000100", "000000000000002"));

            // Items 1 and 3 are returned; an empty reason argument gives reason "U" to each.
            Assert.Equal(Ok, lib.WriteReturn(file, Text("pick.txt", "1,1,1\n1,1,3\n"), "021000021", "20240215", ""));
            Assert.Equal(("100 300", "UU"), (Amounts(P("r.x9")), Reasons(P("r.x9"))));
            Assert.Equal(Ok, lib.WriteReturnAll(file, "", "021000021", "20240215", "", "B", 0));
            Assert.Equal(("100 200 300", "BBB"), (Amounts(P("r.x9")), Reasons(P("r.x9"))));
            Assert.Equal(Ok, lib.WriteReturnFindList(file, Text("values.txt", "300\n"), "021000021", "20240215", "", 25, 7, 1));
            Assert.Equal("300", Amounts(P("r.x9")));

            var back = Lib(P("f.x9"));
            // r.x9 is rebuilt with all three returns so that the pick, find and all variants below
            // have three items to choose from.
            Assert.Equal(Ok, lib.WriteReturnAll(file, "", "021000021", "20240215", "", "B", 0));
            // pick.txt still names items 1 and 3, so amounts 100 and 300 come back.
            Assert.Equal(Ok, back.WriteReturnToForward(P("r.x9"), P("pick.txt"), "123456780", "20240220", ""));
            Assert.Equal("100 300", Amounts(P("f.x9")));
            // The find list matches record 31, field 5, which selects the 200 item.
            Assert.Equal(Ok, back.WriteReturnToForwardFindList(P("r.x9"), Text("v2.txt", "200\n"), "123456780", "20240220", "", 31, 5, 1));
            Assert.Equal("200", Amounts(P("f.x9")));
            Assert.Equal(Ok, back.WriteReturnToForwardAll(P("r.x9"), "", "123456780", "20240220", "", "A", 0));
            Assert.Equal("01 10 20 25 26 50 52 50 52 25 26 50 52 50 52 25 26 50 52 50 52 70 90 99", Types(P("f.x9")));
            // A file of forward items given to a return-to-forward call gives code 30.
            Assert.Equal((X9Result)30, back.WriteReturnToForwardAll(file, "", "123456780", "20240220", "", "A", 0));
        }
    }
}
