/*
 * Base class for the library-call tests: each instance gets its own new folder under the temp
 * path, and helpers build an X9Lib pointed at it, write text inputs there and read generated X9
 * files back as raw records through the builder. Amounts and AssertBalanced turn an output file
 * into the comparable strings and checks used by the derived classes.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using MelsaRia.X9Lib;
using Xunit;
using B = MelsaRia.X9Lib.Tests.X9FileBuilder;

namespace MelsaRia.X9Lib.Tests
{
    /// <summary>A temporary folder and ways to read back what the library's calls wrote.</summary>
    public abstract class LibraryCallTest
    {
        /// <summary>
        /// xUnit creates a new instance for every test, and the "N" GUID makes the folder name
        /// unique, so tests never see each other's files.
        /// </summary>
        protected readonly string dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "x9p" + Guid.NewGuid().ToString("N"))).FullName;
        protected const X9Result Ok = X9Result.Success;

        protected string P(string name) => Path.Combine(dir, name);
        /// <summary>
        /// An empty destination suits calls that write no X9 output, such as TestBalance.
        /// </summary>
        protected X9Lib Lib(string destination = "") => new X9Lib { WorkingDirectory = dir, DestinationFile = destination };
        protected string Text(string name, string text) { File.WriteAllText(P(name), text); return P(name); }

        /// <summary>
        /// The character-set and byte-order flags the builder detects are discarded here.
        /// </summary>
        protected static List<byte[]> Recs(string path) => B.Read(path, out _, out _);
        protected static string Types(string path) => B.Types(Recs(path));

        /// <summary>Amounts of the file's items (25 or 31), in order.</summary>
        protected static string Amounts(string path) =>
            string.Join(" ", Recs(path).Where(r => B.Text(r, 1, 2) == "25" || B.Text(r, 1, 2) == "31")
                .Select(r => long.Parse(B.Text(r, B.Text(r, 1, 2) == "25" ? 48 : 32, 10)).ToString()));

        /// <summary>Items with the given payor routing numbers and amounts, one bundle.</summary>
        private protected static B Items(params (string routing, long amount)[] items)
        {
            // All items go into one bundle of one cash letter, each with a front and back TIFF
            // image.
            var b = new B().FileHeader().CashLetter().Bundle();
            foreach (var (routing, amount) in items)
                b.Item(amount, B.Tiff(), B.Tiff(), routing);
            return b.EndBundle().EndCashLetter().EndFile();
        }

        /// <summary>
        /// Balancing is checked by the library's own TestBalance on the written file.
        /// </summary>
        protected void AssertBalanced(string path) => Assert.Equal(Ok, Lib().TestBalance(path));
    }
}
