/*
 * Loads one page of an image from a file path or a memory buffer through the shared oAmpLib
 * instance and writes a processed copy into an image the caller created. nConvertRepairFile wraps
 * that loader to create the destination, load and process one page, and save it with "G4"
 * compression. The public TIFFCorrect and TIFFImageCorrect services choose mode 1 or 2 and turn
 * the integer status into an X9Result. In modes 2 and 3, a multi-level image is rescaled to 200
 * dpi unless it is already 200 or 240, then thresholded, and background removal runs before the
 * copy.
 */
using System;

namespace MelsaRia.X9Lib
{
    public partial class X9qLib : X9Lib, IX9qLib
    {

        /****** BEGIN X9qLib HELPER FUNCTIONS ******/
        private int nLoadConvertRepairImage(nint pwDest, string inputfront, nint pbyBuffer, int nBufferSize, int nImageIndex, int nConvertRepair)
        {
            // The four handles start as IntPtr.Zero so the cleanup after the loop frees only the
            // ones that were created and not already released.
            nint wImg = IntPtr.Zero;
            nint wTemp = IntPtr.Zero;
            nint wGray = IntPtr.Zero;
            nint wTemp2 = IntPtr.Zero;

            int iRet;
            int iBpp = 0, iWidth = 0, iResX = 0, iResY = 0, iHeight = 0, iHpsCount = 0, iPupCount = 0;
            int replaceBG = 0, frPerc = 0;
            int iBc = 0;
            int inSize;
            int arraySize = 0, arrayType = 0;

            // If creating the first work image fails, the check at the loop's start skips all work
            // and this status is returned unchanged.
            iRet = oAmpLib.ampCreateGrayWorkImage(ref wImg, ref arraySize, ref arrayType);
            // The do/while(false) block runs once; each break jumps straight to the shared cleanup
            // below and returns the current iRet.
            do
            {
                if (inputfront != null)
                {
                    // A null path counts as length 0, so loading goes to the buffer overload
                    // below.
                    inSize = inputfront.Length;
                    if (pbyBuffer == IntPtr.Zero && inSize == 0)
                    {
                        // An empty path with no buffer has nothing to load, so the method returns
                        // status 23.
                        iRet = 23;
                        break;
                    }
                }
                else
                {
                    inSize = 0;
                }


                if (iRet == 0)
                {
                    try
                    {
                        string flags = "G=1";
                        string flagsNotUsed = null;
                        if (inSize > 0)
                        {
                            // For file loads, index 0 is read as page 1. The buffer load below
                            // passes nImageIndex through unchanged.
                            if (nImageIndex == 0)
                            {
                                int iPageNum = 1;
                                iRet = oAmpLib.ampLoadImage(ref wImg, ref inputfront, ref flags, ref flagsNotUsed, ref iPageNum);
                            }
                            else
                            {
                                int iPageNum = nImageIndex;
                                iRet = oAmpLib.ampLoadImage(ref wImg, ref inputfront, ref flags, ref flagsNotUsed, ref iPageNum);
                            }
                        }
                        else
                        {
                            iRet = oAmpLib.ampLoadImageBuffer(ref wImg, flags, flagsNotUsed, nImageIndex, ref pbyBuffer, nBufferSize);
                        }
                    }
                    catch (Exception)
                    {
                        // If the load throws, the work image is released and the method returns 87
                        // instead of letting the exception escape.
                        oAmpLib.ampFreeImage(ref wImg);
                        wImg = IntPtr.Zero;
                        iRet = 87;
                        break;
                    }

                    if (iRet != 0)
                    {
                        oAmpLib.ampFreeImage(ref wImg);
                        wImg = IntPtr.Zero;
                    }
                    else
                    {
                        // The metrics call fills iPupCount, which selects the branches below, and
                        // iResX/iResY, which the resolution branch then reads again.
                        iRet = oAmpLib.ampGetGrayImageMetrics(ref wImg, ref iBpp, ref iWidth, ref iResX, ref iResY, ref iHeight, ref iHpsCount, ref iPupCount);

                        // Every mode other than 2 or 3 takes this path, including mode 1 from
                        // TIFFCorrect: no resampling and no background removal.
                        if (nConvertRepair > 3 || nConvertRepair < 2)
                        {
                            // With iPupCount equal to 1, the loaded image is copied to the
                            // caller's destination without thresholding.
                            if (iPupCount == 1)
                            {
                                // The result goes into the image that pwDest refers to. The caller
                                // owns that image and frees it, so it is not released here.
                                iRet = oAmpLib.ampCopyImage(ref wImg, ref pwDest);
                            }
                            else
                            {
                                arraySize = 0;
                                arrayType = 0;
                                iRet = oAmpLib.ampCreateWorkImage(ref wTemp, ref arraySize, ref arrayType);
                                if (iRet == 0)
                                {
                                    // Other iPupCount values are thresholded into wTemp first, and
                                    // that result is what the caller receives.
                                    iRet = oAmpLib.ampDynamicThreshold(wImg, wTemp, 0.1, 0, 0, 0);
                                    if (iRet == 0)
                                    {
                                        iRet = oAmpLib.ampCopyImage(ref wTemp, ref pwDest);
                                    }
                                }
                            }
                        }
                        else if (nConvertRepair == 2 || nConvertRepair == 3)
                        {
                            // The rescale and threshold steps run only when iPupCount exceeds 1.
                            // Otherwise the loaded wImg goes straight to background removal below.
                            if (iPupCount > 1)
                            {
                                arraySize = 0;
                                arrayType = 0;
                                iRet = oAmpLib.ampCreateGrayWorkImage(ref wGray, ref arraySize, ref arrayType);
                                if (iRet != 0)
                                {
                                    break;
                                }

                                // The loaded image is copied into wGray. The 200/240 path
                                // thresholds from wGray, and the other path scales from it.
                                iRet = oAmpLib.ampCopyImage(ref wImg, ref wGray);
                                if (iRet != 0)
                                {
                                    break;
                                }

                                iRet = oAmpLib.ampGetImageResolution(ref wImg, ref iResX, ref iResY);
                                // Images at 200 or 240 dpi skip scaling. Any other horizontal
                                // resolution triggers rescaling to 200 dpi.
                                if (iResX != 200 && iResX != 240)
                                {
                                    int iExWidth = 0;
                                    int iExHeight = 0;
                                    int iExBpp = 0;
                                    int iExResX = 0;
                                    int arrayAddress = 0;
                                    arraySize = 0;
                                    arrayType = 0;

                                    iRet = oAmpLib.ampCreateGrayWorkImage(ref wTemp2, ref arraySize, ref arrayType);
                                    if (iRet != 0)
                                    {
                                        break;
                                    }
                                    int iExResY = 0;
                                    int arraySize1 = 0;
                                    int arrayType1 = 0;
                                    iRet = oAmpLib.ampGetImageMetricsEx(wImg, ref iExWidth, ref iExHeight, ref iExBpp, ref iExResX,
                                        ref iExResY, ref arraySize1, ref arrayType1, ref arrayAddress);
                                    // Images narrower or shorter than 32 pixels stop processing
                                    // here, and nothing is written to the destination.
                                    if (iExWidth < 32 || iExHeight < 32)
                                    {
                                        break;
                                    }
                                    // A missing or non-positive resolution is treated as 200,
                                    // which avoids dividing by zero and leaves that dimension
                                    // unscaled.
                                    if (iResX <= 0)
                                    {
                                        iResX = 200;
                                    }
                                    if (iResY <= 0)
                                    {
                                        iResY = 200;
                                    }
                                    // Each side is scaled by 200/resolution with integer division.
                                    // For example, 2400×1200 at 300 dpi gives 2400*200/300 = 1600
                                    // and 1200*200/300 = 800.
                                    int newWidth = iExWidth * 200 / iResX;
                                    int newHeight = iExHeight * 200 / iResY;
                                    int arraySizeOld = 0;
                                    iRet = oAmpLib.ampScaleImage(ref wGray, ref wTemp2, ref arraySizeOld, ref iExWidth, ref newWidth, ref iExHeight, ref newHeight);
                                    if (iRet != 0)
                                    {
                                        // Handles released on a failure path are zeroed so the
                                        // final cleanup does not free them a second time.
                                        oAmpLib.ampFreeImage(ref wTemp2);
                                        wTemp2 = IntPtr.Zero;
                                        break;
                                    }
                                    arraySize = 0;
                                    arrayType = 0;
                                    iRet = oAmpLib.ampCreateWorkImage(ref wTemp, ref arraySize, ref arrayType);
                                    if (iRet != 0)
                                    {
                                        break;
                                    }
                                    iRet = oAmpLib.ampDynamicThreshold(wTemp2, wTemp, 0.1, 0, 0, 0);
                                    if (iRet != 0)
                                    {
                                        break;
                                    }

                                    // wImg is replaced by a new work image holding the thresholded
                                    // result, because background removal below reads from wImg.
                                    iRet = oAmpLib.ampFreeImage(ref wImg);
                                    if (iRet == 0)
                                    {
                                        arraySize = 0;
                                        arrayType = 0;
                                        iRet = oAmpLib.ampCreateWorkImage(ref wImg, ref arraySize, ref arrayType);
                                        if (iRet != 0)
                                        {
                                            break;
                                        }
                                        iRet = oAmpLib.ampCopyImage(ref wTemp, ref wImg);
                                        if (iRet != 0)
                                        {
                                            oAmpLib.ampFreeImage(ref wTemp2);
                                            wTemp2 = IntPtr.Zero;
                                            break;
                                        }
                                    }
                                    // The scaled and thresholded temporaries are no longer needed
                                    // once their content is in wImg. Zeroing them lets wTemp be
                                    // reused at the next step.
                                    oAmpLib.ampFreeImage(ref wTemp2);
                                    wTemp2 = IntPtr.Zero;
                                    oAmpLib.ampFreeImage(ref wTemp);
                                    wTemp = IntPtr.Zero;
                                } // end if resolution != 200 or 240
                                else
                                {
                                    // image is 200 or 240, just create workImage and result image
                                    arraySize = 0;
                                    arrayType = 0;
                                    iRet = oAmpLib.ampCreateWorkImage(ref wTemp, ref arraySize, ref arrayType);
                                    if (iRet != 0)
                                    {
                                        break;
                                    }
                                    // At 200 or 240 dpi the unscaled gray copy is thresholded
                                    // directly.
                                    iRet = oAmpLib.ampDynamicThreshold(wGray, wTemp, 0.1, 0, 0, 0);
                                    if (iRet != 0)
                                    {
                                        oAmpLib.ampFreeImage(ref wTemp);
                                        wTemp = IntPtr.Zero;
                                        oAmpLib.ampFreeImage(ref wImg);
                                        wImg = IntPtr.Zero;
                                        break;
                                    }
                                    // As in the rescale branch, wImg is rebuilt to hold the
                                    // thresholded image so the next step works on it.
                                    iRet = oAmpLib.ampFreeImage(ref wImg);
                                    if (iRet == 0)
                                    {
                                        arraySize = 0;
                                        arrayType = 0;
                                        iRet = oAmpLib.ampCreateWorkImage(ref wImg, ref arraySize, ref arrayType);
                                        if (iRet != 0)
                                        {
                                            break;
                                        }
                                        iRet = oAmpLib.ampCopyImage(ref wTemp, ref wImg);
                                        if (iRet != 0)
                                        {
                                            break;
                                        }
                                    }
                                    // wGray is also released here, since this branch has finished
                                    // using it.
                                    oAmpLib.ampFreeImage(ref wTemp);
                                    wTemp = IntPtr.Zero;
                                    oAmpLib.ampFreeImage(ref wGray);
                                    wGray = IntPtr.Zero;
                                }
                            } // end if iPupCount > 1
                            if (nConvertRepair == 2 || nConvertRepair == 3)
                            {
                                arraySize = 0;
                                arrayType = 0;
                                // wTemp receives the result of background removal. Earlier
                                // branches either left it unset or freed and zeroed it, so this
                                // creates a fresh image.
                                iRet = oAmpLib.ampCreateWorkImage(ref wTemp, ref arraySize, ref arrayType);
                                if (iRet == 0)
                                {
                                    // frPerc starts at 0 and is not set before this point, so 6 is
                                    // always the value used.
                                    if (frPerc <= 0 || frPerc >= 10)
                                    {
                                        frPerc = 6;
                                    }

                                    // ampDeBackEx writes its output into wTemp and reports through
                                    // replaceBG. Both outcomes below copy wTemp to the
                                    // destination; only the local counter differs.
                                    iRet = oAmpLib.ampDeBackEx(wImg, wTemp, frPerc, 202, ref replaceBG);
                                    if (iRet == 0 && replaceBG != 0)
                                    {
                                        iRet = oAmpLib.ampCopyImage(ref wTemp, ref pwDest);
                                        iBc++;
                                    }
                                    else if (iRet == 0)
                                    {
                                        iRet = oAmpLib.ampCopyImage(ref wTemp, ref pwDest);
                                    }
                                }
                            } // end if nConvertRepair == 2 or 3
                        } // end if nConvertRepair == 2 or 3
                    }
                }
            } while (false);

            // Final cleanup releases every intermediate handle that is still set. It never touches
            // pwDest, which belongs to the caller.
            if (wImg != IntPtr.Zero)
            {
                oAmpLib.ampFreeImage(ref wImg);
            }
            if (wTemp != IntPtr.Zero)
            {
                oAmpLib.ampFreeImage(ref wTemp);
            }
            if (wGray != IntPtr.Zero)
            {
                oAmpLib.ampFreeImage(ref wGray);
            }
            if (wTemp2 != IntPtr.Zero)
            {
                oAmpLib.ampFreeImage(ref wTemp2);
            }
            return iRet;
        }

