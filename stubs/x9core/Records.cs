// Stand-in for the X9 viewer's object model (x9View): records, their X9.37 layouts, and the
// file / cash letter / bundle / item tree that ImageFile.Parse builds.
using System;
using System.Collections.Generic;
using System.Linq;

namespace x9View
{
    public enum StandardsVersion
    {
        k_DSTU_X9_37_2003,
        k_Wachovia_DSTU_X9_37_2003_With_61,
        k_Wachovia_DSTU_X9_37_2003_Without_61,
        k_X9_100_180_2006,
        k_Canadian_X9_100_180_2006,
        k_UCD_187,
        k_UCD_FRB,
        k_UCD_Viewpointe,
        k_UCD_Endpoint,
        k_UCD_SVPCO
    }

    /// <summary>The stand-in reads and writes X9.37 files only.</summary>
    public enum FileType { k_x9_937 }

    /// <summary>The stand-in writes in the code page the file was read in.</summary>
    public enum CodePage { k_Native }

    /// <summary>The stand-in writes record lengths in the byte order the file was read in.</summary>
    public enum ByteOrder { k_Native_Order }

    /// <summary>One field of a record layout: 0-based start, length, kind (N digits, D date YYYYMMDD, A printable) and name.</summary>
    internal sealed class Field
    {
        internal int Start;
        internal int Length;
        internal char Kind;
        internal string Name;
    }

    /// <summary>The fixed layouts of the X9.37 records (all 80 characters; 52 gives its fixed start).</summary>
    internal static class Layouts
    {
        /// <summary>Types that belong to an item: addenda and image records.</summary>
        internal static readonly string[] ItemRecords = { "26", "27", "28", "32", "33", "34", "35", "50", "52", "54" };
        internal static readonly string[] ImageRecords = { "50", "52", "54" };
        /// <summary>Types known to the standard or its variants that have no layout here.</summary>
        internal static readonly string[] Unchecked = { "27", "32", "33", "34", "35", "54", "61", "68" };

        static readonly Dictionary<string, Field[]> layouts = new Dictionary<string, Field[]>
        {
            ["01"] = Parse("2N Record Type|2N Standard Level|1A Test File Indicator|9N Immediate Destination Routing Number|9N Immediate Origin Routing Number|8D File Creation Date|4N File Creation Time|1A Resend Indicator|18A Immediate Destination Name|18A Immediate Origin Name|1A File ID Modifier|2A Country Code|4A User Field|1A Reserved"),
            ["10"] = Parse("2N Record Type|2N Collection Type Indicator|9N Destination Routing Number|9N ECE Institution Routing Number|8D Cash Letter Business Date|8D Cash Letter Creation Date|4N Cash Letter Creation Time|1A Cash Letter Record Type Indicator|1A Cash Letter Documentation Type Indicator|8A Cash Letter ID|14A Originator Contact Name|10A Originator Contact Phone Number|1A Fed Work Type|2A User Field|1A Reserved"),
            ["20"] = Parse("2N Record Type|2N Collection Type Indicator|9N Destination Routing Number|9N ECE Institution Routing Number|8D Bundle Business Date|8D Bundle Creation Date|10A Bundle ID|4A Bundle Sequence Number|2A Cycle Number|9A Return Location Routing Number|5A User Field|12A Reserved"),
            ["25"] = Parse("2N Record Type|15A Auxiliary On-Us|1A External Processing Code|8N Payor Bank Routing Number|1A Payor Bank Routing Number Check Digit|20A On-Us|10N Item Amount|15A ECE Institution Item Sequence Number|1A Documentation Type Indicator|1A Return Acceptance Indicator|1A MICR Valid Indicator|1A BOFD Indicator|2N Check Detail Record Addendum Count|1A Correction Indicator|1A Archive Type Indicator"),
            ["26"] = Parse("2N Record Type|1N Record Number|9N BOFD Routing Number|8D BOFD Business Date|15A BOFD Item Sequence Number|18A Deposit Account Number at BOFD|5A BOFD Deposit Branch|15A Payee Name|1A Truncation Indicator|1A BOFD Conversion Indicator|1A BOFD Correction Indicator|1A User Field|3A Reserved"),
            ["28"] = Parse("2N Record Type|2N Record Number|9N Endorsing Bank Routing Number|8D Endorsement Date|15A Endorsing Bank Item Sequence Number|1A Truncation Indicator|1A Conversion Indicator|1A Correction Indicator|1A Return Reason|19A User Field|1A Endorsing Bank Identifier|20A Reserved"),
            ["31"] = Parse("2N Record Type|8N Payor Bank Routing Number|1A Check Digit|20A On-Us Return Record|10N Item Amount|1A Return Reason|2N Return Record Addendum Count|1A Return Documentation Type Indicator|8D Forward Bundle Date|15A ECE Institution Item Sequence Number|1A External Processing Code|1A Return Notification Indicator|1A Return Archive Type Indicator|9A Reserved"),
            ["50"] = Parse("2N Record Type|1N Image Indicator|9N Image Creator Routing Number|8D Image Creator Date|2A Image View Format Indicator|2A Image View Compression Algorithm Identifier|7A Image View Data Size|1N View Side Indicator|2A View Descriptor|1A Digital Signature Indicator|2A Digital Signature Method|5A Security Key Size|7A Start of Protected Data|7A Length of Protected Data|1A Image Recreate Indicator|8A User Field|15A Reserved"),
            ["52"] = Parse("2N Record Type|9N ECE Institution Routing Number|8D Bundle Business Date|2A Cycle Number|15A ECE Institution Item Sequence Number|16A Security Originator Name|16A Security Authenticator Name|16A Security Key Name|1A Clipping Origin|4A Clipping Coordinate h1|4A Clipping Coordinate h2|4A Clipping Coordinate v1|4A Clipping Coordinate v2|4N Length of Image Reference Key"),
            ["70"] = Parse("2N Record Type|4N Items Within Bundle Count|12N Bundle Total Amount|12N MICR Valid Total Amount|5N Images within Bundle Count|20A User Field|25A Reserved"),
            ["90"] = Parse("2N Record Type|6N Bundle Count|8N Items Within Cash Letter Count|14N Cash Letter Total Amount|9N Images within Cash Letter Count|18A ECE Institution Name|8A Settlement Date|15A Reserved"),
            ["99"] = Parse("2N Record Type|6N Cash Letter Count|8N Total Record Count|8N Total Item Count|16N File Total Amount|14A Immediate Origin Contact Name|10A Immediate Origin Contact Phone Number|16A Reserved"),
        };

