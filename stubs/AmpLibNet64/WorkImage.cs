// Stand-in for the image library AmpLibNet64.dll: the work image behind each handle, with page
// loading (TIFF of any compression through BitMiracle.LibTiff.NET, JPEG through
// BitMiracle.LibJpeg.NET) and TIFF saving (Group 4 or uncompressed, through LibTiff.NET).
using System;
using System.IO;
using BitMiracle.LibJpeg.Classic;
using BitMiracle.LibTiff.Classic;

namespace AmpLibNetClasses
{
    /// <summary>
    /// One image held by the library. Pixels are one byte each, 0 black to 255 white, row after
    /// row; a bilevel image (Bpp 1) holds only 0 and 255. Resolution is in dots per inch, 0 when
    /// the file gave none.
    /// </summary>
    internal sealed class WorkImage
    {
        public int MaxWidth, MaxHeight;
        public int Width, Height, Bpp, XRes, YRes;
        public byte[] Pixels = new byte[0];

        static WorkImage()
        {
            Tiff.SetErrorHandler(new QuietHandler());
        }

        public WorkImage(int nBpp, int nMaxWidth, int nMaxHeight)
        {
            Bpp = nBpp;
            MaxWidth = nMaxWidth;
            MaxHeight = nMaxHeight;
        }

        /// <summary>
        /// Takes over a result. False when it exceeds the maximum size the image was created with
        /// (0 means no limit); the image then stays as it was.
        /// </summary>
        public bool Assign(int nWidth, int nHeight, int nBpp, int nXRes, int nYRes, byte[] pixels)
        {
            if ((MaxWidth > 0 && nWidth > MaxWidth) || (MaxHeight > 0 && nHeight > MaxHeight))
            {
                return false;
            }
            Width = nWidth;
            Height = nHeight;
            Bpp = nBpp;
            XRes = nXRes;
            YRes = nYRes;
            Pixels = pixels;
            return true;
        }

        /// <summary>Bytes in one row of the packed image (8 pixels a byte when bilevel).</summary>
        public int Pitch
        {
            get { return (Width * Bpp + 7) / 8; }
        }

        /// <summary>
        /// Decodes page nPage (1-based) of a TIFF or JPEG held in data into this image. Returns
        /// one of the AmpLibAPI result codes.
        /// </summary>
        public int Load(byte[] data, int nPage)
        {
            try
            {
                if (data.Length > 3 && ((data[0] == 'I' && data[1] == 'I' && data[2] == 42 && data[3] == 0) ||
                                        (data[0] == 'M' && data[1] == 'M' && data[2] == 0 && data[3] == 42)))
                {
                    return LoadTiff(data, nPage);
                }
                if (data.Length > 2 && data[0] == 0xFF && data[1] == 0xD8)
                {
                    return nPage == 1 ? LoadJpeg(data) : AmpLibAPI.ErrPage;
                }
            }
            catch (Exception)
            {
                // The codecs report damaged data by throwing.
            }
            return AmpLibAPI.ErrFormat;
        }

        int LoadTiff(byte[] data, int nPage)
        {
            using (Tiff tif = Tiff.ClientOpen("image", "r", new MemoryStream(data), new TiffStream()))
            {
                if (tif == null)
                {
                    return AmpLibAPI.ErrFormat;
                }
                if (nPage > tif.NumberOfDirectories() || !tif.SetDirectory((short)(nPage - 1)))
                {
                    return AmpLibAPI.ErrPage;
                }
                int nWidth = tif.GetField(TiffTag.IMAGEWIDTH)[0].ToInt();
                int nHeight = tif.GetField(TiffTag.IMAGELENGTH)[0].ToInt();
                bool bBilevel = tif.GetFieldDefaulted(TiffTag.BITSPERSAMPLE)[0].ToInt() == 1 &&
                                tif.GetFieldDefaulted(TiffTag.SAMPLESPERPIXEL)[0].ToInt() == 1;
                int[] raster = new int[nWidth * nHeight];
                if (!tif.ReadRGBAImageOriented(nWidth, nHeight, raster, Orientation.TOPLEFT))
                {
                    return AmpLibAPI.ErrFormat;
                }
                byte[] pixels = new byte[raster.Length];
                for (int i = 0; i < raster.Length; i++)
                {
                    int nGray = (Tiff.GetR(raster[i]) * 299 + Tiff.GetG(raster[i]) * 587 + Tiff.GetB(raster[i]) * 114) / 1000;
                    pixels[i] = bBilevel ? (byte)(nGray < 128 ? 0 : 255) : (byte)nGray;
                }
                // Resolution is per inch unless the file says centimetres.
                double dblUnit = tif.GetFieldDefaulted(TiffTag.RESOLUTIONUNIT)[0].ToInt() == (int)ResUnit.CENTIMETER ? 2.54 : 1.0;
                FieldValue[] xres = tif.GetField(TiffTag.XRESOLUTION);
                FieldValue[] yres = tif.GetField(TiffTag.YRESOLUTION);
                int nXRes = xres == null ? 0 : (int)Math.Round(xres[0].ToFloat() * dblUnit);
                int nYRes = yres == null ? nXRes : (int)Math.Round(yres[0].ToFloat() * dblUnit);
                return Assign(nWidth, nHeight, bBilevel ? 1 : 8, nXRes, nYRes, pixels) ? AmpLibAPI.Success : AmpLibAPI.ErrSize;
            }
        }

