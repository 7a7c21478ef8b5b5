// Stand-in for the image library AmpLibNet64.dll: the entry points that
// MelsaRia.AmpLib.AmpLibAnyCpu finds by reflection on AmpLibNetClasses.AmpLibAPI and invokes on an
// AmpLibNetClasses.AmpLibNet instance. Each returns 0 on success or a nonzero error code; images
// are handed out as handles to work images (WorkImage.cs).
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;

namespace AmpLibNetClasses
{
    /// <summary>The object the binding creates; it carries the work images of its caller.</summary>
    public class AmpLibNet : AmpLibAPI
    {
    }

    public class AmpLibAPI
    {
        internal const int Success = 0;
        internal const int ErrHandle = 2;   // not a handle of this library
        internal const int ErrOpen = 3;     // file missing or unreadable
        internal const int ErrFormat = 4;   // neither TIFF nor JPEG, or damaged
        internal const int ErrPage = 5;     // no such page
        internal const int ErrParam = 6;    // empty image or unusable argument
        internal const int ErrWrite = 7;    // output file not written
        internal const int ErrSize = 8;     // larger than the work image allows

        readonly Dictionary<IntPtr, WorkImage> images = new Dictionary<IntPtr, WorkImage>();
        long nLastHandle;

        IntPtr Add(WorkImage img)
        {
            lock (images)
            {
                IntPtr h = new IntPtr(++nLastHandle);
                images[h] = img;
                return h;
            }
        }

        WorkImage Get(IntPtr h)
        {
            lock (images)
            {
                WorkImage img;
                return images.TryGetValue(h, out img) ? img : null;
            }
        }

        /// <summary>New empty bilevel work image; MaxWidth/MaxHeight limit its size, 0 = none.</summary>
        public Int32 ampCreateWorkImage(ref IntPtr pWorkImage, ref Int32 MaxWidth, ref Int32 MaxHeight)
        {
            pWorkImage = Add(new WorkImage(1, MaxWidth, MaxHeight));
            return Success;
        }

        /// <summary>New empty 8-bit gray work image; MaxWidth/MaxHeight limit its size, 0 = none.</summary>
        public Int32 ampCreateGrayWorkImage(ref IntPtr pWorkImage, ref Int32 MaxWidth, ref Int32 MaxHeight)
        {
            pWorkImage = Add(new WorkImage(8, MaxWidth, MaxHeight));
            return Success;
        }

        /// <summary>
        /// Loads page imgnum (1-based; 0 also means the first) of a TIFF or JPEG file. The type
        /// comes from the file's contents whatever szCtype says. A bilevel page stays bilevel;
        /// any other is reduced to 8-bit gray, so szOpts ("G=1", gray) needs no reading.
        /// </summary>
        public Int32 ampLoadImage(ref IntPtr pWorkImage, ref String FileName, ref String szOpts, ref String szCtype, ref Int32 imgnum)
        {
            WorkImage img = Get(pWorkImage);
            if (img == null)
            {
                return ErrHandle;
            }
            byte[] data;
            try
            {
                data = File.ReadAllBytes(FileName);
            }
            catch (Exception)
            {
                return ErrOpen;
            }
            return img.Load(data, Math.Max(1, imgnum));
        }

        /// <summary>As ampLoadImage, from nBufferSize bytes of a file's contents at pbyBuffer.</summary>
        public Int32 ampLoadImageBuffer(ref IntPtr pWorkImage, String szOpts, String szCtype, Int32 nIndex, ref IntPtr pbyBuffer, Int32 nBufferSize)
        {
            WorkImage img = Get(pWorkImage);
            if (img == null)
            {
                return ErrHandle;
            }
            if (pbyBuffer == IntPtr.Zero || nBufferSize <= 0)
            {
                return ErrParam;
            }
            byte[] data = new byte[nBufferSize];
            Marshal.Copy(pbyBuffer, data, 0, nBufferSize);
            return img.Load(data, Math.Max(1, nIndex));
        }

