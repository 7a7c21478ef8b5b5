/*
 * Declares the COM-visible contract of the X9 library as a dual interface whose identity is fixed
 * by its GUID. Read/write configuration properties and three read-only Last* properties sit on the
 * same object as the operations. Every operation returns an X9Result, and any further results come
 * back through out parameters. Obsolete members remain in the contract beside the replacements
 * their messages name.
 */
using System;
using System.Runtime.InteropServices;
using MelsaRia.Licensing;

namespace MelsaRia.X9Lib
{
    /// <summary>
    /// X9 library methods and properties exposed to COM clients
    /// </summary>
    [ComVisible(true)]
    [Guid("34C04CE1-771F-4EB5-BFF5-61E14921F6AC")]
    [InterfaceType(ComInterfaceType.InterfaceIsDual)]
    public interface IX9Lib
    {
        #region Properties

        /// <summary>
        /// Working Directory to use when unable to be specified in method calls
        /// </summary>
        String WorkingDirectory { get; set; }

        /// <summary>
        /// 61 Type 3 Version for reading files
        /// </summary>
        int VersionSourceRecord61 { get; set; }

        /// <summary>
        /// 61 Type 3 Version for writing files
        /// </summary>
        int VersionDestRecord61 { get; set; }

        /// <summary>
        /// 68 Type 3 Format for reading files
        /// </summary>
        X9Record68Format VersionSourceRecord68 { get; set; }

        /// <summary>
        /// 68 Type 3 Format for writing files
        /// </summary>
        X9Record68Format VersionDestRecord68 { get; set; }

        /// <summary>
        /// Account Number
        /// </summary>
        String AccountNumber { get; set; }

        /// <summary>
        /// Destination Image File
        /// </summary>
        String DestinationFile { get; set; }

        /// <summary>
        /// Pick File
        /// </summary>
        String PickFile { get; set; }

        /// <summary>
        /// Report File
        /// </summary>
        String ReportFile { get; set; }

        /// <summary>
        /// Repair Threshold
        /// </summary>
        Int32 RepairThreshold { get; set; }

        /// <summary>
        /// Repair Images
        /// </summary>
        Boolean RepairImages { get; set; }

        /// <summary>
        /// Maximum Image Size
        /// </summary>
        Int32 MaxImageSize { get; set; }

        /// <summary>
        /// Maximum Bundle Items
        /// </summary>
        Int32 MaxBundleItems { get; set; }

        /// <summary>
        /// Auxillary File
        /// </summary>
        String AuxillaryFile { get; set; }

        /// <summary>
        /// Cash Letter ID
        /// </summary>
        String CashLetterID { get; set; }

        /// <summary>
        /// Creator Date
        /// </summary>
        String CreatorDate { get; set; }

        /// <summary>
        /// Creator Routing
        /// </summary>
        String CreatorRouting { get; set; }

        /// <summary>
        /// Sequence Number
        /// </summary>
        String SequenceNumber { get; set; }

        /// <summary>
        /// Destination Routing
        /// </summary>
        String DestinationRouting { get; set; }

        /// <summary>
        /// Federal Format
        /// </summary>
        Boolean FederalFormat { get; set; }

        /// <summary>
        /// Analysis File
        /// </summary>
        String AnalysisFile { get; set; }

        /// <summary>
        /// Update Credit Image
        /// </summary>
        Boolean UpdateCreditImage { get; set; }

        /// <summary>
        /// Add 26 For Credit
        /// </summary>
        Boolean Add26ForCredit { get; set; }

        /// <summary>
        /// Add 28 For Credit
        /// </summary>
        Boolean Add28ForCredit { get; set; }

        /// <summary>
        /// Depositor Date
        /// </summary>
        String DepositorDate { get; set; }

        /// <summary>
        /// Depositor Name
        /// </summary>
        String DepositorName { get; set; }

        /// <summary>
        /// Depositor Routing
        /// </summary>
        String DepositorRouting { get; set; }

        /// <summary>
        /// Progress Status
        /// </summary>
        X9ProgressStatus ProgressStatus { get; set; }

        /// <summary>
        /// LogFile
        /// </summary>
        String LogFile { get; set; }

        /// <summary>
        /// Enable Logging
        /// </summary>
        Boolean EnableLogging { get; set; }

        /// <summary>
        /// Enable Verbose Logging
        /// </summary>
        Boolean EnableVerboseLogging { get; set; }

        /// <summary>
        /// Source Pick File
        /// </summary>
        String SourcePickFile { get; set; }

        /// <summary>
        /// Show progress dialog
        /// </summary>
        Boolean ShowProgressDialog { get; set; }