        int LoadJpeg(byte[] data)
        {
            var cinfo = new jpeg_decompress_struct(new jpeg_error_mgr());
            cinfo.jpeg_stdio_src(new MemoryStream(data));
            cinfo.jpeg_read_header(true);
            cinfo.Out_color_space = J_COLOR_SPACE.JCS_GRAYSCALE;
            cinfo.jpeg_start_decompress();
            int nWidth = cinfo.Output_width;
            int nHeight = cinfo.Output_height;
            byte[] pixels = new byte[nWidth * nHeight];
            byte[][] row = jpeg_common_struct.AllocJpegSamples(nWidth, 1);
            while (cinfo.Output_scanline < nHeight)
            {
                int nY = cinfo.Output_scanline;
                cinfo.jpeg_read_scanlines(row, 1);
                Buffer.BlockCopy(row[0], 0, pixels, nY * nWidth, nWidth);
            }
            cinfo.jpeg_finish_decompress();
            double dblUnit = cinfo.Density_unit == DensityUnit.DotsInch ? 1.0 : cinfo.Density_unit == DensityUnit.DotsCm ? 2.54 : 0.0;
            return Assign(nWidth, nHeight, 8, (int)Math.Round(cinfo.X_density * dblUnit), (int)Math.Round(cinfo.Y_density * dblUnit), pixels)
                ? AmpLibAPI.Success : AmpLibAPI.ErrSize;
        }

        /// <summary>
        /// Writes the image as a one-strip TIFF: bilevel with CCITT Group 4 when szCtype is "G4"
        /// (a gray image cannot be), otherwise uncompressed.
        /// </summary>
        public int SaveTiff(string szFileName, string szCtype)
        {
            bool bG4 = string.Equals(szCtype, "G4", StringComparison.OrdinalIgnoreCase);
            if (Width == 0 || Height == 0 || (bG4 && Bpp != 1))
            {
                return AmpLibAPI.ErrParam;
            }
            using (Tiff tif = Tiff.Open(szFileName, "w"))
            {
                if (tif == null)
                {
                    return AmpLibAPI.ErrWrite;
                }
                tif.SetField(TiffTag.SUBFILETYPE, 0);
                tif.SetField(TiffTag.IMAGEWIDTH, Width);
                tif.SetField(TiffTag.IMAGELENGTH, Height);
                tif.SetField(TiffTag.BITSPERSAMPLE, Bpp);
                tif.SetField(TiffTag.SAMPLESPERPIXEL, 1);
                tif.SetField(TiffTag.COMPRESSION, bG4 ? Compression.CCITTFAX4 : Compression.NONE);
                tif.SetField(TiffTag.PHOTOMETRIC, Bpp == 1 ? Photometric.MINISWHITE : Photometric.MINISBLACK);
                tif.SetField(TiffTag.FILLORDER, FillOrder.MSB2LSB);
                tif.SetField(TiffTag.ORIENTATION, Orientation.TOPLEFT);
                tif.SetField(TiffTag.ROWSPERSTRIP, Height);
                if (bG4)
                {
                    tif.SetField(TiffTag.GROUP4OPTIONS, 0);
                }
                if (XRes > 0 && YRes > 0)
                {
                    tif.SetField(TiffTag.XRESOLUTION, (float)XRes);
                    tif.SetField(TiffTag.YRESOLUTION, (float)YRes);
                    tif.SetField(TiffTag.RESOLUTIONUNIT, ResUnit.INCH);
                }
                byte[] line = new byte[Pitch];
                for (int y = 0; y < Height; y++)
                {
                    for (int x = 0; x < Width; x++)
                    {
                        byte nPixel = Pixels[y * Width + x];
                        if (Bpp == 8)
                        {
                            line[x] = nPixel;
                        }
                        else if (x % 8 == 0)
                        {
                            // White is zero: a set bit is a black pixel.
                            line[x / 8] = (byte)(nPixel == 0 ? 0x80 : 0);
                        }
                        else if (nPixel == 0)
                        {
                            line[x / 8] |= (byte)(0x80 >> (x % 8));
                        }
                    }
                    if (!tif.WriteScanline(line, y))
                    {
                        return AmpLibAPI.ErrWrite;
                    }
                }
                return tif.WriteDirectory() ? AmpLibAPI.Success : AmpLibAPI.ErrWrite;
            }
        }

        /// <summary>Keeps LibTiff.NET from printing warnings about private tags and the like.</summary>
        sealed class QuietHandler : TiffErrorHandler
        {
            public override void WarningHandler(Tiff tif, string method, string format, params object[] args)
            {
            }

            public override void ErrorHandler(Tiff tif, string method, string format, params object[] args)
            {
            }
        }
    }
}