        /// <summary>
        /// Width, height, resolution (dpi), bytes a packed row, height again and bits per pixel
        /// (1 bilevel, 8 gray).
        /// </summary>
        public Int32 ampGetGrayImageMetrics(ref IntPtr pWorkImage, ref Int32 dx, ref Int32 dy, ref Int32 ix, ref Int32 iy, ref Int32 pitch, ref Int32 height, ref Int32 bpp)
        {
            WorkImage img = Get(pWorkImage);
            if (img == null)
            {
                return ErrHandle;
            }
            dx = img.Width;
            dy = img.Height;
            ix = img.XRes;
            iy = img.YRes;
            pitch = img.Pitch;
            height = img.Height;
            bpp = img.Bpp;
            return Success;
        }

        /// <summary>
        /// As ampGetGrayImageMetrics, but the last two are the size in hundredths of an inch (0
        /// when the resolution is unknown).
        /// </summary>
        public Int32 ampGetImageMetricsEx(IntPtr pWorkImage, ref Int32 dx, ref Int32 dy, ref Int32 ix, ref Int32 iy, ref Int32 pitch, ref Int32 height, ref Int32 gdx, ref Int32 gdy)
        {
            Int32 bpp = 0;
            Int32 Result = ampGetGrayImageMetrics(ref pWorkImage, ref dx, ref dy, ref ix, ref iy, ref pitch, ref height, ref bpp);
            if (Result == Success)
            {
                gdx = ix > 0 ? dx * 100 / ix : 0;
                gdy = iy > 0 ? dy * 100 / iy : 0;
            }
            return Result;
        }

        public Int32 ampGetImageResolution(ref IntPtr pWorkImage, ref Int32 Xres, ref Int32 Yres)
        {
            WorkImage img = Get(pWorkImage);
            if (img == null)
            {
                return ErrHandle;
            }
            Xres = img.XRes;
            Yres = img.YRes;
            return Success;
        }

        /// <summary>
        /// Scales pWorkImage by x_out/x_in across and y_out/y_in down into pDestImage, each new
        /// pixel the mean of the source pixels it covers; the resolution scales with it. With a
        /// threshold above 0 the result is bilevel (darker than threshold is black), else gray.
        /// </summary>
        public Int32 ampScaleImage(ref IntPtr pWorkImage, ref IntPtr pDestImage, ref Int32 threshold, ref Int32 x_in, ref Int32 x_out, ref Int32 y_in, ref Int32 y_out)
        {
            WorkImage src = Get(pWorkImage);
            WorkImage dest = Get(pDestImage);
            if (src == null || dest == null)
            {
                return ErrHandle;
            }
            if (src.Width == 0 || x_in <= 0 || y_in <= 0 || x_out <= 0 || y_out <= 0)
            {
                return ErrParam;
            }
            int nWidth = (int)((long)src.Width * x_out / x_in);
            int nHeight = (int)((long)src.Height * y_out / y_in);
            if (nWidth < 1 || nHeight < 1)
            {
                return ErrParam;
            }
            long[] sums = Integral(src);
            byte[] pixels = new byte[nWidth * nHeight];
            for (int y = 0; y < nHeight; y++)
            {
                int y0 = (int)((long)y * src.Height / nHeight);
                int y1 = Math.Max(y0 + 1, (int)((long)(y + 1) * src.Height / nHeight));
                for (int x = 0; x < nWidth; x++)
                {
                    int x0 = (int)((long)x * src.Width / nWidth);
                    int x1 = Math.Max(x0 + 1, (int)((long)(x + 1) * src.Width / nWidth));
                    int nMean = (int)(Sum(sums, src.Width, x0, y0, x1, y1) / ((x1 - x0) * (y1 - y0)));
                    pixels[y * nWidth + x] = threshold > 0 ? (byte)(nMean < threshold ? 0 : 255) : (byte)nMean;
                }
            }
            int nXRes = (int)Math.Round((double)src.XRes * x_out / x_in);
            int nYRes = (int)Math.Round((double)src.YRes * y_out / y_in);
            return dest.Assign(nWidth, nHeight, threshold > 0 ? 1 : 8, nXRes, nYRes, pixels) ? Success : ErrSize;
        }

