/*
 * Holds the image-quality limits for a quality test and hands them to the native
 * exchange-readiness check. The constructor calls x9qInit to load the defaults. The SetQA* methods
 * and the properties overwrite those values on the instance, and they persist across calls.
 * TestExchangeReadyEx calls Start and stores the two usage masks. Then nSetToughTIFFParameters
 * copies every stored limit into a freshly cleared X9ExchangeParameters, turning flags into 0 or 1
 * and confidences into ints. After optional logging, oNative.ax9ExchangeReadyEx runs with the
 * parameter structs, the pick count and result text are read back from them, and Finish closes
 * every path.
 */
using System;
using System.Text;
using MelsaRia.X9Lib.Native;

namespace MelsaRia.X9Lib
{
    public partial class X9qLib : X9Lib, IX9qLib
    {
        /****** BEGIN X9qLib INTERNAL ******/
        private void x9qInit()
        {
            // Default compressed-size windows are 414 to 130000 for the front and 414 to 100000
            // for the back. nSetToughTIFFParameters passes them unchanged into the four
            // nFront/nBackCompressedMin/MaxSize fields.
            m_nFrontCompressedMinSize = 414;
            m_nFrontCompressedMaxSize = 130000;
            m_nBackCompressedMinSize = 414;
            m_nBackCompressedMaxSize = 100000;
            // All three MICR field confidence minimums default to 94. The amount minimum defaults
            // to 0.
            m_dblConfMinAuxOnUs = 94;
            m_dblConfMinRoute = 94;
            m_dblConfMinOnUs = 94;
            m_dblConfMinAmount = 0;
            // Default darkness windows are 21.0 to 39.0 for the front and 0.0 to 39.0 for the
            // back. A back minimum of 0.0 places no lower bound below the maximum. They reach
            // dblFrontMinDark through dblBackMaxDark unchanged.
            m_dblDarkMinFront = 21.0;
            m_dblDarkMaxFront = 39.0;
            m_dblDarkMinBack = 0.0;
            m_dblDarkMaxBack = 39.0;
            // Default size window is 4.2 by 2.28 at the smallest and 9.4 by 4.52 at the largest.
            // The two deltas below become dblFrontBackDiffMaxHeight (.6) and
            // dblFrontBackDiffMaxWidth (.5) in the native struct.
            m_dblMinWidth = 4.2;
            m_dblMinHeight = 2.28;
            m_dblMaxWidth = 9.4;
            m_dblMaxHeight = 4.52;
            m_dblMaxHeightDelta = .6;
            m_dblMaxWidthDelta = .5;
            // The personal-check size limits default to all zeros, unlike the business-size limits
            // above.
            m_dblPCMinWidth = 0.0;
            m_dblPCMinHeight = 0.0;
            m_dblPCMaxWidth = 0.0;
            m_dblPCMaxHeight = 0.0;
            // A MICR confidence of 0 and DepositSlipAsPCSize off mean nTreatNonABAasPersonal is
            // sent as 0 until a caller changes them.
            m_nMinMicrConfidence = 0;
            m_nDepositSlipAsPCSize = 0;
            // All eight corner limits start at 1.0. The two skew limits below start at 10.0.
            m_dblFrontCornerUpperLeft = 1.0;
            m_dblFrontCornerLowerLeft = 1.0;
            m_dblFrontCornerUpperRight = 1.0;
            m_dblFrontCornerLowerRight = 1.0;
            m_dblBackCornerUpperLeft = 1.0;
            m_dblBackCornerLowerLeft = 1.0;
            m_dblBackCornerUpperRight = 1.0;
            m_dblBackCornerLowerRight = 1.0;
            m_dblFrontSkew = 10.0;
            m_dblBackSkew = 10.0;
            // Both sides default to a 3 by 3 spot size at 500 per inch. Each value is copied one
            // to one into the matching nFront/nBackSpot field.
            m_nFrontSpotSizeWidth = 3;
            m_nFrontSpotSizeHeight = 3;
            m_nFrontSpotsPerInch = 500;
            m_nBackSpotSizeWidth = 3;
            m_nBackSpotSizeHeight = 3;
            m_nBackSpotsPerInch = 500;
            // Both type values start at 0. nSetToughTIFFParameters casts them to X9ByteOrder and
            // X9CharType, so the enum member with value 0 is what the native check receives.
            m_nTypeByteOrder = 0;
            m_nTypeEncoding = 0;
            // Both test flags start off. They are sent as 0 until EnableTestAllItems or
            // EnableTestMicrUpsideDown is set true.
            m_nTestAllItems = 0;
            m_nTestMicrUpsideDown = 0;
            // This one field backs both EnableIRDMicrMatch and NotOriginallyPaperThreshold.
            m_nIrdMicrMatchOnly = 0;
            // With both masks at 0, nTestDecompression stays 0 until TestExchangeReadyEx stores a
            // mask that has the ExchangeNotDecomp bit set.
            m_nUsageMask = 0;
            m_nQAUsageMask = 0;
        }
        /****** END X9qLib INTERNAL ******/