        /// <summary>
        /// Processes one page of a source file and saves the result to szDest. It returns the first
        /// non-zero AmpLib status, or 0 on success.
        /// </summary>
        private int nConvertRepairFile(string szSource, string szDest, int nPage, int nConvertRepair)
        {
            int iRes;
            nint wImg = IntPtr.Zero;
            int nPageNum = nPage;
            // Page 0 is read as page 1 here before the page number reaches the loader.
            if (nPage == 0)
            {
                nPageNum = 1;
            }

            int size = 0;
            int arrayType = 0;
            // This work image is the destination the loader copies its result into. It must exist
            // before nLoadConvertRepairImage runs.
            iRes = oAmpLib.ampCreateWorkImage(ref wImg, ref size, ref arrayType);
            if (iRes == 0)
            {
                // The source is always a path here, so the buffer arguments are zero and the
                // loader takes the file route.
                iRes = nLoadConvertRepairImage(wImg, szSource, IntPtr.Zero, 0, nPageNum, nConvertRepair);
                if (iRes == 0)
                {
                    string imageOut = "TB";
                    string compression = "G4";
                    int numPages = 0;
                    // Saving happens only after a successful load and process, so a failed load
                    // leaves szDest untouched.
                    iRes = oAmpLib.ampSaveImage(ref wImg, ref szDest, ref imageOut, ref compression, ref numPages);
                }
            }
            // The destination image is freed whether or not the load or save succeeded.
            if (wImg != IntPtr.Zero)
            {
                oAmpLib.ampFreeImage(ref wImg);
            }
            return iRes;
        }