        /// <summary>
        /// Progress Callback method
        /// </summary>
        X9ProgressDelegate ProgressCallback { get; set; }

        /// <summary>
        /// Last Process Time
        /// </summary>
        TimeSpan LastProcessTime { get; }

        /// <summary>
        /// Last Message
        /// </summary>
        String LastMessage { get; }

        /// <summary>
        /// Last Result
        /// </summary>
        X9Result LastResult { get; }

        /// <summary>
        /// Six X/Y pairs of plain read/write ints, one pair each for depositor routing, account
        /// number, depositor name, depositor date, amount and item count. The interface places no
        /// bounds on any of them.
        /// </summary>
        int XDepositorRouting { get; set; }
        int YDepositorRouting { get; set; }
        int XAccountNumber { get; set; }
        int YAccountNumber { get; set; }
        int XDepositorName { get; set; }
        int YDepositorName { get; set; }
        int XDepositorDate { get; set; }
        int YDepositorDate { get; set; }
        int XAmount { get; set; }
        int YAmount { get; set; }
        int XItemCount { get; set; }
        int YItemCount { get; set; }

        /// <summary>
        /// Three settings of the same X9TotalingScheme type, one each for CreditItem, CreditImage
        /// and CreditAmount.
        /// </summary>
        X9TotalingScheme CreditItemTotalScheme { get; set; }
        X9TotalingScheme CreditImageTotalScheme { get; set; }
        X9TotalingScheme CreditAmountTotalScheme { get; set; }

        #endregion

        #region Methods

        /// <summary>
        /// Because this is a dual interface, methods take vtable slots after all the property
        /// accessors, in declaration order. Adding members anywhere but the end, or reordering
        /// them, shifts the slots that early-bound COM clients were compiled against. Late-bound
        /// IDispatch callers resolve by name and are not affected.
        /// </summary>
        X9Result WriteReturn(String fileName, String listFileName, String creatorRouting, String creatorDate, String sequence);
        /// <summary>
        /// The record, field, occurrence triple of ints recurs in this same order in
        /// WriteReturnToForwardFindList, FindPick, GetField, SetField and GetFieldTOC.
        /// </summary>
        X9Result WriteReturnFindList(String fileName, String auxFileName, String creatorRouting, String creatorDate, String sequence, int record, int field, int occurrence);
        X9Result WriteReturnAll(String fileName, String auxFileName, String creatorRouting, String creatorDate, String sequence, String returnCode, int occurrence);
        /// <summary>
        /// The cashLetter, bundle, item trio appears in this order here and in
        /// WriteReturnToForwardItem, ItemCopy, ItemDelete, the four Append/Prepend methods,
        /// GetField, SetField, SelectItem937, SelectItemCsv, Template and GetFieldTOC.
        /// </summary>
        X9Result WriteReturnItem(String fileName, String creatorRouting, String creatorDate, String returnCode, int cashLetter, int bundle, int item, String sequence);
        X9Result WriteReturnToForward(String fileName, String auxFileName, String creatorRouting, String creatorDate, String sequence);

        /// <summary>
        /// ObsoleteAttribute without its error flag only gives .NET callers a compiler warning. The
        /// member is still exported to COM and keeps its slot, so removing it would break
        /// early-bound clients.
        /// </summary>
        [Obsolete("WriteReturnToForwardFindList has been deprecated, and is now obsolete. Use WriteReturnFindList instead.")]
        X9Result WriteReturnToForwardFindList(String fileName, String auxFileName, String creatorRouting, String creatorDate, String sequence, int record, int field, int occurrence);

        [Obsolete("WriteReturnToForwardAll has been deprecated, and is now obsolete. Use WriteReturnAll instead.")]
        X9Result WriteReturnToForwardAll(String fileName, String auxFileName, String creatorRouting, String creatorDate, String sequence, String returnCode, int occurrence);