        /****** BEGIN X9qLib private data ******/
        private int m_nFrontCompressedMinSize;
        private int m_nFrontCompressedMaxSize;
        private int m_nBackCompressedMinSize;
        private int m_nBackCompressedMaxSize;
        /// <summary>
        /// Confidence limits are stored as doubles but sent as truncated ints, so fractional parts
        /// set here never reach the native check.
        /// </summary>
        private double m_dblConfMinAuxOnUs;
        private double m_dblConfMinRoute;
        private double m_dblConfMinOnUs;
        private double m_dblConfMinAmount;
        private double m_dblDarkMinFront;
        private double m_dblDarkMaxFront;
        private double m_dblDarkMinBack;
        private double m_dblDarkMaxBack;
        private double m_dblMinWidth;
        private double m_dblMinHeight;
        private double m_dblMaxWidth;
        private double m_dblMaxHeight;
        private double m_dblMaxHeightDelta;
        private double m_dblMaxWidthDelta;
        private double m_dblPCMinWidth;
        private double m_dblPCMinHeight;
        private double m_dblPCMaxWidth;
        private double m_dblPCMaxHeight;
        private int m_nMinMicrConfidence;
        private int m_nDepositSlipAsPCSize;
        private double m_dblFrontCornerUpperLeft;
        private double m_dblFrontCornerLowerLeft;
        private double m_dblFrontCornerUpperRight;
        private double m_dblFrontCornerLowerRight;
        private double m_dblBackCornerUpperLeft;
        private double m_dblBackCornerLowerLeft;
        private double m_dblBackCornerUpperRight;
        private double m_dblBackCornerLowerRight;
        private double m_dblFrontSkew;
        private double m_dblBackSkew;
        private int m_nFrontSpotSizeWidth;
        private int m_nFrontSpotSizeHeight;
        private int m_nFrontSpotsPerInch;
        private int m_nBackSpotSizeWidth;
        private int m_nBackSpotSizeHeight;
        private int m_nBackSpotsPerInch;
        private int m_nTypeByteOrder;
        private int m_nTypeEncoding;
        private int m_nTestAllItems;
        private int m_nTestMicrUpsideDown;
        /// <summary>
        /// This field holds either 0, 1 (from EnableIRDMicrMatch) or a threshold of 50 or more
        /// (from NotOriginallyPaperThreshold). It is sent to the native check as it is.
        /// </summary>
        private int m_nIrdMicrMatchOnly;
        /// <summary>
        /// TestExchangeReadyEx overwrites this field on every call that gets past Start. It is also
        /// what ConvertOptions reads and writes.
        /// </summary>
        private int m_nUsageMask;
        /// <summary>
        /// TestExchangeReadyEx sets this field from nQAUsageMask, and nSetToughTIFFParameters sends
        /// it as nUsageMaskIqa.
        /// </summary>
        private int m_nQAUsageMask;
        /****** END X9qLib private data ******/


        /****** BEGIN X9qLib PROPERTIES ******/
        public X9Result SetQACompressionSizeParams(int nFrontCompressedMinSize, int nFrontCompressedMaxSize, int nBackCompressedMinSize, int nBackCompressedMaxSize)
        {
            // All the SetQA* setters store their values without checking range or min/max order,
            // and always return Success.
            X9Result x9r = X9Result.Success;

            // Because no order is checked, a minimum larger than its maximum is passed to the
            // native check exactly as given.
            m_nFrontCompressedMinSize = nFrontCompressedMinSize;
            m_nFrontCompressedMaxSize = nFrontCompressedMaxSize;
            m_nBackCompressedMinSize = nBackCompressedMinSize;
            m_nBackCompressedMaxSize = nBackCompressedMaxSize;
            return x9r;
        }

        /// <summary>
        /// Values are kept as doubles here, but nSetToughTIFFParameters truncates them to int
        /// before the native call.
        /// </summary>
        public X9Result SetQAConfidenceParams(double dblConfMinAuxOnUs, double dblConfMinRoute, double dblConfMinOnUs, double dblConfMinAmount)
        {
            X9Result x9r = X9Result.Success;
            // These four values map to the native route, amount, account and check minimums only
            // at send time, and are truncated then.
            m_dblConfMinAuxOnUs = dblConfMinAuxOnUs;
            m_dblConfMinRoute = dblConfMinRoute;
            m_dblConfMinOnUs = dblConfMinOnUs;
            m_dblConfMinAmount = dblConfMinAmount;
            return x9r;
        }

        public X9Result SetQADarknessParams(double dblDarkMinFront, double dblDarkMaxFront, double dblDarkMinBack, double dblDarkMaxBack)
        {
            X9Result x9r = X9Result.Success;
            // Each pair is a min/max window for one side. The values are sent in the same order to
            // dblFrontMinDark, dblFrontMaxDark, dblBackMinDark and dblBackMaxDark.
            m_dblDarkMinFront = dblDarkMinFront;
            m_dblDarkMaxFront = dblDarkMaxFront;
            m_dblDarkMinBack = dblDarkMinBack;
            m_dblDarkMaxBack = dblDarkMaxBack;
            return x9r;
        }

