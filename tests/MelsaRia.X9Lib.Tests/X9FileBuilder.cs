/*
 * Assembles X9.37-style test files in memory as a list of records, writes them as length-prefixed
 * binary, and reads them back for assertions. Records are added in call order (FileHeader,
 * CashLetter, Bundle, Items, EndBundle, EndCashLetter, EndFile). The counters these methods share
 * supply the totals the closing records print, so each closing call must follow the items it
 * covers and EndFile must come last. Write converts only text to EBCDIC and leaves image bytes
 * untouched; Read reverses this, and Tiff supplies the images.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;

namespace MelsaRia.X9Lib.Tests
{
    /// <summary>
    /// Builds small X9.37 files for the tests: records are kept as ASCII text (images as bytes)
    /// and written in EBCDIC or ASCII with big- or little-endian lengths. Control records are
    /// computed from the items, so a built file balances until a test changes it.
    /// </summary>
    internal sealed class X9FileBuilder
    {
        public readonly List<byte[]> Records = new List<byte[]>();
        public bool Ebcdic = true;
        public bool Motorola = true;
        /// <summary>
        /// Bundle totals (bu) are folded into cash-letter totals (cl) by EndBundle; the file totals
        /// and cashLetters are never reset.
        /// </summary>
        long clItems, clAmount, clImages, clBundles, buItems, buAmount, buImages, fileItems, fileAmount, cashLetters;

        static byte[] Rec(string text) => Encoding.ASCII.GetBytes(text.PadRight(80));

        public X9FileBuilder Add(string text) { Records.Add(Rec(text)); return this; }

        /// <summary>Sets the text at a 1-based position of record index.</summary>
        public X9FileBuilder Set(int index, int pos, string text)
        {
            // Overwrites in place without changing the record length; CopyTo throws if the text
            // runs past the end, e.g. 3 characters at position 79 of an 80-byte record.
            Encoding.ASCII.GetBytes(text).CopyTo(Records[index], pos - 1);
            return this;
        }

        /// <summary>
        /// Matches on the first two characters; ElementAt throws when there are fewer than
        /// occurrence records of that type.
        /// </summary>
        public int IndexOf(string type, int occurrence = 1) =>
            Records.Select((r, i) => (r, i)).Where(x => Encoding.ASCII.GetString(x.r, 0, 2) == type).ElementAt(occurrence - 1).i;

        public X9FileBuilder FileHeader() => Add("0103T123456780123456780202401311200N" + "DEST BANK".PadRight(18) + "ORIGIN BANK".PadRight(18) + "AUS");
        public X9FileBuilder CashLetter() { clItems = clAmount = clImages = clBundles = 0; cashLetters++; return Add("100112345678012345678020240131202401311200IGCL000001" + "CONTACT".PadRight(14) + "5551234567"); }
        public X9FileBuilder Bundle() { buItems = buAmount = buImages = 0; clBundles++; return Add("20011234567801234567802024013120240131BUNDLE0001000101"); }

        /// <summary>A check (25 and 26) with its front and back images (50 and 52 each); null leaves an image out.</summary>
        public X9FileBuilder Item(long amount, byte[] front, byte[] back, string routing = "12345678", string checkDigit = "0")
        {
            // The running item number in the file, e.g. "000000000000001" for the first item,
            // repeated in the 26 record and each 52 record.
            string seq = (fileItems + 1).ToString("D15");
            Add("25" + "123456".PadRight(15) + " " + routing + checkDigit + "9876543210/".PadRight(20) + amount.ToString("D10") + seq + "GY1Y01  ");
            Add("261123456780" + "20240131" + seq + "ACCOUNT1".PadRight(18) + "00001" + "PAYEE NAME".PadRight(15) + "N  ");
            foreach (var (image, side) in new[] { (front, "0"), (back, "1") })
            {
                // A null image adds neither its 50 nor its 52 record and is not counted as an
                // image.
                if (image == null) continue;
                Add("501123456780" + "20240131" + "0000" + image.Length.ToString("D7") + side + "00" + "0");
                // This header is exactly 117 characters, where Write and Read stop code-page
                // conversion; the raw image follows with no padding.
                var head = Encoding.ASCII.GetBytes("52123456780" + "20240131" + "01" + seq + new string(' ', 48) + "0" + "0000000000000000" + "0000" + "00000" + image.Length.ToString("D7"));
                Records.Add(head.Concat(image).ToArray());
                buImages++;
            }
            buItems++; buAmount += amount; fileItems++; fileAmount += amount;
            return this;
        }

        public X9FileBuilder EndBundle()
        {
            // Folding happens only here, so items added after EndBundle miss the cash letter's 90
            // record but still count in the file's 99 record.
            clItems += buItems; clAmount += buAmount; clImages += buImages;
            return Add("70" + buItems.ToString("D4") + buAmount.ToString("D12") + buAmount.ToString("D12") + buImages.ToString("D5"));
        }

        public X9FileBuilder EndCashLetter() => Add("90" + clBundles.ToString("D6") + clItems.ToString("D8") + clAmount.ToString("D14") + clImages.ToString("D9") + "ECE BANK".PadRight(18) + "20240131");
        /// <summary>
        /// The count includes this 99 record itself: Standard(100) gives 11 earlier records plus
        /// this one, 12; records added afterward no longer match it.
        /// </summary>
        public X9FileBuilder EndFile() => Add("99" + cashLetters.ToString("D6") + (Records.Count + 1).ToString("D8") + fileItems.ToString("D8") + fileAmount.ToString("D16") + "CONTACT".PadRight(14) + "5551234567");

        /// <summary>One cash letter, one bundle, the given amounts as items with good images.</summary>
        public static X9FileBuilder Standard(params long[] amounts)
        {
            var b = new X9FileBuilder().FileHeader().CashLetter().Bundle();
            foreach (long a in amounts)
                b.Item(a, Tiff(), Tiff(height: 560));
            return b.EndBundle().EndCashLetter().EndFile();
        }

        public string Write(string path)
        {
            using (var fs = File.Create(path))
                foreach (var r in Records)
                {
                    // Cloning keeps Records in ASCII, so the same builder can be written again, in
                    // either code page.
                    var d = (byte[])r.Clone();
                    // Only the 117-character header of a 52 record is text; the image after it
                    // must stay byte for byte.
                    int chars = d[0] == '5' && d[1] == '2' ? 117 : d.Length;
                    for (int i = 0; Ebcdic && i < chars; i++)
                        d[i] = ToEbcdic(d[i]);
                    // BitConverter gives host byte order; with Motorola set a little-endian host
                    // writes big-endian lengths.
                    var len = BitConverter.GetBytes(d.Length);
                    if (Motorola) Array.Reverse(len);
                    fs.Write(len, 0, 4);
                    fs.Write(d, 0, d.Length);
                }
            return path;
        }

        /// <summary>Reads a file in either code page and byte order; records come back as ASCII (images as they are).</summary>
        public static List<byte[]> Read(string path, out bool ebcdic, out bool motorola)
        {
            byte[] data = File.ReadAllBytes(path);
            // The first record is the 80-byte file header, so a big-endian length starts with 00
            // while a little-endian one starts with 0x50.
            motorola = data[0] == 0;
            // Byte 4 is the first character of the header's type "01": 0xF0 in EBCDIC, 0x30 in
            // ASCII.
            ebcdic = data[4] == 0xF0;
            var records = new List<byte[]>();
            for (int pos = 0; pos < data.Length;)
            {
                var lenBytes = data.Skip(pos).Take(4).ToArray();
                if (motorola) Array.Reverse(lenBytes);
                int length = BitConverter.ToInt32(lenBytes, 0);
                var r = data.Skip(pos + 4).Take(length).ToArray();
                int chars = r[0] == (ebcdic ? 0xF5 : '5') && r[1] == (ebcdic ? 0xF2 : '2') ? 117 : r.Length;
                for (int i = 0; ebcdic && i < chars; i++)
                    r[i] = FromEbcdic(r[i]);
                records.Add(r);
                // A truncated last record comes back short, and pos then passes the end, ending
                // the loop.
                pos += 4 + length;
            }
            return records;
        }

        public static string Text(byte[] record, int pos, int length) => Encoding.ASCII.GetString(record, pos - 1, length);
        public static string Types(List<byte[]> records) => string.Join(" ", records.Select(r => Text(r, 1, 2)));

        const string Letters = "ABCDEFGHIJKLMNOPQRSTUVWXYZ";
        /// <summary>
        /// Converts only digits, uppercase letters, space, '*' and '/' (e.g. 'K' gives 0xD1 + 1 =
        /// 0xD2); any other byte passes through unchanged.
        /// </summary>
        static byte ToEbcdic(byte c) =>
            c >= '0' && c <= '9' ? (byte)(0xF0 + c - '0') : c >= 'A' && c <= 'I' ? (byte)(0xC1 + c - 'A') : c >= 'J' && c <= 'R' ? (byte)(0xD1 + c - 'J')
            : c >= 'S' && c <= 'Z' ? (byte)(0xE2 + c - 'S') : c == '*' ? (byte)0x5C : c == '/' ? (byte)0x61 : c == ' ' ? (byte)0x40 : c;
        static byte FromEbcdic(byte e)
        {
            // Accepts only characters ToEbcdic converts, so a passed-through byte such as '-'
            // reads back as '?'.
            for (int c = 0; c < 128; c++)
                if (ToEbcdic((byte)c) == e && (c == ' ' || c == '*' || c == '/' || char.IsLetterOrDigit((char)c) && (c < 'a'))) return (byte)c;
            return (byte)'?';
        }

        /// <summary>
        /// A one-strip CCITT Group 4 TIFF of an all-white page: each row is the vertical-mode code
        /// V0 (one 1 bit), then EOFB, padded with zero bytes to 1000 bytes.
        /// </summary>
        public static byte[] Tiff(int width = 1400, int height = 600, int dpi = 200, bool motorola = false, int compression = 4, int photometric = 0)
        {
            // One 1 bit per row is the G4 code V0, repeating the all-white reference line; the two
            // 000000000001 EOL codes after it form EOFB.
            var bits = new List<bool>(Enumerable.Repeat(true, height));
            for (int e = 0; e < 2; e++) { bits.AddRange(Enumerable.Repeat(false, 11)); bits.Add(true); }
            var strip = new byte[1000];
            // Packed most significant bit first: 600 rows give 624 bits in 78 bytes, the rest
            // zero; a height above 7976 overflows the 1000-byte strip.
            for (int i = 0; i < bits.Count; i++)
                if (bits[i]) strip[i / 8] |= (byte)(0x80 >> (i % 8));
            // Tags stay in ascending order as TIFF requires. The 8-byte header, 2-byte count, 15
            // entries of 12 bytes and a 4-byte next-IFD offset put XResolution at 194, YResolution
            // at 202 and the strip at 210, so each added tag shifts these by 12.
            var tags = new (int tag, int type, int value)[] {
                (254, 4, 0), (256, 3, width), (257, 3, height), (258, 3, 1), (259, 3, compression), (262, 3, photometric), (266, 3, 1),
                (273, 4, 210), (274, 3, 1), (278, 3, height), (279, 4, strip.Length), (282, 5, 194), (283, 5, 202), (293, 4, 0), (296, 3, 2) };
            var t = new List<byte>();
            // Take(n) keeps the low-order bytes on a little-endian host; they are reversed for
            // big-endian.
            void Put(long v, int n) { var b = BitConverter.GetBytes(v).Take(n).ToArray(); if (motorola) Array.Reverse(b); t.AddRange(b); }
            t.AddRange(motorola ? new byte[] { 0x4D, 0x4D } : new byte[] { 0x49, 0x49 });
            Put(42, 2); Put(8, 4); Put(tags.Length, 2);
            foreach (var (tag, type, value) in tags)
            {
                Put(tag, 2); Put(type, 2); Put(1, 4);
                // A SHORT sits in the first two bytes of the 4-byte value field; a RATIONAL entry
                // holds an offset.
                if (type == 3) { Put(value, 2); Put(0, 2); } else Put(value, 4);
            }
            Put(0, 4);
            // Both rationals are dpi/1, read as per inch because ResolutionUnit is 2.
            Put(dpi, 4); Put(1, 4); Put(dpi, 4); Put(1, 4);
            t.AddRange(strip);
            return t.ToArray();
        }
    }
}
