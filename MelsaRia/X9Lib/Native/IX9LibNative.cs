/*
 * Declares the engine calls as instance methods, so the library classes are written against one
 * contract whatever the process width. The signatures follow the P/Invokes in Ax9Lib32 with their
 * marshalling details hidden. Export names lose most of their suffixes; ax9ExchangeReady4 appears
 * here as ax9ExchangeReadyEx. StringBuilder and raw-pointer outputs become ref strings with no
 * size arguments, license data comes back as int arrays, and TOC handles are nuint. All methods
 * return int.
 */
using MelsaRia.Licensing;

namespace MelsaRia.X9Lib.Native
{
    /// <summary>
    /// The native engine calls that X9Lib and X9qLib make; X9LibNative implements them by choosing
    /// the 32-bit or 64-bit library.
    /// </summary>
    internal interface IX9LibNative
    {
        /// <summary>
        /// name is ref so a value can come back through it where the P/Invoke uses a StringBuilder
        /// buffer.
        /// </summary>
        int ax9GetFileVersion(ref string name, ref int major1, ref int major2, ref int minor1, ref int minor2);
        /// <summary>
        /// Has one ref int fewer than the P/Invoke, which also takes fileVersion; an implementation
        /// must supply that argument itself.
        /// </summary>
        int ax9GetAmplibFileVersionInfo(ref string name, ref int major1, ref int major2, ref int minor1, ref int minor2);
        /// <summary>
        /// out guarantees LicData is assigned on every normal return, so callers can read it
        /// without initialising it; the P/Invoke fills a NativeLicData struct instead.
        /// </summary>
        int ax9GetLicenseInfo(ref int expirationDate, out int[] LicData);
        int ax9GetAmplibLicenseInfo(out int[] LicData);
        /// <summary>
        /// Has the parameters of the ax9PrintReadyEx export.
        /// </summary>
        int ax9PrintReady(string fileName, ref X9Parameters param, ref X9Parameters2 param2);
        int ax9MessageText(int messageNumber, ref X9Parameters param);
        int ax9ExchangeReady(string fileName, ref X9Parameters param, ref X9Parameters2 param2);
        /// <summary>
        /// Overloaded with the long form further down; the type of the caller's variable picks the
        /// overload, and so how amount is read.
        /// </summary>
        int ax9ItemsInFile(ref X9Parameters param, string fileName, ref int items, ref int cashLetters, ref int records, ref double amount);
        /// <summary>
        /// Most members from here take a file name and the shared X9Parameters block by reference,
        /// so settings go in and results come back through the same struct.
        /// </summary>
        int ax9ReadNsfSitWrite937(string fileName, ref X9Parameters param, ref X9Conversions conversions);
        int ax9SetAll(string fileName, ref X9Parameters param);
        int ax9FindPick(string fileName, ref X9Parameters param);
        int ax9ReturnFindList(string fileName, ref X9Parameters param, ref X9Conversions conversions);
        int ax9Read937WriteCsv(string fileName, ref X9Parameters param, ref X9Parameters2 param2);
        int ax9Read937WriteNsfBlob(string fileName, ref X9Parameters param);
        int ax9Read937Write937(string fileName, ref X9Parameters param, ref X9Parameters2 param2, ref X9Conversions conversions);
        int ax9Read937WriteMal(string fileName, ref X9Parameters param);
        int ax9ReadMalWrite937(string fileName, ref X9Parameters param);
        int ax9Read937Write180(string fileName, ref X9Parameters param);
        /// <summary>
        /// The eight header strings are all ref. Unlike the P/Invoke's StringBuilders they carry no
        /// capacity, so sizing the buffers is left to the implementation.
        /// </summary>
        int ax9HeaderInFile(ref X9Parameters param, string fileName, ref string testFileIndicator, ref string immediateDestinationRouting, ref string immediateOriginRouting, ref string immediateDestinationName, ref string immediateOriginName, ref string fileCreationDate, ref string fileCreationTime, ref string fileIdModifier);
        int ax9Append937(string fileName, ref X9Parameters param);
        int ax9BalanceFile(string fileName, ref X9Parameters param, ref X9Parameters2 param2);
        int ax9TestBalanceFile(string fileName, ref X9Parameters param, ref X9Parameters2 param2);
        int ax9ReturnList(string fileName, ref X9Parameters param, ref X9Conversions conversions);
        int ax9ReturnItem(string fileName, ref X9Parameters param, ref X9Conversions conversions);
        int ax9ReadCsvWrite937(string fileName, ref X9Parameters param, ref X9Parameters2 param2, ref X9Conversions conversions);
        int ax9SplitBundle(string fileName, ref X9Parameters param);
        int ax9SplitCashLetter(string fileName, ref X9Parameters param);
        int ax9Merge(string fileName, ref X9Parameters param);
        int ax9Read937WriteNsfSit(string fileName, ref X9Parameters param);
        int ax9Read937WriteNsfMit(string fileName, ref X9Parameters param);
        int ax9CutterSortEx(string fileName, ref X9Parameters param, ref X9Parameters2 param2);
        int ax9CopyList(string fileName, ref X9Parameters param);
        int ax9CopyItem(string fileName, ref X9Parameters param);
        int ax9DeleteList(string fileName, ref X9Parameters param);
        int ax9DeleteItem(string fileName, ref X9Parameters param);
        int ax9Prepend937(string fileName, ref X9Parameters param);
        int ax9AppendCsv(string fileName, ref X9Parameters param);
        int ax9PrependCsv(string fileName, ref X9Parameters param);
        int ax9GetField(string fileName, ref X9Parameters param);
        int ax9SetField(string fileName, ref X9Parameters param);
        int ax9SelectList937(string fileName, ref X9Parameters param);
        int ax9SelectItem937(string fileName, ref X9Parameters param);
        int ax9SelectItemCsv(string fileName, ref X9Parameters param);
        int ax9SelectListCsv(string fileName, ref X9Parameters param);
        int ax9Sort(string fileName, ref X9Parameters param);
        int ax9DupFileTest(string fileName, string histName, ref X9Parameters param);
        int ax9DupFileTestAdd(string fileName, string histName, ref X9Parameters param);
        int ax9TypeTest(string fileName, ref X9Parameters param, ref X9Conversions conversions);
        int ax9Read937Write937MergeCL(string fileName, ref X9Parameters param, ref X9Parameters2 param2, ref X9Conversions conversions);
        int ax9Read937Write937MergeBU(string fileName, ref X9Parameters param, ref X9Parameters2 param2, ref X9Conversions conversions);
        int ax9Read937Endorse(string fileName, ref X9Parameters param, ref X9Parameters2 param2, ref X9EndorseParameters endorse, ref X9Conversions conversions);
        int ax9Read937WriteSOP(string fileName, ref X9Parameters param);
        int ax9SortPayor(string fileName, ref X9Parameters param);
        int ax9SortBofd(string fileName, ref X9Parameters param);
        int ax9SortBofdAccount(string fileName, ref X9Parameters param);
        int ax9GroupAccount(string fileName, ref X9Parameters param);
        int ax9SortMicr(string fileName, ref X9Parameters param, ref X9MicrSortOrder sort);
        /// <summary>
        /// duplicateCount is in and out; startItem is input only.
        /// </summary>
        int ax9SortDups(string fileName, ref X9Parameters param, ref int duplicateCount, int startItem, ref X9ParametersExtra extra);
        int ax9SortDupsWithoutAmount(string fileName, ref X9Parameters param, ref int duplicateCount, int startItem, ref X9ParametersExtra extra);
        int ax9Read937Write937LimitBU(string fileName, ref X9Parameters param, ref X9Conversions conversions);
        int ax9MergeFiles(string fileName, ref X9Parameters param);
        int ax9NotCorrectablePickList(string fileName, ref X9Parameters param);
        /// <summary>
        /// A plain bool here; the P/Invoke marshals it as a four-byte BOOL.
        /// </summary>
        int x9TraceEnable(bool state, string fileName);
        int ax9TemplateEx(string fileName, string logFileName, ref X9Parameters param, ref X9Parameters2 param2, ref X9Conversions conversions);
        int ax9Verify937WriteNsfBlob(string fileName, int mode, int processes, ref X9Parameters param);
        int ax9NotCorrectablePickListEx(string fileName, ref X9Parameters param, int correctType);
        /// <summary>
        /// p1 and p2 are 64-bit unsigned values that pass straight through.
        /// </summary>
        int ax9SecurityEnableAppsFile(string fileName, int product, string userDefName, ulong p1, ulong p2);
        /// <summary>
        /// Has the parameters of the ax9ExchangeReady4 export; ax9ExchangeReady above matches
        /// ax9ExchangeReady3.
        /// </summary>
        int ax9ExchangeReadyEx(string fileName, ref X9Parameters param, ref X9Parameters2 param2, ref X9ExchangeParameters toughparam);
        /// <summary>
        /// The long counterpart of the double overload; C# picks between them at compile time from
        /// the type of the amount argument.
        /// </summary>
        int ax9ItemsInFile(ref X9Parameters param, string fileName, ref int items, ref int cashletters, ref int records, ref long amount);
        int x9TraceMessage(string traceMessage);
        int x9TraceError(string traceMessage);
        /// <summary>
        /// Drops the P/Invoke's five size arguments, including the one for accountType, so the
        /// implementation decides the buffer sizes.
        /// </summary>
        int ax9AccountParse(ref X9Parameters param, ref string onUs, ref string auxOnUs, ref string account, ref string notAccount, ref int accountType);
        /// <summary>
        /// Has no infoSize; the P/Invoke needs one beside the info buffer.
        /// </summary>
        int ax9GetLicenseAvailability(int product, ref LicAvailability infoType, ref string info);
        int ax9Return(string fileName, ref X9Parameters param, ref X9Conversions conversions);
        /// <summary>
        /// Five ref strings stand in for the P/Invoke's raw pointers, so allocating, reading and
        /// freeing the unmanaged buffers falls to the implementation, not the caller.
        /// </summary>
        int ax9MicrParse(string source, string char_translator, ref string auxOnus, ref string epc, ref string route, ref string onus, ref string amount);
        int ax9ReturnToForward(string fileName, ref X9Parameters param, ref X9Conversions conversions);
        int ax9ReturnToForwardFindList(string fileName, ref X9Parameters param, ref X9Conversions conversions);
        int ax9ReturnToForwardList(string fileName, ref X9Parameters param, ref X9Conversions conversions);
        int ax9ReturnToForwardItem(string fileName, ref X9Parameters param, ref X9Conversions conversions);
        int ax9SortItems(string fileName, ref X9Parameters param);
        /// <summary>
        /// tocCount and pTocData are the values ax9LoadTOC returns by reference, and ax9UnLoadTOC
        /// takes the same handle. nuint is pointer-sized, like the UIntPtr the P/Invokes use.
        /// </summary>
        int ax9GetFieldTOC(string fileName, ref X9Parameters param, int tocCount, nuint pTocData);
        int ax9LoadTOC(string fileName, ref X9Parameters param, ref int tocCount, ref nuint pTocData);
        int ax9UnLoadTOC(nuint hTocData);
        /// <summary>
        /// Shares its five-argument shape with ax9Read937Endorse.
        /// </summary>
        int ax9BadCharCorrection(string fileName, ref X9Parameters param, ref X9Parameters2 param2, ref X9EndorseParameters endorse, ref X9Conversions conversions);
        int ax9SetWorkDir(string workingDir);
        /// <summary>
        /// roamingEnvironment and available are both in and out by reference.
        /// </summary>
        int ax9RoamingUsersAvailable(int product, ref bool roamingEnvironment, ref int available);
        int x9BaseFormat(int inFormat);
    }
}