        public X9Result SetQADimensionParams(double dblMinWidth, double dblMinHeight, double dblMaxWidth, double dblMaxHeight, double dblMaxHeightDelta, double dblMaxWidthDelta)
        {
            X9Result x9r = X9Result.Success;
            // The parameter order lists the height delta before the width delta. They become
            // dblFrontBackDiffMaxHeight and dblFrontBackDiffMaxWidth respectively, so swapping the
            // arguments swaps the two limits.
            m_dblMinWidth = dblMinWidth;
            m_dblMinHeight = dblMinHeight;
            m_dblMaxWidth = dblMaxWidth;
            m_dblMaxHeight = dblMaxHeight;
            m_dblMaxHeightDelta = dblMaxHeightDelta;
            m_dblMaxWidthDelta = dblMaxWidthDelta;
            return x9r;
        }

        /// <summary>
        /// These limits reach the native check as the Personal sizes. DepositSlipAsPCSize decides
        /// whether non-ABA items are measured against them.
        /// </summary>
        public X9Result SetQAPCDimensionParams(double dblMinWidth, double dblMinHeight, double dblMaxWidth, double dblMaxHeight)
        {
            X9Result x9r = X9Result.Success;
            // These four values become dblMinWidthPersonal through dblMaxHeightPersonal. The
            // business-size limits set by SetQADimensionParams are unaffected.
            m_dblPCMinWidth = dblMinWidth;
            m_dblPCMinHeight = dblMinHeight;
            m_dblPCMaxWidth = dblMaxWidth;
            m_dblPCMaxHeight = dblMaxHeight;
            return x9r;
        }

        /// <summary>
        /// The value is stored and sent to nMinMicrConfidence without any range check; negative
        /// numbers pass through as well.
        /// </summary>
        public int MinMicrConfidence
        {
            get { return m_nMinMicrConfidence; }
            set { m_nMinMicrConfidence = value; }
        }

        public bool DepositSlipAsPCSize
        {
            // Only 0 reads as false. nSetToughTIFFParameters converts the stored value into a
            // strict 0 or 1 for nTreatNonABAasPersonal.
            get { return m_nDepositSlipAsPCSize == 0 ? false : true; }
            set { m_nDepositSlipAsPCSize = value ? 1 : 0; }
        }

        public X9Result SetQACornerParams(double dblUpperLeftFront, double dblLowerLeftFront, double dblUpperRightFront, double dblLowerRightFront,
            double dblUpperLeftBack, double dblLowerLeftBack, double dblUpperRightBack, double dblLowerRightBack)
        {
            X9Result x9r = X9Result.Success;
            // Arguments come per side in the order upper-left, lower-left, upper-right,
            // lower-right, which matches the field order. The defaults from x9qInit are all 1.0.
            m_dblFrontCornerUpperLeft = dblUpperLeftFront;
            m_dblFrontCornerLowerLeft = dblLowerLeftFront;
            m_dblFrontCornerUpperRight = dblUpperRightFront;
            m_dblFrontCornerLowerRight = dblLowerRightFront;
            m_dblBackCornerUpperLeft = dblUpperLeftBack;
            m_dblBackCornerLowerLeft = dblLowerLeftBack;
            m_dblBackCornerUpperRight = dblUpperRightBack;
            m_dblBackCornerLowerRight = dblLowerRightBack;
            return x9r;
        }

        public X9Result SetQASkewParams(double dblFrontSkew, double dblBackSkew)
        {
            X9Result x9r = X9Result.Success;
            // Both skews are sent unchanged as dblFrontSkew and dblBackSkew. The defaults are
            // 10.0.
            m_dblFrontSkew = dblFrontSkew;
            m_dblBackSkew = dblBackSkew;
            return x9r;
        }

        public X9Result SetQASpotParams(int nFrontSpotSizeWidth, int nFrontSpotSizeHeight, int nFrontSpotsPerInch, int nBackSpotSizeWidth, int nBackSpotSizeHeight, int nBackSpotsPerInch)
        {
            X9Result x9r = X9Result.Success;
            // Each of the six values is copied one to one into the native spot fields. There is no
            // check that widths, heights or densities are positive.
            m_nFrontSpotSizeWidth = nFrontSpotSizeWidth;
            m_nFrontSpotSizeHeight = nFrontSpotSizeHeight;
            m_nFrontSpotsPerInch = nFrontSpotsPerInch;
            m_nBackSpotSizeWidth = nBackSpotSizeWidth;
            m_nBackSpotSizeHeight = nBackSpotSizeHeight;
            m_nBackSpotsPerInch = nBackSpotsPerInch;
            return x9r;
        }

