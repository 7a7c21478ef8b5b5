/*
 * Declares the managed twins of the engine's parameter blocks and the signature of its progress
 * callback, so that a caller fills a struct and passes it by reference through P/Invoke. The
 * marshaler lays each struct out in declaration order, turning strings into fixed ANSI buffers,
 * bools into ints and the delegate into a function pointer. NativeLicData is the only block with
 * methods: its array has to be allocated first, and its contents can then be copied into a plain
 * int array.
 */
using System.Runtime.InteropServices;

namespace MelsaRia.X9Lib.Native
{
    // Parameter blocks passed by reference to the native engine. The layouts are sequential with
    // the platform's natural alignment: ANSI strings are fixed, NUL-terminated char buffers, bools
    // are 4-byte ints, enums are ints and the callback is a function pointer. The native side
    // (stubs/ax9lib/ax9lib.h) mirrors them field for field.

    /// <summary>
    /// Progress callback the engine calls during long operations; it returns X9ProgressStatus.
    /// </summary>
    internal delegate int X9NativeProgressCallback(int totalItems, int currentItems, int totalStages, int currentStages,
        [MarshalAs(UnmanagedType.LPStr)] string stageDescription);

    /// <summary>
    /// Field order is the layout, so adding, removing or reordering a field shifts every later
    /// offset the engine reads.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
    internal struct X9Parameters
    {
        /// <summary>
        /// ByValTStr reserves SizeConst chars inline, NUL included, so the text that reaches the
        /// engine is at most SizeConst - 1 characters.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = Global.Max128)] public string szDestinationRouting;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = Global.Max128)] public string szCreatorRouting;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = Global.Max128)] public string szCreatorDate;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = Global.MaxPath)] public string szWorkingDir;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = Global.MaxData)] public string szData;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = Global.MaxPath)] public string szAuxFileName;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = Global.MaxPath)] public string szDestFileName;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = Global.MaxPath)] public string szPickFileName;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = Global.MaxPath)] public string szReportFileName;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = Global.Max128)] public string szCashLetterID;
        /// <summary>
        /// The marshaler hands the engine a thunk for this delegate, so the caller must keep the
        /// delegate referenced for as long as the engine may call it, or the garbage collector can
        /// reclaim it.
        /// </summary>
        [MarshalAs(UnmanagedType.FunctionPtr)] public X9NativeProgressCallback callback;
        public X9CsvNsfType eCsvOn;
        public int nCashLetter;
        public int nBundle;
        public int nItem;
        public int nRecord;
        public int nField;
        public int nDataLength;
        public int nFileSet;
        public X9TiffType eTiffOutput;
        /// <summary>
        /// Marshalled as a 4-byte Win32 BOOL, where 0 is false and any other value is true.
        /// </summary>
        [MarshalAs(UnmanagedType.Bool)] public bool bRepair;
        public int nUp;
        public int nOccurrence;
        [MarshalAs(UnmanagedType.Bool)] public bool bLogging;
        [MarshalAs(UnmanagedType.Bool)] public bool bTiffVerify;
        [MarshalAs(UnmanagedType.Bool)] public bool bFed;
        /// <summary>
        /// Byte arrays are copied inline as raw bytes with no NUL handling, unlike the sz fields.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = Global.MaxSequence)] public byte[] arSequence;
        public int nVersion61Sour;
        public int nVersion61Dest;
        [MarshalAs(UnmanagedType.Bool)] public bool bConvertImages;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = Global.MaxAccount)] public byte[] arAccount;
        [MarshalAs(UnmanagedType.Bool)] public bool bNonABAtoCredit;
        public int nMaxBundleItems;
        [MarshalAs(UnmanagedType.Bool)] public bool bRepairImages;
        public int nRepairThreshold;
        public int nMaxImageSize;
    }

    /// <summary>
    /// A separate block from X9Parameters, with its own layout that has to match its native
    /// counterpart independently.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
    internal struct X9Parameters2
    {
        public X9Record68Format Version68Sour;
        public X9Record68Format Version68Dest;
        [MarshalAs(UnmanagedType.Bool)] public bool bUpdateCreditImage;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = Global.MaxString)] public string szDepositorDate;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = Global.MaxString)] public string szDepositorName;
        /// <summary>
        /// The nX/nY pairs are ints placed beside the depositor strings and totals they belong to,
        /// and they travel to the engine as they are.
        /// </summary>
        public int nXAccountNumber;
        public int nYAccountNumber;
        public int nXDepositorName;
        public int nYDepositorName;
        public int nXDepositorDate;
        public int nYDepositorDate;
        public int nXAmount;
        public int nYAmount;
        public int nXItemCount;
        public int nYItemCount;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = Global.MaxString)] public string szDepositorRouting;
        public int nXDepositorRouting;
        public int nYDepositorRouting;
        [MarshalAs(UnmanagedType.Bool)] public bool bAdd26ForCredit;
        [MarshalAs(UnmanagedType.Bool)] public bool bAdd28ForCredit;
        public X9TotalingScheme CreditItemTotalScheme;
        public X9TotalingScheme CreditImageTotalScheme;
        public X9TotalingScheme CreditAmountTotalScheme;
        [MarshalAs(UnmanagedType.Bool)] public bool bCorrectMicr;
        /// <summary>
        /// These 104 ints size the block to match the native struct; changing the count moves
        /// nothing before it but changes the struct's total size.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 104)] public int[] Reserved;
    }

    /// <summary>
    /// There is no CharSet because no field is a string; the three enums travel as ints.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    internal struct X9Conversions
    {
        public X9CharType convertToChar;
        public X9ByteOrder convertToByte;
        public X9ByteOrder convertTiffToByte;
    }

    /// <summary>
    /// Kept apart from X9Parameters, so adding this name leaves that block's layout unchanged.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
    internal struct X9ParametersExtra
    {
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = Global.MaxPath)] public string szPickFileTwo;
    }

    /// <summary>
    /// Five plain ints make this block blittable, so it crosses the boundary without any
    /// conversion.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    internal struct X9MicrSortOrder
    {
        public int nSortOrderRoute;
        public int nSortOrderAccount;
        public int nSortOrderCheck;
        public int nSortOrderAmount;
        public int nSortOrderSpecial;
    }

    /// <summary>
    /// Doubles are 8-byte aligned, so the marshaler may pad after the string buffers just as the
    /// native compiler would.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
    internal struct X9EndorseParameters
    {
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = Global.MaxString)] public string szBankRouting;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = Global.MaxString)] public string szBankName;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = Global.MaxString)] public string szDepositorAccountNumber;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = Global.MaxString)] public string szDepositorName;
        public double dBottomOffset;
        public double dRightOffset;
        public double dTextBoxHeight;
        public double dTextBoxWidth;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = Global.MaxString)] public string szFont;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = Global.MaxString)] public string szOptions;
        public X9EndorseType eEndorseType;
    }

    /// <summary>
    /// This mixes doubles and ints; with sequential layout any padding needed to align a double
    /// falls where the native struct puts it.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
    internal struct X9ExchangeParameters
    {
        public double dblMinWidth;
        public double dblMinHeight;
        public double dblMaxWidth;
        public double dblMaxHeight;
        public double dblFrontBackDiffMaxWidth;
        public double dblFrontBackDiffMaxHeight;
        public double dblFrontMinDark;
        public double dblFrontMaxDark;
        public double dblBackMinDark;
        public double dblBackMaxDark;
        public int nFrontCompressedMinSize;
        public int nFrontCompressedMaxSize;
        public int nBackCompressedMinSize;
        public int nBackCompressedMaxSize;
        public int nRouteMinConfidence;
        public int nAmountMinConfidence;
        public int nAccountMinConfidence;
        public int nCheckMinConfidence;
        /// <summary>
        /// The only string in this block, and the reason for CharSet.Ansi here.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = Global.MaxPath)] public string szAnalysisFileName;
        public int nUsageMask;
        public int nUsageMaskIqa;
        public int nPickCount;
        public int nTestDecompression;
        public X9ByteOrder eShouldBeByte;
        public X9CharType eShouldBeChar;
        public int nFrontSpotSizeWidth;
        public int nFrontSpotSizeHeight;
        public int nFrontSpotsPerInch;
        public int nBackSpotSizeWidth;
        public int nBackSpotSizeHeight;
        public int nBackSpotsPerInch;
        public double dblFrontSkew;
        public double dblBackSkew;
        public double dblFrontCornerUpperLeft;
        public double dblFrontCornerLowerLeft;
        public double dblFrontCornerUpperRight;
        public double dblFrontCornerLowerRight;
        public double dblBackCornerUpperLeft;
        public double dblBackCornerLowerLeft;
        public double dblBackCornerUpperRight;
        public double dblBackCornerLowerRight;
        public double dblMinWidthPersonal;
        public double dblMinHeightPersonal;
        public double dblMaxWidthPersonal;
        public double dblMaxHeightPersonal;
        public int nTreatNonABAasPersonal;
        public int nIrdMicrMatchOnly;
        public int nTestAllItems;
        public int nMinMicrConfidence;
        public int nTestMicrUpSideDown;
    }

    /// <summary>Licence flags the engine reports, one int per bit.</summary>
    [StructLayout(LayoutKind.Sequential)]
    internal struct NativeLicData
    {
        /// <summary>
        /// The array must hold exactly SizeLicenseBits ints before marshalling, because ByValArray
        /// copies that many elements inline.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = Global.SizeLicenseBits)] public int[] bits;

        /// <summary>
        /// Structs have no parameterless constructor that can allocate the array, so this must run
        /// before the struct is passed to the engine or copied out.
        /// </summary>
        public void Init()
        {
            bits = new int[Global.SizeLicenseBits];
        }

        /// <summary>
        /// Array.Copy throws when bits is null (Init not called) or when data is shorter than
        /// SizeLicenseBits. The ref only lets the callee see the caller's variable; the existing
        /// array is filled in place and never replaced.
        /// </summary>
        public void CopyStructToArray(ref int[] data)
        {
            System.Array.Copy(bits, data, Global.SizeLicenseBits);
        }
    }
}