        /// <summary>Reads "length kind name" entries, each field starting where the one before ends.</summary>
        static Field[] Parse(string text)
        {
            int start = 0;
            return text.Split('|').Select(entry =>
            {
                int k = entry.IndexOf(' ') - 1;
                var field = new Field { Start = start, Length = int.Parse(entry.Substring(0, k)), Kind = entry[k], Name = entry.Substring(k + 2) };
                start += field.Length;
                return field;
            }).ToArray();
        }

        /// <summary>The layout of a record type, or null when there is none.</summary>
        internal static Field[] For(string type) => layouts.TryGetValue(type, out Field[] layout) ? layout : null;

        /// <summary>
        /// The control values the records call for, in record order: each item's addendum count,
        /// and each 70, 90 and 99 record's counts and totals of the records it covers.
        /// </summary>
        internal static IEnumerable<(BaseRecord Record, int Field, long Value)> ControlValues(IEnumerable<BaseRecord> records)
        {
            long[] bundle = new long[3];    // items, amount, images
            long[] letter = new long[4];    // bundles, items, amount, images
            long[] file = new long[4];      // cash letters, records, items, amount
            foreach (BaseRecord r in records)
            {
                file[1]++;
                switch (r.Type)
                {
                    case "10": letter = new long[4]; file[0]++; break;
                    case "20": bundle = new long[3]; letter[0]++; break;
                    case "25":
                    case "31":
                        bool forward = r.Type == "25";
                        long amount = long.TryParse(r.Field(forward ? 6 : 4), out long a) ? a : 0;
                        bundle[0]++; bundle[1] += amount;
                        letter[1]++; letter[2] += amount;
                        file[2]++; file[3] += amount;
                        string[] addenda = forward ? new[] { "26", "27", "28" } : new[] { "32", "33", "34", "35" };
                        yield return (r, forward ? 12 : 6, r.Owner.Components.Count(c => addenda.Contains(c.Type)));
                        break;
                    case "50": bundle[2]++; letter[3]++; break;
                    case "70":
                        yield return (r, 1, bundle[0]); yield return (r, 2, bundle[1]); yield return (r, 4, bundle[2]);
                        break;
                    case "90":
                        for (int f = 0; f < 4; f++) yield return (r, f + 1, letter[f]);
                        break;
                    case "99":
                        for (int f = 0; f < 4; f++) yield return (r, f + 1, file[f]);
                        break;
                }
            }
        }
    }