        /// <summary>
        /// Both values are cast straight to X9ByteOrder and X9CharType enums when sent to the
        /// native layer. Any int is accepted.
        /// </summary>
        public X9Result SetQATypeParams(int nByteOrder, int nEncoding)
        {
            X9Result x9r = X9Result.Success;
            // The ints are kept raw. The enum casts happen only in nSetToughTIFFParameters, so an
            // out-of-range value is stored here without any error.
            m_nTypeByteOrder = nByteOrder;
            m_nTypeEncoding = nEncoding;
            return x9r;
        }

        /// <summary>
        /// Any nonzero stored value reads as true. Setting the property writes exactly 1 or 0.
        /// </summary>
        public bool EnableTestAllItems
        {
            get { return m_nTestAllItems == 0 ? false : true; }
            set { m_nTestAllItems = value ? 1 : 0; }
        }

        public bool EnableTestMicrUpsideDown
        {
            // The value is sent to the native check as nTestMicrUpSideDown, either 0 or 1 when set
            // through this property.
            get { return m_nTestMicrUpsideDown == 0 ? false : true; }
            set { m_nTestMicrUpsideDown = value ? 1 : 0; }
        }

        /// <summary>
        /// Shares storage with NotOriginallyPaperThreshold. Setting true stores 1 and replaces any
        /// threshold that was there; setting false clears it.
        /// </summary>
        public bool EnableIRDMicrMatch
        {
            // The getter also reads true when NotOriginallyPaperThreshold holds a threshold. For
            // example, after setting the threshold to 75, this returns true, and setting it true
            // afterwards replaces 75 with 1.
            get { return m_nIrdMicrMatchOnly == 0 ? false : true; }
            set { m_nIrdMicrMatchOnly = value ? 1 : 0; }
        }

        /// <summary>
        /// Values below 50 are stored as 0, which EnableIRDMicrMatch then reads as false. For
        /// example, 49 stores 0 and 75 stores 75.
        /// </summary>
        public int NotOriginallyPaperThreshold
        {
            // The raw field is returned, so after EnableIRDMicrMatch is set true this returns 1, a
            // value its own setter would turn into 0.
            get { return m_nIrdMicrMatchOnly; }
            set { if (value >= 50) { m_nIrdMicrMatchOnly = value; } else { m_nIrdMicrMatchOnly = 0; } }
        }

        /// <summary>
        /// TestExchangeReadyEx overwrites this mask with its nUsageMask argument, so after that
        /// call the property returns the last mask passed in.
        /// </summary>
        public int ConvertOptions
        {
            // The value set here is sent as nUsageMask, and its ExchangeNotDecomp bit turns on
            // nTestDecompression. A later TestExchangeReadyEx call replaces it.
            get { return m_nUsageMask; }
            set { m_nUsageMask = value; }
        }
        /****** END X9qLib PROPERTIES ******/


        /****** BEGIN X9qLib HELPER FUNCTIONS ******/
        private void clearX9Parameters(ref X9Parameters ax9param)
        {
            // Strings are reset to empty rather than null, and the callback and arrays to null, so
            // the struct holds no prior data or handler.
            ax9param.szDestinationRouting = "";
            ax9param.szCreatorRouting = "";
            ax9param.szCreatorDate = "";
            ax9param.szWorkingDir = "";
            ax9param.szData = "";
            ax9param.szAuxFileName = "";
            ax9param.szDestFileName = "";
            ax9param.szPickFileName = "";
            ax9param.szReportFileName = "";
            ax9param.szCashLetterID = "";
            ax9param.callback = null;

            // Enums go to their no-output members, and every count, version, limit and flag goes
            // to zero or false.
            ax9param.eCsvOn = X9CsvNsfType.NoCsvNoNsf;
            ax9param.nCashLetter = 0;
            ax9param.nBundle = 0;
            ax9param.nItem = 0;
            ax9param.nRecord = 0;
            ax9param.nField = 0;
            ax9param.nDataLength = 0;
            ax9param.nFileSet = 0;
            ax9param.eTiffOutput = X9TiffType.NoTiff;
            ax9param.bRepair = false;
            ax9param.nUp = 0;
            ax9param.nOccurrence = 0;
            ax9param.bLogging = false;
            ax9param.bTiffVerify = false;
            ax9param.bFed = false;
            ax9param.arSequence = null;
            ax9param.nVersion61Sour = 0;
            ax9param.nVersion61Dest = 0;
            ax9param.bConvertImages = false;
            ax9param.arAccount = null;
            ax9param.bNonABAtoCredit = false;
            ax9param.nMaxBundleItems = 0;
            ax9param.bRepairImages = false;
            ax9param.nRepairThreshold = 0;
            ax9param.nMaxImageSize = 0;
        }