        X9Result WriteReturnToForwardItem(String fileName, String creatorRouting, String creatorDate, String returnCode, int cashLetter, int bundle, int item, String sequence);
        /// <summary>
        /// The source encoding, source byte order and TIF byte order arrive as three separate
        /// arguments. ConvertFrom937, MergeCashLetters, MergeBundles, LimitBundles and
        /// ConvertFrom937Ex take the same sequence, and GetFileType returns exactly these three
        /// types through out parameters.
        /// </summary>
        X9Result ConvertFromCsv(String fileName, X9CharType srcEncoding, X9ByteOrder srcByteOrder, X9ByteOrder tifByteOrder);
        X9Result ConvertToCsvSit(String fileName);
        X9Result ListCopy(String fileName, String auxFileName);
        X9Result ItemCopy(String fileName, String auxFileName, int cashLetter, int bundle, int item);
        X9Result ListDelete(String fileName, String auxFileName);
        X9Result ItemDelete(String fileName, String auxFileName, int cashLetter, int bundle, int item);
        X9Result Split(String fileName);
        X9Result SplitCashLetter(String fileName);
        X9Result AppendCsv(String fileName, String auxFileName, int cashLetter, int bundle, int item);
        X9Result PrependCsv(String fileName, String auxFileName, int cashLetter, int bundle, int item);
        X9Result Append937(String fileName, String auxFileName, int cashLetter, int bundle, int item);
        X9Result Prepend937(String fileName, String auxFileName, int cashLetter, int bundle, int item);
        X9Result TestBalance(String fileName);
        X9Result Balance(String fileName);
        /// <summary>
        /// GetField and SetField share the same addressing arguments in the same order; data is an
        /// out result here and an input to SetField.
        /// </summary>
        X9Result GetField(String fileName, int cashLetter, int bundle, int item, int record, int field, int occurrence, out String data);
        X9Result SetField(String fileName, int cashLetter, int bundle, int item, int record, int field, int occurrence, String data);
        /// <summary>
        /// Unlike SetField, this takes no cashLetter, bundle, item or occurrence, only a record and
        /// field number plus the data.
        /// </summary>
        X9Result SetAllFields(String fileName, int record, int field, String data);
        X9Result SelectList937(String fileName, String auxFileName);
        X9Result SelectItem937(String fileName, int cashLetter, int bundle, int item);
        X9Result SelectItemCsv(String fileName, int cashLetter, int bundle, int item);
        X9Result SelectListCsv(String fileName, String auxFileName);
        /// <summary>
        /// fileSetIndex is the only extra argument here. SortBofd, SortBofdAccount, SortPayor and
        /// GroupAccount add an auxFileName after it, and Template takes it as its last argument.
        /// </summary>
        X9Result Sort(String fileName, int fileSetIndex);
        X9Result SortBofd(String fileName, int fileSetIndex, String auxFileName);
        X9Result SortBofdAccount(String fileName, int fileSetIndex, String auxFileName);
        X9Result SortPayor(String fileName, int fileSetIndex, String auxFileName);
        /// <summary>
        /// TestDup and TestAddDup have identical signatures; each returns its findings as a string
        /// through data.
        /// </summary>
        X9Result TestDup(String fileName, String histName, out String data);
        X9Result TestAddDup(String fileName, String histName, out String data);
        X9Result Template(String fileName, String destinationRouting, String creatorRouting, int cashLetter, int bundle, int item, int record, int field, String data, int fileSetIndex);
        X9Result GetFileType(String fileName, out X9CharType encoding, out X9ByteOrder byteOrder, out X9ByteOrder tifByteOrder);
        X9Result CutterSort(String fileName, int nUp);
        X9Result ConvertToNsfSit(String fileName);

        [Obsolete("ConvertToNsfMit is not implemented and currently creates an NsfSit formatted file. Use ConvertToNsfSit instead.")]
        X9Result ConvertToNsfMit(String fileName);

        /// <summary>
        /// Takes a source encoding and byte order but, unlike ConvertFromCsv and ConvertFrom937, no
        /// TIF byte order.
        /// </summary>
        X9Result ConvertFromNsf(String fileName, String destinationRouting, String creatorRouting, String sequence, bool fed, X9CharType srcEncoding, X9ByteOrder srcByteOrder);
        X9Result FindPick(String fileName, String auxFileName, int record, int field, int occurrence);
        X9Result ConvertToCsvBlob(String fileName);
        X9Result ConvertToNsfBlob(String fileName);
        X9Result ConvertFrom937(String fileName, X9CharType srcEncoding, X9ByteOrder srcByteOrder, X9ByteOrder tifByteOrder, bool convertImages, bool nonABAtoCredit);
        X9Result ConvertTo180(String fileName, bool nonABAtoCredit);
        /// <summary>
        /// TestPrintReady, TestExchangeReady and TestDebug all return text together with a separate
        /// int length out value.
        /// </summary>
        X9Result TestPrintReady(String fileName, out String data, out int dataLength);
        X9Result TestExchangeReady(String fileName, out String data, out int dataLength);
        X9Result Verify937ToNsfBlob(String fileName, X9VerifyMode mode, int processes);
        X9Result MergeCashLetters(String fileName, X9CharType srcEncoding, X9ByteOrder srcByteOrder, X9ByteOrder tifByteOrder, bool convertImages, bool nonABAtoCredit);
        X9Result MergeBundles(String fileName, X9CharType srcEncoding, X9ByteOrder srcByteOrder, X9ByteOrder tifByteOrder, bool convertImages, bool nonABAtoCredit);
        X9Result LimitBundles(String fileName, X9CharType srcEncoding, X9ByteOrder srcByteOrder, X9ByteOrder tifByteOrder, bool convertImages, bool nonABAtoCredit);

