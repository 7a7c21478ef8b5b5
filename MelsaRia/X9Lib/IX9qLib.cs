/*
 * Extends the library's COM interface with the quality-assessment limits, the extended
 * exchange-ready test and two TIFF repair calls; the methods return X9Result. Because the
 * interface is dual, COM clients can bind late through IDispatch by name or early through the
 * vtable.
 */
using System;
using System.Runtime.InteropServices;

namespace MelsaRia.X9Lib
{
    /// <summary>
    /// The qualifier's methods and properties: the X9 library plus the image quality settings,
    /// the extended exchange-ready test and the TIFF repairs.
    /// </summary>
    [ComVisible(true)]
    [InterfaceType(ComInterfaceType.InterfaceIsDual)]
    public interface IX9qLib : IX9Lib
    {
        /// <summary>
        /// Early-bound COM clients reach members by their slot in vtable order, so inserting or
        /// reordering members shifts every later slot; new members belong at the end.
        /// </summary>
        X9Result SetQACompressionSizeParams(int nFrontCompressedMinSize, int nFrontCompressedMaxSize, int nBackCompressedMinSize, int nBackCompressedMaxSize);
        X9Result SetQAConfidenceParams(double dblConfMinAuxOnUs, double dblConfMinRoute, double dblConfMinOnUs, double dblConfMinAmount);
        X9Result SetQADarknessParams(double dblDarkMinFront, double dblDarkMaxFront, double dblDarkMinBack, double dblDarkMaxBack);
        X9Result SetQADimensionParams(double dblMinWidth, double dblMinHeight, double dblMaxWidth, double dblMaxHeight, double dblMaxHeightDelta, double dblMaxWidthDelta);
        X9Result SetQAPCDimensionParams(double dblMinWidth, double dblMinHeight, double dblMaxWidth, double dblMaxHeight);
        /// <summary>
        /// Front limits come first, then back limits, each side in upper-left, lower-left,
        /// upper-right, lower-right order.
        /// </summary>
        X9Result SetQACornerParams(double dblUpperLeftFront, double dblLowerLeftFront, double dblUpperRightFront, double dblLowerRightFront,
            double dblUpperLeftBack, double dblLowerLeftBack, double dblUpperRightBack, double dblLowerRightBack);
        X9Result SetQASkewParams(double dblFrontSkew, double dblBackSkew);
        X9Result SetQASpotParams(int nFrontSpotSizeWidth, int nFrontSpotSizeHeight, int nFrontSpotsPerInch, int nBackSpotSizeWidth, int nBackSpotSizeHeight, int nBackSpotsPerInch);
        X9Result SetQATypeParams(int nByteOrder, int nEncoding);
        int MinMicrConfidence { get; set; }
        bool DepositSlipAsPCSize { get; set; }
        bool EnableTestAllItems { get; set; }
        bool EnableTestMicrUpsideDown { get; set; }
        bool EnableIRDMicrMatch { get; set; }
        int NotOriginallyPaperThreshold { get; set; }
        int ConvertOptions { get; set; }
        /// <summary>
        /// Besides the X9Result, hands back a count, a text and a length through out parameters,
        /// which COM clients see as by-reference arguments.
        /// </summary>
        X9Result TestExchangeReadyEx(String fileName, int nStyle, int nUsageMask, int nQAUsageMask, out int pnPickCount, out String textResult, out int lengthResult);
        X9Result TIFFCorrect(String SourceFile, String DestFile, int nPage);
        X9Result TIFFImageCorrect(String SourceFile, String DestFile, int nPage);
    }
}