        /// <summary>
        /// Zeroes every exchange-quality field. szAnalysisFileName keeps "" unless
        /// nSetToughTIFFParameters later finds a non-empty AnalysisFile.
        /// </summary>
        private void clearX9ExchangeParameters(ref X9ExchangeParameters param)
        {
            param.dblMinWidth = 0.0;
            param.dblMinHeight = 0.0;
            param.dblMaxWidth = 0.0;
            param.dblMaxHeight = 0.0;
            param.dblFrontBackDiffMaxWidth = 0.0;
            param.dblFrontBackDiffMaxHeight = 0.0;
            param.dblFrontMinDark = 0.0;
            param.dblFrontMaxDark = 0.0;
            param.dblBackMinDark = 0.0;
            param.dblBackMaxDark = 0.0;
            param.nFrontCompressedMinSize = 0;
            param.nFrontCompressedMaxSize = 0;
            param.nBackCompressedMinSize = 0;
            param.nBackCompressedMaxSize = 0;
            param.nRouteMinConfidence = 0;
            param.nAmountMinConfidence = 0;
            param.nAccountMinConfidence = 0;
            param.nCheckMinConfidence = 0;
            param.szAnalysisFileName = "";
            param.nUsageMask = 0;
            param.nUsageMaskIqa = 0;
            param.nPickCount = 0;
            param.nTestDecompression = 0;
            // Both enums start as Unknown. nSetToughTIFFParameters always overwrites them with
            // casts of the stored ints.
            param.eShouldBeByte = X9ByteOrder.Unknown;
            param.eShouldBeChar = X9CharType.Unknown;
            param.nFrontSpotSizeWidth = 0;
            param.nFrontSpotSizeHeight = 0;
            param.nFrontSpotsPerInch = 0;
            param.nBackSpotSizeWidth = 0;
            param.nBackSpotSizeHeight = 0;
            param.nBackSpotsPerInch = 0;
            param.dblFrontSkew = 0.0;
            param.dblBackSkew = 0.0;
            param.dblFrontCornerUpperLeft = 0.0;
            param.dblFrontCornerLowerLeft = 0.0;
            param.dblFrontCornerUpperRight = 0.0;
            param.dblFrontCornerLowerRight = 0.0;
            param.dblBackCornerUpperLeft = 0.0;
            param.dblBackCornerLowerLeft = 0.0;
            param.dblBackCornerUpperRight = 0.0;
            param.dblBackCornerLowerRight = 0.0;
            param.dblMinWidthPersonal = 0.0;
            param.dblMinHeightPersonal = 0.0;
            param.dblMaxWidthPersonal = 0.0;
            param.dblMaxHeightPersonal = 0.0;
            param.nTreatNonABAasPersonal = 0;
            param.nIrdMicrMatchOnly = 0;
            param.nTestAllItems = 0;
            param.nMinMicrConfidence = 0;
            param.nTestMicrUpSideDown = 0;
        }

