/*
 * Converts a temporary folder into an X9 file and reads the output back with X9FileBuilder to
 * check record order, the embedded image bytes and the control counts. The folder holds two image
 * files, one of them in a subfolder, and a text file. A second run that leaves out subfolders
 * expects one item fewer.
 */
using System;
using System.IO;
using MelsaRia.X9Lib;
using Xunit;

namespace MelsaRia.X9Lib.Tests
{
    public class ConvertFromImagesTests
    {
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

            var records = X9FileBuilder.Read(lib.DestinationFile, out bool ebcdic, out bool motorola);
            Assert.True(ebcdic && motorola);
            Assert.Equal("01 10 20 25 50 52 25 50 52 70 90 99", X9FileBuilder.Types(records));
            // Only 52 records may exceed 80 bytes, because they carry the image after their fixed
            // part.
            Assert.All(records, r => Assert.True(r.Length == 80 || X9FileBuilder.Text(r, 1, 2) == "52"));
            Assert.Equal("011000015123456780", X9FileBuilder.Text(records[0], 6, 18));
            byte[] imageRecord = records[5];
            // Text positions are 1-based, since the type is Text(r, 1, 2). The seven-digit length
            // therefore fills 111 to 117, and the image bytes begin at array index 117, right
            // after it.
            Assert.Equal(front.Length.ToString("D7"), X9FileBuilder.Text(imageRecord, 111, 7));
            Assert.Equal(front, new ArraySegment<byte>(imageRecord, 117, front.Length));
            Assert.Equal("0002", X9FileBuilder.Text(records[9], 3, 4));
            Assert.Equal("00000002", X9FileBuilder.Text(records[10], 9, 8));
            Assert.Equal("00000012", X9FileBuilder.Text(records[11], 9, 8));

            // Twelve records drop to nine: the subfolder file's 25, 50 and 52 records are gone.
            Assert.Equal(X9Result.Success, lib.ConvertFromImages(folder, false));
            Assert.Equal(9, X9FileBuilder.Read(lib.DestinationFile, out _, out _).Count);
        }
    }
}