        /// <summary>
        /// Bilevel pSrcImage into pDestImage by a local threshold: a pixel is black when it is
        /// darker by more than the fraction dblPCS than the mean of the square around it (about
        /// an eighth of an inch), or no lighter than nAbsBlackThresh. A bilevel source is copied.
        /// nHisto and nLowPass are accepted for the callers' sake; this stand-in has no use for
        /// them (they pass 0).
        /// </summary>
        public Int32 ampDynamicThreshold(IntPtr pSrcImage, IntPtr pDestImage, Double dblPCS, Int32 nAbsBlackThresh, Int32 nHisto, Int32 nLowPass)
        {
            WorkImage src = Get(pSrcImage);
            WorkImage dest = Get(pDestImage);
            if (src == null || dest == null)
            {
                return ErrHandle;
            }
            if (src.Width == 0)
            {
                return ErrParam;
            }
            int nW = src.Width, nH = src.Height;
            byte[] pixels = (byte[])src.Pixels.Clone();
            if (src.Bpp != 1)
            {
                int nRadius = Math.Max(4, (src.XRes > 0 ? src.XRes : 200) / 16);
                long[] sums = Integral(src);
                for (int y = 0; y < nH; y++)
                {
                    int y0 = Math.Max(0, y - nRadius), y1 = Math.Min(nH, y + nRadius + 1);
                    for (int x = 0; x < nW; x++)
                    {
                        int x0 = Math.Max(0, x - nRadius), x1 = Math.Min(nW, x + nRadius + 1);
                        int nPixel = src.Pixels[y * nW + x];
                        double dblLimit = Sum(sums, nW, x0, y0, x1, y1) * (1.0 - dblPCS) / ((x1 - x0) * (y1 - y0));
                        pixels[y * nW + x] = (byte)(nPixel <= nAbsBlackThresh || nPixel < dblLimit ? 0 : 255);
                    }
                }
            }
            return dest.Assign(nW, nH, 1, src.XRes, src.YRes, pixels) ? Success : ErrSize;
        }

        /// <summary>
        /// Background removal from pwSrc into pwTemp. Gray: every pixel at or above the gray
        /// level nParm turns white. Bilevel: every black speck (8-connected) of at most
        /// nRepairThreshold pixels turns white. anyRemoved tells how many pixels (gray) or specks
        /// (bilevel) were whitened.
        /// </summary>
        public Int32 ampDeBackEx(IntPtr pwSrc, IntPtr pwTemp, Int32 nRepairThreshold, Int32 nParm, ref Int32 anyRemoved)
        {
            WorkImage src = Get(pwSrc);
            WorkImage dest = Get(pwTemp);
            if (src == null || dest == null)
            {
                return ErrHandle;
            }
            if (src.Width == 0)
            {
                return ErrParam;
            }
            byte[] pixels = (byte[])src.Pixels.Clone();
            int nRemoved = 0;
            if (src.Bpp == 8)
            {
                for (int i = 0; i < pixels.Length; i++)
                {
                    if (pixels[i] >= nParm && pixels[i] != 255)
                    {
                        pixels[i] = 255;
                        nRemoved++;
                    }
                }
            }
            else
            {
                nRemoved = RemoveSpecks(pixels, src.Width, src.Height, nRepairThreshold);
            }
            if (!dest.Assign(src.Width, src.Height, src.Bpp, src.XRes, src.YRes, pixels))
            {
                return ErrSize;
            }
            anyRemoved = nRemoved;
            return Success;
        }