        /// <summary>
        /// Copies the configured quality limits into the native exchange struct. It always returns
        /// 0.
        /// </summary>
        private int nSetToughTIFFParameters(ref X9ExchangeParameters x9ToughParameters)
        {
            // Business-size and personal-size limits are written side by side. The personal ones
            // use the m_dblPC* fields, whose defaults are all 0.0.
            x9ToughParameters.dblMinWidth = m_dblMinWidth;
            x9ToughParameters.dblMinHeight = m_dblMinHeight;
            x9ToughParameters.dblMaxWidth = m_dblMaxWidth;
            x9ToughParameters.dblMaxHeight = m_dblMaxHeight;
            x9ToughParameters.dblMinWidthPersonal = m_dblPCMinWidth;
            x9ToughParameters.dblMinHeightPersonal = m_dblPCMinHeight;
            x9ToughParameters.dblMaxWidthPersonal = m_dblPCMaxWidth;
            x9ToughParameters.dblMaxHeightPersonal = m_dblPCMaxHeight;
            // The native field is strictly 0 or 1, whatever nonzero value is stored.
            if (m_nDepositSlipAsPCSize == 0)
            {
                x9ToughParameters.nTreatNonABAasPersonal = 0;
            }
            else
            {
                x9ToughParameters.nTreatNonABAasPersonal = 1;
            }

            // Compressed-size windows are copied as ints without any change.
            x9ToughParameters.nFrontCompressedMinSize = m_nFrontCompressedMinSize;
            x9ToughParameters.nFrontCompressedMaxSize = m_nFrontCompressedMaxSize;
            x9ToughParameters.nBackCompressedMinSize = m_nBackCompressedMinSize;
            x9ToughParameters.nBackCompressedMaxSize = m_nBackCompressedMaxSize;

            x9ToughParameters.dblFrontMinDark = m_dblDarkMinFront;
            x9ToughParameters.dblFrontMaxDark = m_dblDarkMaxFront;
            x9ToughParameters.dblBackMinDark = m_dblDarkMinBack;
            x9ToughParameters.dblBackMaxDark = m_dblDarkMaxBack;
            // The width delta goes to the width field and the height delta to the height field,
            // whatever order SetQADimensionParams received them in.
            x9ToughParameters.dblFrontBackDiffMaxWidth = m_dblMaxWidthDelta;
            x9ToughParameters.dblFrontBackDiffMaxHeight = m_dblMaxHeightDelta;
            // The casts truncate toward zero: 94.9 becomes 94. The names do not line up one to
            // one: OnUs feeds the account minimum and AuxOnUs feeds the check minimum.
            x9ToughParameters.nRouteMinConfidence = (int)m_dblConfMinRoute;
            x9ToughParameters.nAmountMinConfidence = (int)m_dblConfMinAmount;
            x9ToughParameters.nAccountMinConfidence = (int)m_dblConfMinOnUs;
            x9ToughParameters.nCheckMinConfidence = (int)m_dblConfMinAuxOnUs;
            // The defaults of 0 for both fields become the enum members with value 0. Any other
            // int is cast without validation.
            x9ToughParameters.eShouldBeByte = (X9ByteOrder)m_nTypeByteOrder;
            x9ToughParameters.eShouldBeChar = (X9CharType)m_nTypeEncoding;
            // This sends 0, 1, or a threshold value of 50 or more, so the native side receives
            // whichever of the two properties was set last.
            x9ToughParameters.nIrdMicrMatchOnly = m_nIrdMicrMatchOnly;
            // The eight corner limits and two skews are copied field for field from the instance.
            x9ToughParameters.dblFrontCornerUpperLeft = m_dblFrontCornerUpperLeft;
            x9ToughParameters.dblFrontCornerLowerLeft = m_dblFrontCornerLowerLeft;
            x9ToughParameters.dblFrontCornerUpperRight = m_dblFrontCornerUpperRight;
            x9ToughParameters.dblFrontCornerLowerRight = m_dblFrontCornerLowerRight;
            x9ToughParameters.dblBackCornerUpperLeft = m_dblBackCornerUpperLeft;
            x9ToughParameters.dblBackCornerLowerLeft = m_dblBackCornerLowerLeft;
            x9ToughParameters.dblBackCornerUpperRight = m_dblBackCornerUpperRight;
            x9ToughParameters.dblBackCornerLowerRight = m_dblBackCornerLowerRight;
            x9ToughParameters.dblFrontSkew = m_dblFrontSkew;
            x9ToughParameters.dblBackSkew = m_dblBackSkew;
            x9ToughParameters.nFrontSpotSizeWidth = m_nFrontSpotSizeWidth;
            x9ToughParameters.nFrontSpotSizeHeight = m_nFrontSpotSizeHeight;
            x9ToughParameters.nFrontSpotsPerInch = m_nFrontSpotsPerInch;
            x9ToughParameters.nBackSpotSizeWidth = m_nBackSpotSizeWidth;
            x9ToughParameters.nBackSpotSizeHeight = m_nBackSpotSizeHeight;
            x9ToughParameters.nBackSpotsPerInch = m_nBackSpotsPerInch;
            // An empty AnalysisFile leaves the name cleared to "".
            if (AnalysisFile.Length > 0)
            {
                // string.Copy gives the struct its own string instance instead of the AnalysisFile
                // reference.
                x9ToughParameters.szAnalysisFileName = string.Copy(AnalysisFile);
            }
            // Both masks come from the instance, which TestExchangeReadyEx updates just before
            // calling this method.
            x9ToughParameters.nUsageMask = m_nUsageMask;
            x9ToughParameters.nUsageMaskIqa = m_nQAUsageMask;
            x9ToughParameters.nTestDecompression = 0; // Standard
            // Decompression testing is on only when the ExchangeNotDecomp bit is set in the usage
            // mask. Any other bits leave it at 0.
            if ((m_nUsageMask & ax9ExchangeNotDecomp) > 0)
            { x9ToughParameters.nTestDecompression = 1; } // ExchangeNotDecomp

            // Starts at 0. The native call writes the actual pick count back into this field.
            x9ToughParameters.nPickCount = 0;
            // The three MICR settings are sent as stored. The two test flags hold 0 or 1 when set
            // through their properties.
            x9ToughParameters.nMinMicrConfidence = m_nMinMicrConfidence;
            x9ToughParameters.nTestAllItems = m_nTestAllItems;
            x9ToughParameters.nTestMicrUpSideDown = m_nTestMicrUpsideDown;
            // TestExchangeReadyEx ignores this return value.
            return 0;
        }

