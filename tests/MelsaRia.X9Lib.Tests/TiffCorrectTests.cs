/*
 * Creates gray and bilevel TIFFs and an RGB JPEG with the BitMiracle libraries, runs
 * X9qLib.TIFFCorrect and TIFFImageCorrect on them, and reads the output back to check it is a
 * bilevel Group 4 TIFF with white as zero at the expected size and resolution, the line black and
 * the paper white. Shade is the one pixel pattern behind both image makers, so assertions can use
 * fixed coordinates. Each instance makes its own folder and Dispose deletes it, which xUnit does
 * after each test.
 */
using System;
using System.IO;
using BitMiracle.LibJpeg.Classic;
using BitMiracle.LibTiff.Classic;
using MelsaRia.X9Lib;
using Xunit;

namespace MelsaRia.X9Lib.Tests
{
    /// <summary>
    /// TIFFCorrect and TIFFImageCorrect through the image library stand-in, on images made here:
    /// light gray paper with a dark line across it (and, where asked, a small dark dot).
    /// </summary>
    public class TiffCorrectTests : IDisposable
    {
        /// <summary>
        /// The GUID gives each test instance a separate folder.
        /// </summary>
        readonly string folder = Path.Combine(Path.GetTempPath(), "x9tiff" + Guid.NewGuid().ToString("N"));

        public TiffCorrectTests()
        {
            Directory.CreateDirectory(folder);
        }

        public void Dispose()
        {
            // Recursive delete removes every image the test wrote.
            Directory.Delete(folder, true);
        }

        /// <summary>Paper shading 190..240 left to right; the line is rows lineTop..lineTop+3 at 30.</summary>
        static byte Shade(int x, int y, int width, int lineTop, bool dot)
        {
            // For a 600-by-300 image lineTop is 100: rows 100-103, columns 60 to 539, value 30.
            if (y >= lineTop && y < lineTop + 4 && x >= width / 10 && x < width * 9 / 10)
                return 30;
            // The 2-by-2 dot sits at twice the line's top; for 600 by 300 that is columns 300-301,
            // rows 200-201, value 40.
            if (dot && x >= width / 2 && x < width / 2 + 2 && y >= 2 * lineTop && y < 2 * lineTop + 2)
                return 40;
            // Integer division makes the paper run from 190 at the left to 239 at x 599 of 600,
            // all brighter than 128.
            return (byte)(190 + 50 * x / width);
        }

        string MakeTiff(int width, int height, int res, int bits, bool dot = false)
        {
            // The name depends only on resolution and bit depth, so two images with both the same
            // would overwrite each other.
            string path = Path.Combine(folder, "in" + res + "_" + bits + ".tif");
            using (Tiff tif = Tiff.Open(path, "w"))
            {
                tif.SetField(TiffTag.IMAGEWIDTH, width);
                tif.SetField(TiffTag.IMAGELENGTH, height);
                tif.SetField(TiffTag.BITSPERSAMPLE, bits);
                tif.SetField(TiffTag.SAMPLESPERPIXEL, 1);
                tif.SetField(TiffTag.PHOTOMETRIC, Photometric.MINISBLACK);
                // One-bit images use PackBits; eight-bit images use LZW.
                tif.SetField(TiffTag.COMPRESSION, bits == 1 ? Compression.PACKBITS : Compression.LZW);
                tif.SetField(TiffTag.XRESOLUTION, (float)res);
                tif.SetField(TiffTag.YRESOLUTION, (float)res);
                tif.SetField(TiffTag.RESOLUTIONUNIT, ResUnit.INCH);
                for (int y = 0; y < height; y++)
                {
                    // One-bit rows pack eight pixels per byte, rounded up: 600 pixels take 75
                    // bytes.
                    byte[] line = new byte[bits == 1 ? (width + 7) / 8 : width];
                    for (int x = 0; x < width; x++)
                    {
                        byte gray = Shade(x, y, width, height / 3, dot);
                        if (bits == 8)
                            line[x] = gray;
                        else if (gray > 128)
                            line[x / 8] |= (byte)(0x80 >> (x % 8));
                    }
                    tif.WriteScanline(line, y);
                }
            }
            return path;
        }