        /// <summary>
        /// This obsolete MergeFiles and the one below are overloads. COM type-library export gives
        /// later overloads decorated names, so the second is exported as MergeFiles_2, and COM
        /// clients reach the two by different names than .NET callers do.
        /// </summary>
        [Obsolete("MergeFiles with X9CharType and X9ByteOrder has been deprecated, and is now obsolete.")]
        X9Result MergeFiles(String fileName, X9CharType srcEncoding, X9ByteOrder srcByteOrder, bool convertImages, bool nonABAtoCredit);

        X9Result MergeFiles(String fileName, bool convertImages, bool nonABAtoCredit);
        X9Result Merge(String fileName);
        X9Result ConvertFrom937Ex(String fileName, X9CharType srcEncoding, X9ByteOrder srcByteOrder, X9ByteOrder tifByteOrder, bool convertImages, bool nonABAtoCredit, String inputData, out String outputData, out int outputDataLength);
        /// <summary>
        /// Takes an X9Result value, so the result of any other method here can be passed in to get
        /// its message string.
        /// </summary>
        X9Result GetMessage(X9Result result, out String message);
        /// <summary>
        /// GetLicense, GetLicenseEx and GetLicenseInfo each return an expiration date string plus a
        /// different set of int out values.
        /// </summary>
        X9Result GetLicense(out String expirationDate, out int x937, out int speed3, out int speed4, out int speed5);
        X9Result GetLicenseEx(out String expirationDate, out int x9TQ, out int ampLib, out int ampLicenseBits, out int spare1, out int spare2);
        X9Result GetLicenseInfo(out String expirationDate, out int ax9LicenseBits);

        /// <summary>
        /// The window handle is an IntPtr, which is pointer-sized: 4 bytes in a 32-bit process and
        /// 8 in a 64-bit one. StartProgressDialogEx and UpdateProgressDialog take it the same way.
        /// </summary>
        [Obsolete("StartProgressDialog has been deprecated, and is now obsolete. Use ShowProgressDialog=true and/or ProgressCallback instead.")]
        X9Result StartProgressDialog(IntPtr hWnd, int hst, String title);

        [Obsolete("StopProgressDialog has been deprecated, and is now obsolete. Use ShowProgressDialog=false and/or ProgressCallback instead.")]
        X9Result StopProgressDialog();

        X9Result CreateNotCorrectableList(String fileName);
        X9Result CreateNotCorrectableListEx(String fileName, X9CorrectType correctType);

        [Obsolete("GetCOMVersion has been deprecated, and is now obsolete. Use GetVersion instead.")]
        X9Result GetCOMVersion(out String version, out int major1, out int major2, out int minor1, out int minor2);

        /// <summary>
        /// GetVersion and GetAmpLibVersion keep the layout of the obsolete GetCOMVersion, a version
        /// string plus four int outs, so callers can switch by changing only the method name.
        /// </summary>
        X9Result GetVersion(out String version, out int major1, out int major2, out int minor1, out int minor2);
        X9Result GetAmpLibVersion(out String version, out int major1, out int major2, out int minor1, out int minor2);
        X9Result ConvertToSOP(String fileName);
        X9Result TestDebug(String fileName, out String textResult, out int length);
        /// <summary>
        /// productCode is a plain int here, whereas GetLicenseAvailability and UsersAvailable take
        /// LicProductCode. p1 and p2 are unsigned 64-bit values.
        /// </summary>
        X9Result SecurityEnableAppsFile(String fileName, int productCode, String userDefinitionName, UInt64 p1, UInt64 p2);
        X9Result ConvertFromMal(String fileName);
        X9Result ConvertToMal(String fileName);
        /// <summary>
        /// SetEndorseDimensions and SetEndorseOptions take only settings and no file name, unlike
        /// Endorse937, which takes the file and the bank and depositor details.
        /// </summary>
        X9Result SetEndorseDimensions(double endorseTextBoxWidth, double endorseTextBoxHeight, double endorseRightOffset, double endorseBottomOffset);
        X9Result SetEndorseOptions(X9EndorseType endorseType, String endorseFont, String endorseDrawingOptions);
        X9Result Endorse937(String fileName, String bankRouting, String bankName, String depositorAccountNumber, String depositorName);
        X9Result ConvertToUCD(String fileName);
        X9Result SortDetectDups(String fileName, bool disableAmount, int startItem, out int duplicateCount);
        /// <summary>
        /// Takes one X9SortOrder for each of five MICR parts (route, account, check, amount and
        /// special), followed by putData.
        /// </summary>
        X9Result SortMicrFields(String fileName, X9SortOrder routeSortOrder, X9SortOrder accountSortOrder, X9SortOrder checkSortOrder, X9SortOrder amountSortOrder, X9SortOrder specialSortOrder, String putData);
        X9Result GetHeaderInFile(String fileName, out String immedDestRouting, out String immedOrigRouting, out String immedDestName, out String immedOrigName, out String fileCreationDate, out String fileCreationTime, out String fileIDModifier);
        /// <summary>
        /// amount is a long, so totals beyond the Int32 range fit, while items, cashLetters and
        /// records are returned as int.
        /// </summary>
        X9Result GetItemsInFile(String fileName, out int items, out int cashLetters, out int records, out long amount);
        X9Result GroupAccount(String fileName, int fileSetIndex, String auxFileName);