        /// <summary>
        /// Writes each exchange parameter to the log. It does nothing unless EnableLogging is on.
        /// </summary>
        private void DbgToughTIFFParamPrint(string fileName, X9ExchangeParameters px9ToughParam)
        {
            // iInt holds the enum values converted to int for logging.
            int iInt = 0;

            // With logging off, nothing is written, not even the header line.
            if (EnableLogging == false) { return; }

            if ((object)px9ToughParam != null)
            {
                LogToFile(fileName, "Tough TIFF Parameters: ");
            }
            else
            {
                LogToFile(fileName, "Tough TIFF Parameters not present. ");
            }

            if ((object)px9ToughParam != null)
            {
                // Doubles use the format ####0.00, so 4.2 logs as 4.20 and 10.0 logs as 10.00.
                // Integer fields below use plain {0}.
                LogToFile(fileName, "      dblMinWidth = {0:####0.00}", px9ToughParam.dblMinWidth);
                LogToFile(fileName, "      dblMinHeight = {0:####0.00}", px9ToughParam.dblMinHeight);
                LogToFile(fileName, "      dblMaxWidth = {0:####0.00}", px9ToughParam.dblMaxWidth);
                LogToFile(fileName, "      dblMaxHeight = {0:####0.00}", px9ToughParam.dblMaxHeight);
                LogToFile(fileName, "      dblFrontBackDiffMaxWidth = {0:####0.00}", px9ToughParam.dblFrontBackDiffMaxWidth);
                LogToFile(fileName, "      dblFrontBackDiffMaxHeight = {0:####0.00}", px9ToughParam.dblFrontBackDiffMaxHeight);
                LogToFile(fileName, "      dblFrontMinDark = {0:####0.00}", px9ToughParam.dblFrontMinDark);
                LogToFile(fileName, "      dblFrontMaxDark = {0:####0.00}", px9ToughParam.dblFrontMaxDark);
                LogToFile(fileName, "      dblBackMinDark = {0:####0.00}", px9ToughParam.dblBackMinDark);
                LogToFile(fileName, "      dblBackMaxDark = {0:####0.00}", px9ToughParam.dblBackMaxDark);

                LogToFile(fileName, "      nFrontCompressedMinSize = {0}", px9ToughParam.nFrontCompressedMinSize);
                LogToFile(fileName, "      nFrontCompressedMaxSize = {0}", px9ToughParam.nFrontCompressedMaxSize);
                LogToFile(fileName, "      nBackCompressedMinSize = {0}", px9ToughParam.nBackCompressedMinSize);
                LogToFile(fileName, "      nBackCompressedMaxSize = {0}", px9ToughParam.nBackCompressedMaxSize);

                LogToFile(fileName, "      nRouteMinConfidence = {0}", px9ToughParam.nRouteMinConfidence);
                LogToFile(fileName, "      nAmountMinConfidence = {0}", px9ToughParam.nAmountMinConfidence);
                LogToFile(fileName, "      nAccountMinConfidence = {0}", px9ToughParam.nAccountMinConfidence);
                LogToFile(fileName, "      nCheckMinConfidence = {0}", px9ToughParam.nCheckMinConfidence);

                LogToFile(fileName, "      szAnalysisFileName = {0}", px9ToughParam.szAnalysisFileName);
                LogToFile(fileName, "      nUsageMask = {0}", px9ToughParam.nUsageMask);
                LogToFile(fileName, "      nUsageMaskIqa = {0}", px9ToughParam.nUsageMaskIqa);
                // Because this runs before the native call, the logged pick count is the 0 set by
                // nSetToughTIFFParameters, not the result.
                LogToFile(fileName, "      nPickCount = {0}", px9ToughParam.nPickCount);
                LogToFile(fileName, "      nTestDecompression = {0}", px9ToughParam.nTestDecompression);
                // Enums are logged as their integer values.
                iInt = (int)px9ToughParam.eShouldBeByte;
                LogToFile(fileName, "      ShouldBeByte = {0}", iInt);
                iInt = (int)px9ToughParam.eShouldBeChar;
                LogToFile(fileName, "      ShouldBeChar = {0}", iInt);

                LogToFile(fileName, "      nFrontSpotSizeWidth = {0}", px9ToughParam.nFrontSpotSizeWidth);
                LogToFile(fileName, "      nFrontSpotSizeHeight = {0}", px9ToughParam.nFrontSpotSizeHeight);
                LogToFile(fileName, "      nFrontSpotsPerInch = {0}", px9ToughParam.nFrontSpotsPerInch);
                LogToFile(fileName, "      nBackSpotSizeWidth = {0}", px9ToughParam.nBackSpotSizeWidth);
                LogToFile(fileName, "      nBackSpotSizeHeight = {0}", px9ToughParam.nBackSpotSizeHeight);
                LogToFile(fileName, "      nBackSpotsPerInch = {0}", px9ToughParam.nBackSpotsPerInch);
                LogToFile(fileName, "      dblFrontSkew = {0:####0.00}", px9ToughParam.dblFrontSkew);
                LogToFile(fileName, "      dblBackSkew = {0:####0.00}", px9ToughParam.dblBackSkew);
                LogToFile(fileName, "      dblFrontCornerUpperLeft = {0:####0.00}", px9ToughParam.dblFrontCornerUpperLeft);
                LogToFile(fileName, "      dblFrontCornerLowerLeft = {0:####0.00}", px9ToughParam.dblFrontCornerLowerLeft);
                LogToFile(fileName, "      dblFrontCornerUpperRight = {0:####0.00}", px9ToughParam.dblFrontCornerUpperRight);
                LogToFile(fileName, "      dblFrontCornerLowerRight = {0:####0.00}", px9ToughParam.dblFrontCornerLowerRight);
                LogToFile(fileName, "      dblBackCornerUpperLeft = {0:####0.00}", px9ToughParam.dblBackCornerUpperLeft);
                LogToFile(fileName, "      dblBackCornerLowerLeft = {0:####0.00}", px9ToughParam.dblBackCornerLowerLeft);
                LogToFile(fileName, "      dblBackCornerUpperRight = {0:####0.00}", px9ToughParam.dblBackCornerUpperRight);
                LogToFile(fileName, "      dblBackCornerLowerRight = {0:####0.00}", px9ToughParam.dblBackCornerLowerRight);
                LogToFile(fileName, "      dblMinWidthPersonal = {0:####0.00}", px9ToughParam.dblMinWidthPersonal);
                LogToFile(fileName, "      dblMinHeightPersonal = {0:####0.00}", px9ToughParam.dblMinHeightPersonal);
                LogToFile(fileName, "      dblMaxWidthPersonal = {0:####0.00}", px9ToughParam.dblMaxWidthPersonal);
                LogToFile(fileName, "      dblMaxHeightPersonal = {0:####0.00}", px9ToughParam.dblMaxHeightPersonal);
                LogToFile(fileName, "      nTreatNonABAasPersonal = {0}", px9ToughParam.nTreatNonABAasPersonal);
                LogToFile(fileName, "      nIrdMicrMatchOnly = {0}", px9ToughParam.nIrdMicrMatchOnly);
                LogToFile(fileName, "      nTestAllItems = {0}", px9ToughParam.nTestAllItems);
                LogToFile(fileName, "      nMinMicrConfidence = {0}", px9ToughParam.nMinMicrConfidence);
                LogToFile(fileName, "      nTestMicrUpSideDown = {0}", px9ToughParam.nTestMicrUpSideDown);
            }
        }
        /****** END X9qLib HELPER FUNCTIONS ******/


