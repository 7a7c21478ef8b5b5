/*
 * Writes an X9.37 file in one pass: three header records, then three records per TIFF image (25,
 * 50 and 52), then the bundle, cash letter and file control records. Each record's text is
 * converted to EBCDIC and prefixed with its length as four big-endian bytes; an image's bytes go
 * raw inside its 52 record. Characters other than digits and letters become EBCDIC spaces. Routing
 * numbers, the date, the cash letter ID and the output path come from the X9Lib passed in.
 */
using System;
using System.IO;

namespace MelsaRia.X9Lib.Input
{
    /// <summary>
    /// Builds an X9.37 file from a folder of TIFF images: one cash letter with one bundle, one
    /// forward item (25, 50, 52) per image, written in EBCDIC with big-endian record lengths.
    /// Routing numbers, dates and the cash letter ID come from the library's properties.
    /// </summary>
    internal class Images
    {
        private readonly X9Lib lib;

        public Images(X9Lib lib)
        {
            this.lib = lib;
        }

        public X9Result ConvertFromImages(string folder, bool recursive)
        {
            var files = Directory.GetFiles(folder, "*.tif*", recursive ? SearchOption.AllDirectories : SearchOption.TopDirectoryOnly);
            // Sorting fixes the item order, and with it the sequence numbers, whatever order the
            // file system lists the files in.
            Array.Sort(files, StringComparer.OrdinalIgnoreCase);
            string now = DateTime.Now.ToString("HHmm");
            // A non-empty CreatorDate is written as given, without cutting or padding; otherwise
            // today's date goes in as eight digits.
            string date = String.IsNullOrEmpty(lib.CreatorDate) ? DateTime.Today.ToString("yyyyMMdd") : lib.CreatorDate;
            string dest = Field(lib.DestinationRouting, 9);
            string origin = Field(lib.CreatorRouting, 9);

            using (var output = new FileStream(lib.DestinationFile, FileMode.Create, FileAccess.Write))
            {
                int records = 0;
                // The record length counts the text plus any image: a 120-character text with a
                // 1000-byte image gives 1120, written 00 00 04 60. records counts each record
                // written.
                Action<string, byte[]> write = (text, image) =>
                {
                    byte[] data = Ebcdic(text);
                    int length = data.Length + (image == null ? 0 : image.Length);
                    output.Write(new byte[] { (byte)(length >> 24), (byte)(length >> 16), (byte)(length >> 8), (byte)length }, 0, 4);
                    output.Write(data, 0, data.Length);
                    if (image != null)
                        output.Write(image, 0, image.Length);
                    records++;
                };

                write("0103P" + dest + origin + date + now + "N" + Field("", 36) + "AUS" + Field("", 5), null);
                write("1001" + dest + origin + date + date + now + "IG" + Field(lib.CashLetterID, 8) + Field("", 28), null);
                write("2001" + dest + origin + date + date + Field("1", 10) + "000101" + Field("", 26), null);
                for (int n = 0; n < files.Length; n++)
                {
                    byte[] image = File.ReadAllBytes(files[n]);
                    // The 25 and 52 records of one item share this 15-digit sequence; the first
                    // image gets 000000000000001.
                    string sequence = (n + 1).ToString("D15");
                    write("25" + Field("", 16) + "000000000" + Field("", 20) + "0000000000" + sequence + "G  Y000B", null);
                    // D7 pads the image size to seven digits but never cuts it, so an image of ten
                    // million bytes or more widens the field.
                    write("501" + origin + date + "0000" + image.Length.ToString("D7") + "000" + "0" + Field("", 7) + "0000000" + "0000000" + "0" + Field("", 23), null);
                    write("52" + origin + date + "01" + sequence + Field("", 48) + "0" + "0000000000000000" + "0000" + "00000" + image.Length.ToString("D7"), image);
                }
                string count = files.Length.ToString();
                write("70" + count.PadLeft(4, '0') + Zeros(12) + Zeros(12) + count.PadLeft(5, '0') + Field("", 45), null);
                write("90000001" + count.PadLeft(8, '0') + Zeros(14) + count.PadLeft(9, '0') + Field("", 18) + date + Field("", 15), null);
                // records does not yet count this record, hence the +1: two images give 3 headers,
                // 6 item records and 2 controls, 11 in all, so 12 is written. With no images the
                // file still holds six records.
                write("99000001" + (records + 1).ToString("D8") + count.PadLeft(8, '0') + Zeros(16) + Field("", 40), null);
            }
            return X9Result.Success;
        }

        /// <summary>
        /// Space-pads or truncates to exactly length: Field("12", 4) is "12  ", and null gives all
        /// spaces.
        /// </summary>
        private static string Field(string value, int length)
        {
            value = value ?? "";
            return value.Length > length ? value.Substring(0, length) : value.PadRight(length);
        }

        private static string Zeros(int length)
        {
            return new string('0', length);
        }

        /// <summary>EBCDIC for the characters the records hold: digits, capitals and space.</summary>
        private static byte[] Ebcdic(string text)
        {
            var data = new byte[text.Length];
            for (int i = 0; i < text.Length; i++)
            {
                char c = Char.ToUpperInvariant(text[i]);
                if (c >= '0' && c <= '9') data[i] = (byte)(0xF0 + c - '0');
                else if (c >= 'A' && c <= 'I') data[i] = (byte)(0xC1 + c - 'A');
                else if (c >= 'J' && c <= 'R') data[i] = (byte)(0xD1 + c - 'J');
                else if (c >= 'S' && c <= 'Z') data[i] = (byte)(0xE2 + c - 'S');
                else data[i] = 0x40;
            }
            return data;
        }
    }
}
