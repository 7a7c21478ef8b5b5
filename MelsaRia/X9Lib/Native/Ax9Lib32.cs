/*
 * Binds the 32-bit engine's exports as static extern methods that all resolve through one DLL
 * name, using the default ANSI string marshalling and the platform's default calling convention.
 * Each returns an int status. Plain strings travel in only, as ANSI copies made for the call. Ref
 * structs and ref ints are passed by pointer, so the engine reads settings from, and can write
 * results into, the same X9Parameters and companion structs the caller holds. StringBuilder
 * arguments are buffers whose capacity the caller must set before the call. A 64-bit process
 * cannot load a 32-bit DLL, so these entries are usable only from a 32-bit process.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;
using MelsaRia.Licensing;

namespace MelsaRia.X9Lib.Native
{
    /// <summary>
    /// P/Invoke declarations for the 32-bit native library: the entry points of Ax9Lib64 that
    /// X9LibNative calls, with the same parameters, resolved from the 32-bit DLL.
    /// </summary>
    internal static class Ax9Lib32
    {
        /// <summary>
        /// Every declaration names this file, so the standard DLL search loads it on the first call
        /// to any of them; a missing file surfaces then as DllNotFoundException, not at startup.
        /// </summary>
        private const string DLL = "ax9lib.dll";

        /// <summary>
        /// name is marshalled as an ANSI buffer bounded by the capacity the caller gives the
        /// StringBuilder; the four version parts can come back through the ref ints.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9GetFileVersion([MarshalAs( UnmanagedType.LPStr)] StringBuilder name, ref int major1, ref int major2, ref int minor1, ref int minor2);

        /// <summary>
        /// Takes one more ref int, fileVersion, than ax9GetFileVersion; IX9LibNative's
        /// ax9GetAmplibFileVersionInfo has no such parameter, so its implementation has to supply
        /// that argument itself.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9GetAmplibFileVersionInfo([MarshalAs(UnmanagedType.LPStr)] StringBuilder name, ref int fileVersion, ref int major1, ref int major2, ref int minor1, ref int minor2);

        /// <summary>
        /// The license struct is passed by pointer in its declared layout; IX9LibNative exposes the
        /// same call with an out int array in its place.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9GetLicenseInfo(ref int nExpdate, ref NativeLicData lic);

        [DllImport(DLL)]
        public static extern int ax9GetAmplibLicenseInfo(ref NativeLicData lic);

        /// <summary>
        /// Several exports here carry a suffix (Ex, 3, _3, 4) that the IX9LibNative methods with
        /// the same parameter lists leave off; this one has the parameters of ax9PrintReady.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9PrintReadyEx([MarshalAs(UnmanagedType.LPStr)] string inputFileName, ref X9Parameters param, ref X9Parameters2 param2);

        /// <summary>
        /// No text buffer is passed, so anything returned besides the status has to come back
        /// through param.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9MessageText(int messageNumber, ref X9Parameters param);

        [DllImport(DLL)]
        public static extern int ax9ExchangeReady3([MarshalAs(UnmanagedType.LPStr)] string inputFileName, ref X9Parameters param, ref X9Parameters2 param2);

        /// <summary>
        /// Overloaded with the declaration further down that takes amount as Int64. Both bind to
        /// the same export, and C# chooses between them by the type of the variable passed as
        /// amount, which decides whether the eight bytes at that pointer are read back as a double
        /// or as an integer.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9ItemsInFile(ref X9Parameters param, [MarshalAs(UnmanagedType.LPStr)] string fileName, ref int items, ref int cashLetters, ref int records, ref double amount);

        [DllImport(DLL)]
        public static extern int ax9ReadNsfSitWrite937([MarshalAs(UnmanagedType.LPStr)] string inputFileName, ref X9Parameters param, ref X9Conversions conversions);

        /// <summary>
        /// Most exports from here share the shape file name plus X9Parameters: the name goes in as
        /// ANSI text, and settings and results pass through the one struct.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9SetAll([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param);

        [DllImport(DLL)]
        public static extern int ax9FindPick([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param);

        /// <summary>
        /// X9Conversions rides along as a further ref struct, likewise passed by pointer, so
        /// changes to it are visible to the caller after the call.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9ReturnFindList([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param, ref X9Conversions conversions);

        [DllImport(DLL)]
        public static extern int ax9Read937WriteCsvEx([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param, ref X9Parameters2 param2);

        [DllImport(DLL)]
        public static extern int ax9Read937WriteNsfBlob([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param);

        /// <summary>
        /// IX9LibNative's ax9Read937Write937 has this parameter list; the _3 suffix appears only on
        /// the export.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9Read937Write937_3([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param, ref X9Parameters2 param2, ref X9Conversions conversions);

        [DllImport(DLL)]
        public static extern int ax9ReadMalWrite937([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param);

        [DllImport(DLL)]
        public static extern int ax9Read937WriteMal([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param);

        [DllImport(DLL)]
        public static extern int ax9Read937Write180([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param);

        /// <summary>
        /// Eight StringBuilder outputs with no size arguments: nothing tells the engine how large
        /// each buffer is, so each capacity must already cover what is written into it.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9HeaderInFile(ref X9Parameters param, [MarshalAs(UnmanagedType.LPStr)] string SourceFileName, [MarshalAs(UnmanagedType.LPStr)] StringBuilder testFileIndicator, [MarshalAs(UnmanagedType.LPStr)] StringBuilder immediateDestinationRouting, [MarshalAs(UnmanagedType.LPStr)] StringBuilder immediateOriginRouting, [MarshalAs(UnmanagedType.LPStr)] StringBuilder immediateDestinationName, [MarshalAs(UnmanagedType.LPStr)] StringBuilder immediateOriginName, [MarshalAs(UnmanagedType.LPStr)] StringBuilder fileCreationDate, [MarshalAs(UnmanagedType.LPStr)] StringBuilder fileCreationTime, [MarshalAs(UnmanagedType.LPStr)] StringBuilder fileIdModifier);

        [DllImport(DLL)]
        public static extern int ax9Append937([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param);

        [DllImport(DLL)]
        public static extern int ax9BalanceFileEx([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param, ref X9Parameters2 param2);

        [DllImport(DLL)]
        public static extern int ax9TestBalanceFileEx([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param, ref X9Parameters2 param2);

        [DllImport(DLL)]
        public static extern int ax9ReturnList([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param, ref X9Conversions conversions);

        [DllImport(DLL)]
        public static extern int ax9ReturnItem([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param, ref X9Conversions conversions);

        [DllImport(DLL)]
        public static extern int ax9ReadCsvWrite937Ex([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param, ref X9Parameters2 param2, ref X9Conversions conversions);

        [DllImport(DLL)]
        public static extern int ax9DeleteList([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param);

        [DllImport(DLL)]
        public static extern int ax9DeleteItem([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param);

        [DllImport(DLL)]
        public static extern int ax9CopyList([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param);

        [DllImport(DLL)]
        public static extern int ax9CopyItem([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param);

        [DllImport(DLL)]
        public static extern int ax9TypeTest([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param, ref X9Conversions conversions);

        [DllImport(DLL)]
        public static extern int ax9Read937Write937MergeCLEx([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param, ref X9Parameters2 param2, ref X9Conversions conversions);

        [DllImport(DLL)]
        public static extern int ax9Read937Write937MergeBUEx([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param, ref X9Parameters2 param2, ref X9Conversions conversions);

        [DllImport(DLL)]
        public static extern int ax9GetField([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param);

        /// <summary>
        /// The same five-argument shape as ax9BadCharCorrectionEx below; IX9LibNative names the two
        /// without the Ex.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9Read937EndorseEx([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param, ref X9Parameters2 param2, ref X9EndorseParameters endorse, ref X9Conversions conversions);

        [DllImport(DLL)]
        public static extern int ax9SetField([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param);

        [DllImport(DLL)]
        public static extern int ax9AppendCsv([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param);

        [DllImport(DLL)]
        public static extern int ax9PrependCsv([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param);

        [DllImport(DLL)]
        public static extern int ax9Prepend937([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param);

        [DllImport(DLL)]
        public static extern int ax9Read937WriteSOP([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param);

        [DllImport(DLL)]
        public static extern int ax9SplitBundle([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param);

        [DllImport(DLL)]
        public static extern int ax9SplitCashLetter([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param);

        [DllImport(DLL)]
        public static extern int ax9Merge([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param);

        [DllImport(DLL)]
        public static extern int ax9Read937WriteNsfSit([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param);

        [DllImport(DLL)]
        public static extern int ax9Read937WriteNsfMit([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param);

        [DllImport(DLL)]
        public static extern int ax9CutterSortEx([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param, ref X9Parameters2 param2);

        [DllImport(DLL)]
        public static extern int ax9SelectList937([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param);

        [DllImport(DLL)]
        public static extern int ax9SelectItem937([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param);

        [DllImport(DLL)]
        public static extern int ax9SelectItemCsv([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param);

        [DllImport(DLL)]
        public static extern int ax9SelectListCsv([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param);

        [DllImport(DLL)]
        public static extern int ax9Sort([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param);

        [DllImport(DLL)]
        public static extern int ax9SortPayor([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param);

        [DllImport(DLL)]
        public static extern int ax9SortBofd([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param);

        [DllImport(DLL)]
        public static extern int ax9SortBofdAccount([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param);

        [DllImport(DLL)]
        public static extern int ax9GroupAccount([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param);

        /// <summary>
        /// The sort order travels as its own ref struct beside the parameter block.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9SortMicr([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param, ref X9MicrSortOrder sort);

        /// <summary>
        /// duplicateCount is passed by pointer and can be updated; startItem goes by value.
        /// ax9SortDupsWithoutAmount below has the identical signature.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9SortDups([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param, ref int duplicateCount, int startItem, ref X9ParametersExtra extra);

        [DllImport(DLL)]
        public static extern int ax9SortDupsWithoutAmount([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param, ref int duplicateCount, int startItem, ref X9ParametersExtra extra);

        [DllImport(DLL)]
        public static extern int ax9Read937Write937LimitBU([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param, ref X9Conversions conversions);

        [DllImport(DLL)]
        public static extern int ax9MergeFiles([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param);

        [DllImport(DLL)]
        public static extern int ax9NotCorrectablePickList([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param);

        /// <summary>
        /// UnmanagedType.Bool makes state a four-byte Win32 BOOL, nonzero for true.
        /// </summary>
        [DllImport(DLL)]
        public static extern int x9TraceEnable([MarshalAs(UnmanagedType.Bool)] bool state, [MarshalAs(UnmanagedType.LPStr)] string fileName);

        /// <summary>
        /// Takes two ANSI paths, a file and a log file, ahead of the three ref structs.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9TemplateEx([MarshalAs(UnmanagedType.LPStr)] string fileName, [MarshalAs(UnmanagedType.LPStr)] string logFileName, ref X9Parameters param, ref X9Parameters2 param2, ref X9Conversions conversions);

        /// <summary>
        /// mode and processes go by value and are never written back.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9Verify937WriteNsfBlob([MarshalAs(UnmanagedType.LPStr)] string fileName, int mode, int processes, ref X9Parameters param);

        [DllImport(DLL)]
        public static extern int ax9NotCorrectablePickListEx([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param, int correctType);

        /// <summary>
        /// p1 and p2 are 64-bit unsigned values passed by value, even in this 32-bit process.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9SecurityEnableAppsFile([MarshalAs(UnmanagedType.LPStr)] string fileName, int product, [MarshalAs(UnmanagedType.LPStr)] string userDefName, ulong p1, ulong p2);

        /// <summary>
        /// Each StringBuilder is followed by an int giving its size, and accountType is paired with
        /// nSizeAccountType. IX9LibNative's version has none of these sizes, so its implementation
        /// supplies them and has to keep each no larger than the buffer it describes.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9AccountParse(ref X9Parameters param, [MarshalAs(UnmanagedType.LPStr)] StringBuilder onusField, int nSizeOnus, [MarshalAs(UnmanagedType.LPStr)] StringBuilder auxOnusField, int nSizeAux, [MarshalAs(UnmanagedType.LPStr)] StringBuilder accountField, int nSizeAccount, [MarshalAs(UnmanagedType.LPStr)] StringBuilder notAccountField, int nSizeNotAccount, ref int accountType, int nSizeAccountType);

        /// <summary>
        /// infoSize goes with the info buffer; IX9LibNative takes info as ref string with no size.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9GetLicenseAvailability(int product, ref LicAvailability infoType, int infoSize, [MarshalAs(UnmanagedType.LPStr)] StringBuilder info);

        /// <summary>
        /// histName is a second ANSI path; ax9DupFileTestAdd below takes the same arguments.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9DupFileTest([MarshalAs(UnmanagedType.LPStr)] string fileName, [MarshalAs(UnmanagedType.LPStr)] string histName, ref X9Parameters param);

        [DllImport(DLL)]
        public static extern int ax9DupFileTestAdd([MarshalAs(UnmanagedType.LPStr)] string fileName, [MarshalAs(UnmanagedType.LPStr)] string histName, ref X9Parameters param);

        /// <summary>
        /// Has the parameters of IX9LibNative's ax9ExchangeReadyEx, while IX9LibNative's
        /// ax9ExchangeReady matches ax9ExchangeReady3 above.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9ExchangeReady4([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param, ref X9Parameters2 param2, ref X9ExchangeParameters toughparam);

        /// <summary>
        /// The Int64 counterpart of the earlier overload; IX9LibNative mirrors the pair with double
        /// and long.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9ItemsInFile(ref X9Parameters param, [MarshalAs(UnmanagedType.LPStr)] string fileName, ref int items, ref int cashletters, ref int records, ref Int64 amount);

        /// <summary>
        /// Trace text is converted to an ANSI copy for the call and never written back.
        /// </summary>
        [DllImport(DLL)]
        public static extern int x9TraceMessage([MarshalAs(UnmanagedType.LPStr)] string traceMessage);

        [DllImport(DLL)]
        public static extern int x9TraceError([MarshalAs(UnmanagedType.LPStr)] string traceMessage);

        [DllImport(DLL)]
        public static extern int ax9Return([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param, ref X9Conversions conversions);

        /// <summary>
        /// The five outputs are raw pointers: the marshaller neither allocates nor copies for them.
        /// The caller must provide unmanaged buffers, keep them alive through the call, then read
        /// and free them. IX9LibNative exposes them as ref strings.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9MicrParse([MarshalAs(UnmanagedType.LPStr)] string source, [MarshalAs(UnmanagedType.LPStr)] string char_translator, System.IntPtr auxOnus, System.IntPtr epc, System.IntPtr route, System.IntPtr onus, System.IntPtr amount);

        /// <summary>
        /// The four ReturnToForward exports share one signature, mirrored one for one in
        /// IX9LibNative.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9ReturnToForwardFindList([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param, ref X9Conversions conversions);

        [DllImport(DLL)]
        public static extern int ax9ReturnToForwardList([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param, ref X9Conversions conversions);

        [DllImport(DLL)]
        public static extern int ax9ReturnToForwardItem([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param, ref X9Conversions conversions);

        [DllImport(DLL)]
        public static extern int ax9ReturnToForward([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param, ref X9Conversions conversions);

        [DllImport(DLL)]
        public static extern int ax9SortItems([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param);

        /// <summary>
        /// ax9LoadTOC below returns a count and a pointer-sized handle by reference, and this call
        /// and ax9UnLoadTOC take those values back by value. UIntPtr is four bytes in a 32-bit
        /// process.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9GetFieldTOC([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param, int tocCount, UIntPtr hTocData);

        [DllImport(DLL)]
        public static extern int ax9LoadTOC([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param, ref int tocCount, ref UIntPtr hTocData);

        [DllImport(DLL)]
        public static extern int ax9UnLoadTOC(UIntPtr hTocData);

        [DllImport(DLL)]
        public static extern int ax9BadCharCorrectionEx([MarshalAs(UnmanagedType.LPStr)] string fileName, ref X9Parameters param, ref X9Parameters2 param2, ref X9EndorseParameters endorse, ref X9Conversions conversions);

        /// <summary>
        /// workDir goes as an ANSI copy; characters outside the system code page do not survive
        /// that conversion, which matters for directory paths.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9SetWorkDir([MarshalAs(UnmanagedType.LPStr)] string workDir);

        /// <summary>
        /// bRoamingEnvironment is marshalled by pointer as a four-byte BOOL, so the engine can set
        /// it along with nAvailable.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9RoamingUsersAvailable(int nProductCode, [MarshalAs(UnmanagedType.Bool)] ref bool bRoamingEnvironment, ref int nAvailable);

        /// <summary>
        /// Plain int in and int out; nothing is marshalled beyond the two values.
        /// </summary>
        [DllImport(DLL)]
        public static extern int x9BaseFormat(int inFormat);
    }
}