        string MakeJpeg(int width, int height, short dpi)
        {
            string path = Path.Combine(folder, "photo.jpg");
            var jpeg = new jpeg_compress_struct(new jpeg_error_mgr());
            using (var stream = File.Create(path))
            {
                jpeg.jpeg_stdio_dest(stream);
                jpeg.Image_width = width;
                jpeg.Image_height = height;
                jpeg.Input_components = 3;
                jpeg.In_color_space = J_COLOR_SPACE.JCS_RGB;
                // jpeg_set_defaults resets the density fields, so they are set after it.
                jpeg.jpeg_set_defaults();
                jpeg.Density_unit = DensityUnit.DotsInch;
                jpeg.X_density = dpi;
                jpeg.Y_density = dpi;
                jpeg.jpeg_start_compress(true);
                // libjpeg takes an array of rows; this one row is refilled and written for each
                // scanline.
                byte[][] row = { new byte[width * 3] };
                for (int y = 0; y < height; y++)
                {
                    for (int x = 0; x < width; x++)
                    {
                        byte gray = Shade(x, y, width, height / 3, false);
                        row[0][3 * x] = gray;
                        row[0][3 * x + 1] = gray;
                        // Blue at nine tenths makes the JPEG a color image rather than pure gray:
                        // paper 190 gives blue 171.
                        row[0][3 * x + 2] = (byte)(gray * 9 / 10);
                    }
                    jpeg.jpeg_write_scanlines(row, 1);
                }
                jpeg.jpeg_finish_compress();
            }
            return path;
        }

        /// <summary>A written TIFF: its X9-relevant tags and which pixels are black.</summary>
        sealed class Output
        {
            public int Width, Height, Bits, Compression, Photometric, Res;
            public bool[] Black;
            public bool IsBlack(int x, int y) => Black[y * Width + x];
        }

        static Output Read(string path)
        {
            using (Tiff tif = Tiff.Open(path, "r"))
            {
                var o = new Output
                {
                    Width = tif.GetField(TiffTag.IMAGEWIDTH)[0].ToInt(),
                    Height = tif.GetField(TiffTag.IMAGELENGTH)[0].ToInt(),
                    Bits = tif.GetField(TiffTag.BITSPERSAMPLE)[0].ToInt(),
                    Compression = tif.GetField(TiffTag.COMPRESSION)[0].ToInt(),
                    Photometric = tif.GetField(TiffTag.PHOTOMETRIC)[0].ToInt(),
                    Res = (int)tif.GetField(TiffTag.XRESOLUTION)[0].ToFloat(),
                };
                int[] raster = new int[o.Width * o.Height];
                // ReadRGBAImageOriented decodes any compression and photometric into RGBA with row
                // 0 at the top, so Black is indexed y * Width + x.
                Assert.True(tif.ReadRGBAImageOriented(o.Width, o.Height, raster, Orientation.TOPLEFT));
                // A red channel under 128 counts as black; R, G and B are equal for gray and
                // bilevel data.
                o.Black = Array.ConvertAll(raster, p => Tiff.GetR(p) < 128);
                return o;
            }
        }

        /// <summary>Bilevel, Group 4, white is zero, at the given size and resolution.</summary>
        static Output ReadG4(string path, int width, int height, int res)
        {
            Output o = Read(path);
            // Per the TIFF standard, compression 4 is CCITT Group 4 and photometric 0 is
            // WhiteIsZero, with one bit per sample.
            Assert.Equal(new[] { width, height, 1, 4, 0, res }, new[] { o.Width, o.Height, o.Bits, o.Compression, o.Photometric, o.Res });
            return o;
        }