        /****** BEGIN X9qLib SERVICES ******/
        public X9Result TestExchangeReadyEx(string fileName, int nStyle, int nUsageMask, int nQAUsageMask, out int pnPickCount, out string textResult, out int lengthResult)
        {
            // x9r starts as Success, and only Start, the native call, HandleException or Finish
            // change it.
            X9Result x9r = X9Result.Success;

            // The out values are set first, so every return path, including the early Start
            // failure, hands back empty text and zero counts.
            textResult = "";
            lengthResult = 0;
            pnPickCount = 0;

            try
            {
                X9Parameters ax9param = new X9Parameters();
                clearX9Parameters(ref ax9param);

                // Of all its fields, only szAnalysisFileName may be left alone by
                // nSetToughTIFFParameters, so this clear is what gives it "" when AnalysisFile is
                // empty.
                X9ExchangeParameters x9ExchangeParam = new X9ExchangeParameters();
                clearX9ExchangeParameters(ref x9ExchangeParam);

                StringBuilder sb;
                X9Parameters2 param2;
                // Start replaces ax9param through its out parameter, so the cleared struct above
                // does not reach the native call.
                x9r = Start(out ax9param, out param2, out sb);
                // On failure the masks are not stored, so ConvertOptions keeps its earlier value.
                if (x9r != X9Result.Success)
                {
                    // Finish is still called when Start fails, so every path ends with Finish.
                    Finish(fileName, ref x9r);
                    return x9r;
                }

                // These masks are stored on the instance, not used just for this call. They stay
                // in effect for later calls and change ConvertOptions.
                m_nUsageMask = nUsageMask;
                m_nQAUsageMask = nQAUsageMask;

                // Parameters must be filled after the masks are stored, because the decompression
                // flag is taken from m_nUsageMask.
                nSetToughTIFFParameters(ref x9ExchangeParam);
                // Both logging calls run before the native call, so they record the inputs as
                // sent.
                DbgToughTIFFParamPrint(fileName, x9ExchangeParam);
                LogX9Parameters(fileName, ax9param, param2);
                // Both parameter structs are passed by ref, and the native check writes its
                // outputs into them. Its int result is cast directly to X9Result.
                x9r = (X9Result)oNative.ax9ExchangeReadyEx(fileName, ref ax9param, ref param2, ref x9ExchangeParam);

                // Read back from the structs the native call filled in. An exception thrown before
                // or during the call leaves the zero and empty defaults.
                pnPickCount = x9ExchangeParam.nPickCount;
                // The text and its length are read from separate fields that the native call fills
                // in, so lengthResult is reported by the native side rather than computed from the
                // text.
                textResult = ax9param.szData.ToString();
                lengthResult = ax9param.nDataLength;
            }
            catch (Exception ex)
            {
                // The exception is turned into an X9Result; Finish below still runs.
                HandleException(ex, ref x9r);
            }

            // Finish gets x9r by ref, so the value returned is whatever Finish leaves there after
            // success or a handled exception.
            Finish(fileName, ref x9r);
            return x9r;
        }
        /****** END X9qLib SERVICES ******/
    }
}