    /// <summary>One record as read: its bytes (without the length prefix) and their text.</summary>
    public class BaseRecord
    {
        static readonly char[] fromEbcdic = EbcdicTable();

        internal readonly byte[] Data;
        internal readonly string Text;
        internal readonly int Number;
        internal readonly bool Ebcdic;
        /// <summary>The file ended before the length prefix said the record would.</summary>
        internal readonly bool Truncated;
        /// <summary>Set by Parse when the record stands where the file structure has no place for it.</summary>
        internal bool Misplaced;
        internal x9Obj Owner;

        internal BaseRecord(byte[] data, int number, bool ebcdic, bool truncated)
        {
            Data = data;
            Number = number;
            Ebcdic = ebcdic;
            Truncated = truncated;
            // Image data in a 52 record is binary; it is decoded too but lies beyond every field read.
            Text = new string(data.Select(b => ebcdic ? fromEbcdic[b] : b >= 0x20 && b < 0x7F ? (char)b : '\uFFFD').ToArray());
        }

        internal string Type => Text.Length >= 2 ? Text.Substring(0, 2) : Text;

        internal Field[] Layout => Layouts.For(Type);

        /// <summary>The text of a layout field, shorter than the field when the record is.</summary>
        internal string Field(int index)
        {
            Field f = Layout[index];
            return f.Start >= Text.Length ? "" : Text.Substring(f.Start, Math.Min(f.Length, Text.Length - f.Start));
        }

        /// <summary>A copy of the record's bytes with a numeric field set, zero-filled, in the record's code page.</summary>
        internal byte[] WithField(byte[] data, int index, long value)
        {
            Field f = Layout[index];
            string digits = value.ToString().PadLeft(f.Length, '0');
            byte[] copy = (byte[])data.Clone();
            for (int i = 0; i < f.Length; i++)
            {
                char c = digits[digits.Length - f.Length + i];
                copy[f.Start + i] = Ebcdic ? (byte)Array.IndexOf(fromEbcdic, c) : (byte)c;
            }
            return copy;
        }

        /// <summary>EBCDIC (code page 37) for the printable characters; anything else reads as U+FFFD.</summary>
        static char[] EbcdicTable()
        {
            char[] table = Enumerable.Repeat('\uFFFD', 256).ToArray();
            void Run(int code, string chars) => chars.ToCharArray().CopyTo(table, code);
            Run(0x40, " "); Run(0x4B, ".<(+|&"); Run(0x5A, "!$*);"); Run(0x60, "-/"); Run(0x6B, ",%_>?");
            Run(0x7A, ":#@'=\""); Run(0x81, "abcdefghi"); Run(0x91, "jklmnopqr"); Run(0xA2, "stuvwxyz");
            Run(0xC1, "ABCDEFGHI"); Run(0xD1, "JKLMNOPQR"); Run(0xE2, "STUVWXYZ"); Run(0xF0, "0123456789");
            return table;
        }
    }

    /// <summary>A node of the file tree: the file (level 0), a cash letter (1), a bundle (2) or an item (3).</summary>
    public class x9Obj
    {
        internal readonly x9Obj Parent;
        internal readonly int Level;
        internal readonly List<x9Obj> Children = new List<x9Obj>();
        /// <summary>Set by Parse: counted through the file, or within the parent.</summary>
        internal int Number;
        bool selected = true;

        internal x9Obj(x9Obj parent)
        {
            Parent = parent;
            Level = parent == null ? 0 : parent.Level + 1;
        }

        /// <summary>The node's own records, in file order.</summary>
        public List<BaseRecord> Components { get; } = new List<BaseRecord>();

        /// <summary>Selecting or clearing a node does the same to everything under it.</summary>
        public bool IsSelected
        {
            get => selected;
            set
            {
                selected = value;
                Children.ForEach(c => c.IsSelected = value);
            }
        }

        /// <summary>"Item 12" with absolute numbers, else the path "Cash Letter 1, Bundle 2, Item 3".</summary>
        internal string Location(bool absolute)
        {
            if (Level == 0)
                return "File";
            string name = new[] { "", "Cash Letter", "Bundle", "Item" }[Level] + " " + Number;
            return absolute || Level == 1 ? name : Parent.Location(false) + ", " + name;
        }
    }

    /// <summary>An item: a 25 or 31 record with the addenda and image records after it.</summary>
    public class x9Item : x9Obj
    {
        internal x9Item(x9Obj parent) : base(parent)
        {
        }
    }
}