        /// <summary>The dark line at a third of the height is black, the paper around it white.</summary>
        static void AssertLineOnWhite(Output o)
        {
            // For height 300, row 101 lies inside the line rows 100-103, while row 50 and the two
            // points near the corners are paper.
            Assert.True(o.IsBlack(o.Width / 2, o.Height / 3 + 1));
            Assert.False(o.IsBlack(o.Width / 2, o.Height / 6));
            Assert.False(o.IsBlack(2, o.Height - 3));
            Assert.False(o.IsBlack(o.Width - 3, 2));
        }

        [Fact]
        public void TIFFCorrect_GrayTiff_BecomesGroup4AtItsOwnResolution()
        {
            string dest = Path.Combine(folder, "out.tif");
            // A 300-dpi gray TIFF keeps its 600-by-300 size and resolution.
            Assert.Equal(X9Result.Success, new X9qLib().TIFFCorrect(MakeTiff(600, 300, 300, 8), dest, 1));
            AssertLineOnWhite(ReadG4(dest, 600, 300, 300));
        }

        [Fact]
        public void TIFFImageCorrect_Jpeg_IsRescaledTo200AndBecomesGroup4()
        {
            string dest = Path.Combine(folder, "out.tif");
            // The 900-by-450 JPEG at 300 dpi is scaled to 200 dpi, two thirds, giving 600 by 300;
            // the line rows 150-153 land near rows 100-102.
            Assert.Equal(X9Result.Success, new X9qLib().TIFFImageCorrect(MakeJpeg(900, 450, 300), dest, 1));
            AssertLineOnWhite(ReadG4(dest, 600, 300, 200));
        }

        [Fact]
        public void BilevelSource_IsCopiedAsIs_AndImageCorrectOnlyRemovesSpecks()
        {
            string source = MakeTiff(600, 300, 300, 1, dot: true);
            string copied = Path.Combine(folder, "copied.tif"), repaired = Path.Combine(folder, "repaired.tif");
            var lib = new X9qLib();
            Assert.Equal(X9Result.Success, lib.TIFFCorrect(source, copied, 1));
            Assert.Equal(X9Result.Success, lib.TIFFImageCorrect(source, repaired, 1));

            Output input = Read(source), copy = ReadG4(copied, 600, 300, 300), repair = ReadG4(repaired, 600, 300, 300);
            // TIFFCorrect copies a bilevel source pixel for pixel, so the dot at (300, 200)
            // remains black.
            Assert.Equal(input.Black, copy.Black);
            Assert.True(copy.IsBlack(300, 200));
            // TIFFImageCorrect removes the 2-by-2 dot while keeping the line.
            Assert.False(repair.IsBlack(300, 200));
            // No thresholding: the line stays solid, not just its edges.
            Assert.True(repair.IsBlack(300, 101) && repair.IsBlack(300, 102));
        }

        [Fact]
        public void ImageCorrect_At240_KeepsResolutionAndRemovesTheDot()
        {
            string dest = Path.Combine(folder, "out.tif");
            // At 240 dpi the image keeps its resolution and 480-by-240 size; lineTop is 80, so the
            // dot sits at (240, 160).
            Assert.Equal(X9Result.Success, new X9qLib().TIFFImageCorrect(MakeTiff(480, 240, 240, 8, dot: true), dest, 1));
            Output o = ReadG4(dest, 480, 240, 240);
            AssertLineOnWhite(o);
            Assert.False(o.IsBlack(240, 160));
        }

        [Fact]
        public void MissingSource_FailsAndWritesNothing()
        {
            string dest = Path.Combine(folder, "out.tif");
            // A missing source makes the call fail without creating the destination.
            Assert.NotEqual(X9Result.Success, new X9qLib().TIFFCorrect(Path.Combine(folder, "none.tif"), dest, 1));
            Assert.False(File.Exists(dest));
        }
    }
}
