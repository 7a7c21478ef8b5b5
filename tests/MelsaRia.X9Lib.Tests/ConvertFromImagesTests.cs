using System;
using System.Collections.Generic;
using System.IO;
using MelsaRia.X9Lib;
using Xunit;

namespace MelsaRia.X9Lib.Tests
{
    public class ConvertFromImagesTests
    {
        /// <summary>Reads the records of a big-endian X9.37 file as (type, bytes).</summary>
        internal static List<byte[]> ReadRecords(string path)
        {
            var records = new List<byte[]>();
            byte[] data = File.ReadAllBytes(path);
            for (int pos = 0; pos < data.Length;)
            {
                int length = (data[pos] << 24) | (data[pos + 1] << 16) | (data[pos + 2] << 8) | data[pos + 3];
                var record = new byte[length];
                Array.Copy(data, pos + 4, record, 0, length);
                records.Add(record);
                pos += 4 + length;
            }
            return records;
        }

        /// <summary>EBCDIC digits, capitals and space back to text.</summary>
        internal static string Text(byte[] record, int start, int length)
        {
            var chars = new char[length];
            for (int i = 0; i < length; i++)
            {
                byte b = record[start - 1 + i];
                chars[i] = b >= 0xF0 ? (char)('0' + b - 0xF0) : b >= 0xE2 ? (char)('S' + b - 0xE2) : b >= 0xD1 ? (char)('J' + b - 0xD1) : b >= 0xC1 ? (char)('A' + b - 0xC1) : ' ';
            }
            return new string(chars);
        }

        [Fact]
        public void ConvertFromImages_WritesOneItemPerTiffWithBalancedControls()
        {
            string folder = Path.Combine(Path.GetTempPath(), "x9img" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(Path.Combine(folder, "sub"));
            byte[] front = { 0x49, 0x49, 0x2A, 0x00, 8, 0, 0, 0, 1, 2, 3 };
            File.WriteAllBytes(Path.Combine(folder, "a.tif"), front);
            File.WriteAllBytes(Path.Combine(folder, "sub", "b.tiff"), new byte[] { 0x4D, 0x4D, 0x00, 0x2A });
            File.WriteAllText(Path.Combine(folder, "note.txt"), "not an image");

            var lib = new X9Lib { WorkingDirectory = folder, DestinationFile = Path.Combine(folder, "out.x9"), CreatorRouting = "123456780", DestinationRouting = "011000015", CreatorDate = "20240131" };
            Assert.Equal(X9Result.Success, lib.ConvertFromImages(folder, true));

            var records = ReadRecords(lib.DestinationFile);
            var types = new List<string>();
            foreach (var r in records)
                types.Add(Text(r, 1, 2));
            Assert.Equal("01 10 20 25 50 52 25 50 52 70 90 99", string.Join(" ", types));
            Assert.All(records, r => Assert.True(r.Length == 80 || Text(r, 1, 2) == "52"));
            Assert.Equal("011000015123456780", Text(records[0], 6, 18));
            byte[] imageRecord = records[5];
            Assert.Equal(front.Length.ToString("D7"), Text(imageRecord, 111, 7));
            Assert.Equal(front, new ArraySegment<byte>(imageRecord, 117, front.Length));
            Assert.Equal("0002", Text(records[9], 3, 4));
            Assert.Equal("00000002", Text(records[10], 9, 8));
            Assert.Equal("00000012", Text(records[11], 9, 8));

            Assert.Equal(X9Result.Success, lib.ConvertFromImages(folder, false));
            Assert.Equal(9, ReadRecords(lib.DestinationFile).Count);
        }
    }
}