        [Obsolete("StartProgressDialogEx has been deprecated, and is now obsolete. Use ShowProgressDialog=true and/or ProgressCallback instead.")]
        X9Result StartProgressDialogEx(IntPtr hWnd, int hst, String strTitle);

        [Obsolete("StopProgressDialogEx has been deprecated, and is now obsolete. Use ShowProgressDialog=false and/or ProgressCallback instead.")]
        X9Result StopProgressDialogEx();

        [Obsolete("UpdateProgressDialog has been deprecated, and is now obsolete. Use ShowProgressDialog=true and/or ProgressCallback instead.")]
        X9Result UpdateProgressDialog(IntPtr hWnd, int hst, int totalItems, int currentItem, int totalStages, int currentStage, String stageDescription);

        [Obsolete("EnableTrace has been deprecated, and is now obsolete. Use EnableVerboseLogging instead.")]
        X9Result EnableTrace(String traceFile, bool traceEnableFlag);

        [Obsolete("OutputTraceMessage has been deprecated, and is now obsolete. Use LogMessage() instead.")]
        X9Result OutputTraceMessage(String traceMessage);

        X9Result LogMessage(String message);
        X9Result LogErrorMessage(String message);
        X9Result ConvertFromUCD(String fileName);
        X9Result ParseAccount(String formatData, String inAuxOnUs, String inOnUs, out String outAuxOnUs, out String outOnUs, out String outAccount, out String outNotAccount, out int accountType);
        /// <summary>
        /// LicProductCode.AmpLib and LicProductCode.Amplify share the value 101, so this method
        /// receives the same argument for either one and cannot tell them apart.
        /// </summary>
        X9Result GetLicenseAvailability(LicProductCode productCode, out LicAvailability availability, out String msg);
        X9Result MicrParse(String source, String char_translator, out String auxOnus, out String epc, out String route, out String onus, out String amount);
        X9Result SortItems(String fileName, int record, int field);
        /// <summary>
        /// LoadTOC returns tocCount and pToc through out parameters. GetFieldTOC takes both back,
        /// and UnLoadTOC takes pToc, so one pointer passes through all three. UIntPtr is 8 bytes in
        /// a 64-bit process.
        /// </summary>
        X9Result LoadTOC(String fileName, out int tocCount, out UIntPtr pToc);
        X9Result UnLoadTOC(UIntPtr pToc);
        X9Result GetFieldTOC(int tocCount, UIntPtr pToc, String fileName, int cashLetter, int bundle, int item, int record, int field, int occurrence, out String data);
        X9Result BadCharCorrection(String fileName);
        X9Result ConvertFromImages(String folder, bool recursive);
        /// <summary>
        /// The two UsersAvailable overloads differ only in the productCode argument. Because they
        /// are overloads, the second is exported to COM under a decorated name.
        /// </summary>
        X9Result UsersAvailable(LicProductCode productCode, out bool concurrentEnvironment, out int available);
        X9Result UsersAvailable(out bool concurrentEnvironment, out int available);
        /// <summary>
        /// This is the last member, so it holds the final vtable slot; any new member added after
        /// it leaves existing slots unchanged.
        /// </summary>
        X9Result MicrCorrection(String fileName, String auxFileName);

        #endregion
    }
}