        /// <summary>pDestImage becomes a copy of pWorkImage: format, size, resolution, pixels.</summary>
        public Int32 ampCopyImage(ref IntPtr pWorkImage, ref IntPtr pDestImage)
        {
            WorkImage src = Get(pWorkImage);
            WorkImage dest = Get(pDestImage);
            if (src == null || dest == null)
            {
                return ErrHandle;
            }
            return dest.Assign(src.Width, src.Height, src.Bpp, src.XRes, src.YRes, (byte[])src.Pixels.Clone()) ? Success : ErrSize;
        }

        /// <summary>
        /// Saves the image as a TIFF file, Group 4 when szCtype is "G4" (the image must then be
        /// bilevel), else uncompressed. szOpts and KDY are not read: the output is always one
        /// TIFF page.
        /// </summary>
        public Int32 ampSaveImage(ref IntPtr pWorkImage, ref String szFileName, ref String szOpts, ref String szCtype, ref Int32 KDY)
        {
            WorkImage img = Get(pWorkImage);
            if (img == null)
            {
                return ErrHandle;
            }
            return img.SaveTiff(szFileName, szCtype);
        }

        public Int32 ampFreeImage(ref IntPtr pWdest)
        {
            lock (images)
            {
                if (!images.Remove(pWdest))
                {
                    return ErrHandle;
                }
            }
            pWdest = IntPtr.Zero;
            return Success;
        }

        /// <summary>Summed-area table: entry (x, y) holds the sum of all pixels above and left of it.</summary>
        static long[] Integral(WorkImage img)
        {
            int nStride = img.Width + 1;
            long[] sums = new long[nStride * (img.Height + 1)];
            for (int y = 0; y < img.Height; y++)
            {
                long nRow = 0;
                for (int x = 0; x < img.Width; x++)
                {
                    nRow += img.Pixels[y * img.Width + x];
                    sums[(y + 1) * nStride + x + 1] = sums[y * nStride + x + 1] + nRow;
                }
            }
            return sums;
        }

        /// <summary>Sum of the pixels in columns x0..x1-1 and rows y0..y1-1.</summary>
        static long Sum(long[] sums, int nWidth, int x0, int y0, int x1, int y1)
        {
            int nStride = nWidth + 1;
            return sums[y1 * nStride + x1] - sums[y0 * nStride + x1] - sums[y1 * nStride + x0] + sums[y0 * nStride + x0];
        }

        /// <summary>Whitens every 8-connected black group of at most nMax pixels; returns how many.</summary>
        static int RemoveSpecks(byte[] pixels, int nWidth, int nHeight, int nMax)
        {
            bool[] seen = new bool[pixels.Length];
            int[] members = new int[pixels.Length];
            int nSpecks = 0;
            for (int nStart = 0; nStart < pixels.Length; nStart++)
            {
                if (pixels[nStart] != 0 || seen[nStart])
                {
                    continue;
                }
                // Breadth first: members is both the queue and the list of the group.
                int nCount = 0, nNext = 0;
                members[nCount++] = nStart;
                seen[nStart] = true;
                while (nNext < nCount)
                {
                    int i = members[nNext++];
                    int x = i % nWidth, y = i / nWidth;
                    for (int ny = Math.Max(0, y - 1); ny <= Math.Min(nHeight - 1, y + 1); ny++)
                    {
                        for (int nx = Math.Max(0, x - 1); nx <= Math.Min(nWidth - 1, x + 1); nx++)
                        {
                            int j = ny * nWidth + nx;
                            if (pixels[j] == 0 && !seen[j])
                            {
                                seen[j] = true;
                                members[nCount++] = j;
                            }
                        }
                    }
                }
                if (nCount <= nMax)
                {
                    for (int k = 0; k < nCount; k++)
                    {
                        pixels[members[k]] = 255;
                    }
                    nSpecks++;
                }
            }
            return nSpecks;
        }
    }
}