        /****** END X9qLib HELPER FUNCTIONS ******/


        /****** BEGIN X9Lib SERVICES ******/
        public X9Result TIFFCorrect(string SourceFile, string DestFile, int nPage)
        {
            // Starts as Success. Either the cast status or HandleException overwrites it through
            // the ref argument.
            X9Result x9r = X9Result.Success;

            try
            {
                // Mode 1 loads the page, copies it or thresholds it, and saves it, with no
                // rescaling or background removal. The integer status is cast directly to
                // X9Result.
                x9r = (X9Result)nConvertRepairFile(SourceFile, DestFile, nPage, 1);
            }
            catch (Exception ex)
            {
                // Exceptions raised outside the loader's own try/catch, such as from creating or
                // saving the image, are turned into a result code here instead of being rethrown.
                HandleException(ex, ref x9r);
            }

            return x9r;
        }

        public X9Result TIFFImageCorrect(string SourceFile, string DestFile, int nPage)
        {
            X9Result x9r = X9Result.Success;

            try
            {
                // Mode 2 adds resampling to 200 dpi for multi-level images at other resolutions,
                // plus background removal, before the save.
                x9r = (X9Result)nConvertRepairFile(SourceFile, DestFile, nPage, 2);
            }
            catch (Exception ex)
            {
                // As in TIFFCorrect, HandleException sets the returned result for any exception
                // thrown during conversion.
                HandleException(ex, ref x9r);
            }

            return x9r;
        }
        /****** END X9Lib SERVICES ******/
    }
}
