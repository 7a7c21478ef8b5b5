/*
 * Declares the managed bindings to one native library. Each method is an extern DllImport bound to
 * the library named in DLL, so a call goes straight to the native export of the same name and
 * hands back its int result unchanged. Data travels through parameter structs passed by ref, such
 * as X9Parameters, X9Parameters2 and X9Conversions, which the caller fills before the call and
 * reads after it. Text comes back through StringBuilder or IntPtr buffers, and counts come back
 * through ref numbers. No state is kept here. The only hand-off the signatures show is the UIntPtr
 * table handle that ax9LoadTOC writes and ax9GetFieldTOC and ax9UnLoadTOC take.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;
using MelsaRia.Licensing;

namespace MelsaRia.X9Lib.Native
{
	/// <summary>
	/// Being internal and static, the bindings can only be called from this assembly and are never
	/// instantiated. Callers reach the native code through these methods directly.
	/// </summary>
	internal static class Ax9Lib64
	{
		/// <summary>
		/// The runtime resolves this library name on the first call to any method below, not when
		/// the class loads. If the library can't be found, that call throws DllNotFoundException.
		/// If one export is missing, only calls to that method throw EntryPointNotFoundException.
		/// </summary>
		private const string DLL = "ax9lib64.dll";



		// Version and licensing input

		[DllImport(DLL)]
		public static extern int ax9GetFileVersion(
            [MarshalAs( UnmanagedType.LPStr)] StringBuilder name,
            ref int major1, ref int major2, ref int minor1, ref int minor2);



        /// <summary>
        /// Returns the same four version parts as ax9GetFileVersion plus fileVersion, all through
        /// ref ints that the native side overwrites. The name argument is a StringBuilder rather
        /// than a string so the native code can write into it. Its Capacity must be set before the
        /// call, because the marshaller sizes the native buffer from it.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9GetAmplibFileVersionInfo(
            [MarshalAs(UnmanagedType.LPStr)] StringBuilder name,
            ref int fileVersion,
            ref int major1, ref int major2, ref int minor1, ref int minor2
        );


        /// <summary>
        /// Both arguments are written by the native side. NativeLicData is copied in and out by its
        /// managed layout, so that layout has to match the native struct field for field, or later
        /// fields are read at the wrong offsets.
        /// </summary>
        [DllImport(DLL)]
		public static extern int ax9GetLicenseInfo(
			ref int nExpdate,
			ref NativeLicData lic
		);


        /// <summary>
        /// Takes only the NativeLicData struct, with no expiry int as in ax9GetLicenseInfo.
        /// Whatever the native code writes there is visible to the caller after return.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9GetAmplibLicenseInfo(
            ref NativeLicData lic
        );







        /// <summary>
        /// The file name is a plain string marshalled as LPStr. It is converted to the system ANSI
        /// code page for this call only and can't carry text back. The param struct goes by ref, so
        /// settings placed in it reach the native code and any changes it makes are seen after the
        /// call.
        /// </summary>
        [DllImport(DLL)]
		public static extern int ax9PrintReady(
			[MarshalAs(UnmanagedType.LPStr)] string inputFileName,
			ref X9Parameters param
        );

		/// <summary>
		/// The Ex form of ax9PrintReady passes a second struct, X9Parameters2, alongside
		/// X9Parameters. Both are passed by reference and must be filled as the native side expects
		/// before the call.
		/// </summary>
		[DllImport(DLL)]
		public static extern int ax9PrintReadyEx(
			[MarshalAs(UnmanagedType.LPStr)] string inputFileName,
			ref X9Parameters param,
			ref X9Parameters2 param2
        );



		// Utility functions

		[DllImport(DLL)]
		public static extern int ax9MessageText(
			int messageNumber,
			ref X9Parameters param
        );






		// Many file conversions

		[DllImport(DLL)]
		public static extern int ax9ExchangeReady3(
			[MarshalAs(UnmanagedType.LPStr)] string inputFileName,
			ref X9Parameters param,
			ref X9Parameters2 param2
        );





        /// <summary>
        /// Unlike most bindings here, param comes before the file name. This overload receives the
        /// amount as a double. The one declared further down takes an Int64 for the same position,
        /// and the compiler picks between them from the type of the variable passed as amount.
        /// </summary>
        [DllImport(DLL)]
		public static extern int ax9ItemsInFile(
			ref X9Parameters param,
			[MarshalAs(UnmanagedType.LPStr)] string fileName,
			ref int items,
			ref int cashLetters,
			ref int records,
			ref double amount
        );


		/// <summary>
		/// A third by-ref struct, X9Conversions, joins the usual pair of file name and
		/// X9Parameters. This pattern repeats in the list, item, return and type-test bindings
		/// below.
		/// </summary>
		[DllImport(DLL)]
		public static extern int ax9ReadNsfSitWrite937(
			[MarshalAs(UnmanagedType.LPStr)] string inputFileName,
			ref X9Parameters param,
			ref X9Conversions conversions
        );


		/// <summary>
		/// Has the same two-argument shape as most of the bindings below: an input path marshalled
		/// one way and a shared X9Parameters struct that carries options in and results out.
		/// </summary>
		[DllImport(DLL)]
		public static extern int ax9SetAll(
			[MarshalAs(UnmanagedType.LPStr)] string fileName,
			ref X9Parameters param
        );


		[DllImport(DLL)]
		public static extern int ax9FindPick(
			[MarshalAs(UnmanagedType.LPStr)] string fileName,
			ref X9Parameters param
        );


		/// <summary>
		/// Takes the file name, param and conversions in the same order as ax9ReturnList and
		/// ax9ReturnItem further down. The three can therefore share one filled set of structs.
		/// </summary>
		[DllImport(DLL)]
		public static extern int ax9ReturnFindList(
			[MarshalAs(UnmanagedType.LPStr)] string fileName,
			ref X9Parameters param,
			ref X9Conversions conversions
        );



        [DllImport(DLL)]
        public static extern int ax9Read937WriteCsvEx(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param,
            ref X9Parameters2 param2
        );

        [DllImport(DLL)]
        public static extern int ax9Read937WriteNsfBlob(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param
        );

        /// <summary>
        /// Passes all three parameter structs by ref in the order param, param2, conversions.
        /// ax9ReadCsvWrite937Ex and both merge bindings use the same order, so the argument order
        /// must match it exactly.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9Read937Write937_3(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param,
            ref X9Parameters2 param2,
            ref X9Conversions conversions
        );

        [DllImport(DLL)]
        public static extern int ax9ReadMalWrite937(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param
        );

        [DllImport(DLL)]
        public static extern int ax9Read937WriteMal(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param
        );

        [DllImport(DLL)]
        public static extern int ax9Read937Write180(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param
        );

        /// <summary>
        /// Eight StringBuilder buffers receive header text from the native side. Each is marshalled
        /// as an ANSI buffer sized from its own Capacity. A builder left at a small default
        /// capacity gives the native code little room, so set each capacity to the longest text
        /// expected before calling.
        /// </summary>
        [DllImport(DLL)]
		public static extern int ax9HeaderInFile(
			ref X9Parameters param,
			[MarshalAs(UnmanagedType.LPStr)] string SourceFileName,
			[MarshalAs(UnmanagedType.LPStr)] StringBuilder testFileIndicator,
			[MarshalAs(UnmanagedType.LPStr)] StringBuilder immediateDestinationRouting,
			[MarshalAs(UnmanagedType.LPStr)] StringBuilder immediateOriginRouting,
			[MarshalAs(UnmanagedType.LPStr)] StringBuilder immediateDestinationName,
			[MarshalAs(UnmanagedType.LPStr)] StringBuilder immediateOriginName,
			[MarshalAs(UnmanagedType.LPStr)] StringBuilder fileCreationDate,
			[MarshalAs(UnmanagedType.LPStr)] StringBuilder fileCreationTime,
			[MarshalAs(UnmanagedType.LPStr)] StringBuilder fileIdModifier
        );

        [DllImport(DLL)]
        public static extern int ax9Append937(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param
        );

        /// <summary>
        /// ax9BalanceFileEx and ax9TestBalanceFileEx share one signature, so the same filled param
        /// and param2 can be passed to either.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9BalanceFileEx(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param,
            ref X9Parameters2 param2
        );

        [DllImport(DLL)]
        public static extern int ax9TestBalanceFileEx(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param,
            ref X9Parameters2 param2
        );

        [DllImport(DLL)]
        public static extern int ax9ReturnList(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param,
            ref X9Conversions conversions
        );

        [DllImport(DLL)]
        public static extern int ax9ReturnItem(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param,
            ref X9Conversions conversions
        );


        [DllImport(DLL)]
        public static extern int ax9ReadCsvWrite937Ex(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param,
            ref X9Parameters2 param2,
            ref X9Conversions conversions
        );

        [DllImport(DLL)]
        public static extern int ax9DeleteList(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param
        );

        [DllImport(DLL)]
        public static extern int ax9DeleteItem(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param
        );

        [DllImport(DLL)]
        public static extern int ax9CopyList(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param
        );

        [DllImport(DLL)]
        public static extern int ax9CopyItem(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param
        );

        [DllImport(DLL)]
        public static extern int ax9TypeTest(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param,
            ref X9Conversions conversions
        );

        [DllImport(DLL)]
        public static extern int ax9Read937Write937MergeCLEx(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param,
            ref X9Parameters2 param2,
            ref X9Conversions conversions
        );

        [DllImport(DLL)]
        public static extern int ax9Read937Write937MergeBUEx(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param,
            ref X9Parameters2 param2,
            ref X9Conversions conversions
        );

        [DllImport(DLL)]
        public static extern int ax9GetField(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param
        );

        /// <summary>
        /// This is the only binding besides ax9BadCharCorrectionEx that takes X9EndorseParameters.
        /// It comes between param2 and conversions, making five arguments in total.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9Read937EndorseEx(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param,
            ref X9Parameters2 param2,
            ref X9EndorseParameters endorse,
            ref X9Conversions conversions
        );

        [DllImport(DLL)]
        public static extern int ax9SetField(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param
        );

        [DllImport(DLL)]
        public static extern int ax9AppendCsv(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param
        );

        [DllImport(DLL)]
        public static extern int ax9PrependCsv(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param
        );

        [DllImport(DLL)]
        public static extern int ax9Prepend937(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param
        );

        [DllImport(DLL)]
        public static extern int ax9Read937WriteSOP(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param
        );

        [DllImport(DLL)]
        public static extern int ax9SplitBundle(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param
        );

        [DllImport(DLL)]
        public static extern int ax9SplitCashLetter(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param
        );

        [DllImport(DLL)]
        public static extern int ax9Merge(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param
        );

        [DllImport(DLL)]
        public static extern int ax9Read937WriteNsfSit(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param
        );

        [DllImport(DLL)]
        public static extern int ax9Read937WriteNsfMit(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param
        );

        /// <summary>
        /// Like the other Ex bindings, it takes X9Parameters2 as a separate by-ref argument after
        /// X9Parameters rather than inside it.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9CutterSortEx(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param,
            ref X9Parameters2 param2
        );

        [DllImport(DLL)]
        public static extern int ax9SelectList937(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param
        );

        [DllImport(DLL)]
        public static extern int ax9SelectItem937(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param
        );

        [DllImport(DLL)]
        public static extern int ax9SelectItemCsv(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param
        );

        [DllImport(DLL)]
        public static extern int ax9SelectListCsv(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param
        );

        [DllImport(DLL)]
        public static extern int ax9Sort(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param
        );

        [DllImport(DLL)]
        public static extern int ax9SortPayor(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param
        );

        [DllImport(DLL)]
        public static extern int ax9SortBofd(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param
        );

        [DllImport(DLL)]
        public static extern int ax9SortBofdAccount(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param
        );

        [DllImport(DLL)]
        public static extern int ax9GroupAccount(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param
        );

        /// <summary>
        /// Takes an X9MicrSortOrder struct by ref in addition to the usual pair. The sort options
        /// therefore live in that struct and not in X9Parameters.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9SortMicr(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param,
            ref X9MicrSortOrder sort
        );

        /// <summary>
        /// duplicateCount is a ref int the native side writes. startItem is passed by value, so
        /// changes the native code makes to it are never seen. The X9ParametersExtra struct is by
        /// ref and comes last.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9SortDups(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param,
            ref int duplicateCount,
            int startItem,
            ref X9ParametersExtra extra
        );

        /// <summary>
        /// Has the same signature as ax9SortDups, so the same variables can be passed to either.
        /// Only the native entry point differs.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9SortDupsWithoutAmount(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param,
            ref int duplicateCount,
            int startItem,
            ref X9ParametersExtra extra
        );

        [DllImport(DLL)]
        public static extern int ax9Read937Write937LimitBU(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param,
            ref X9Conversions conversions
        );

        [DllImport(DLL)]
        public static extern int ax9MergeFiles(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param
        );

        [DllImport(DLL)]
        public static extern int ax9NotCorrectablePickList(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param
        );

        /// <summary>
        /// The bool is marshalled as a four-byte Win32 BOOL, so true arrives as a nonzero int. The
        /// file name is input only.
        /// </summary>
        [DllImport(DLL)]
        public static extern int x9TraceEnable(
            [MarshalAs(UnmanagedType.Bool)] bool state,
            [MarshalAs(UnmanagedType.LPStr)] string fileName
        );

        /// <summary>
        /// Takes two input paths, fileName and logFileName, followed by the three parameter structs
        /// in the usual order. Both strings are converted to ANSI and are read-only to the native
        /// side.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9TemplateEx(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            [MarshalAs(UnmanagedType.LPStr)] string logFileName,
            ref X9Parameters param,
            ref X9Parameters2 param2,
            ref X9Conversions conversions
        );

        /// <summary>
        /// mode and processes are plain ints passed by value between the file name and param. The
        /// native side receives copies and can't change the caller's values.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9Verify937WriteNsfBlob(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            int mode,
            int processes,
            ref X9Parameters param
        );

        /// <summary>
        /// Extends ax9NotCorrectablePickList with a correctType int passed by value as the last
        /// argument, after the by-ref param.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9NotCorrectablePickListEx(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param,
            int correctType
        );

        /// <summary>
        /// p1 and p2 are unsigned 64-bit values passed by value. product and userDefName pass an
        /// int and an ANSI input string.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9SecurityEnableAppsFile(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            int product,
            [MarshalAs(UnmanagedType.LPStr)] string userDefName,
            ulong p1,
            ulong p2
        );

        /// <summary>
        /// Each StringBuilder is followed by an int size. The pair should agree: for example, an
        /// onusField with Capacity 32 goes with nSizeOnus 32. accountType is a ref int that the
        /// native side writes, and nSizeAccountType follows it.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9AccountParse(
            ref X9Parameters param,
            [MarshalAs(UnmanagedType.LPStr)] StringBuilder onusField,
            int nSizeOnus,
            [MarshalAs(UnmanagedType.LPStr)] StringBuilder auxOnusField,
            int nSizeAux,
            [MarshalAs(UnmanagedType.LPStr)] StringBuilder accountField,
            int nSizeAccount,
            [MarshalAs(UnmanagedType.LPStr)] StringBuilder notAccountField,
            int nSizeNotAccount,
            ref int accountType,
            int nSizeAccountType
        );

        /// <summary>
        /// infoType is a LicAvailability struct passed by ref. infoSize goes with the info
        /// StringBuilder after it, so the size passed should match that builder's Capacity.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9GetLicenseAvailability(
            int product,
            ref LicAvailability infoType,
            int infoSize,
            [MarshalAs(UnmanagedType.LPStr)] StringBuilder info
        );

        /// <summary>
        /// Takes two input paths, the file under test and histName, then param. ax9DupFileTestAdd
        /// below has exactly the same signature.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9DupFileTest(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            [MarshalAs(UnmanagedType.LPStr)] string histName,
            ref X9Parameters param
        );

        [DllImport(DLL)]
        public static extern int ax9DupFileTestAdd(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            [MarshalAs(UnmanagedType.LPStr)] string histName,
            ref X9Parameters param
        );

        /// <summary>
        /// Adds a fourth struct, X9ExchangeParameters, after param and param2. The two-struct
        /// ax9ExchangeReady3 declared earlier lacks it.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9ExchangeReady4(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param,
            ref X9Parameters2 param2,
            ref X9ExchangeParameters toughparam
        );

        /// <summary>
        /// This overload binds the same export name as the earlier ax9ItemsInFile but receives the
        /// amount as a 64-bit integer instead of a double. It is chosen when the caller passes a
        /// ref long.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9ItemsInFile(
            ref X9Parameters param,
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref int items,
            ref int cashletters,
            ref int records,
            ref Int64 amount
        );

        /// <summary>
        /// Sends one ANSI input string to the native side, which returns an int. x9TraceError below
        /// has the same shape.
        /// </summary>
        [DllImport(DLL)]
        public static extern int x9TraceMessage(
            [MarshalAs(UnmanagedType.LPStr)] string traceMessage
        );

        [DllImport(DLL)]
        public static extern int x9TraceError(
            [MarshalAs(UnmanagedType.LPStr)] string traceMessage
        );

        [DllImport(DLL)]
        public static extern int ax9Return(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param,
            ref X9Conversions conversions
        );

        /// <summary>
        /// Returns five parsed parts through StringBuilder buffers that the marshaller sizes from
        /// each Capacity. source and char_translator are input-only ANSI strings.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9MicrParseold(
            [MarshalAs(UnmanagedType.LPStr)] string source,
            [MarshalAs(UnmanagedType.LPStr)] string char_translator,
            [MarshalAs(UnmanagedType.LPStr)] StringBuilder auxOnus,
            [MarshalAs(UnmanagedType.LPStr)] StringBuilder epc,
            [MarshalAs(UnmanagedType.LPStr)] StringBuilder route,
            [MarshalAs(UnmanagedType.LPStr)] StringBuilder onus,
            [MarshalAs(UnmanagedType.LPStr)] StringBuilder amount
        );

        /// <summary>
        /// Declares the same parameter list as ax9MicrParseold, but the five outputs are raw IntPtr
        /// addresses. The marshaller allocates and copies nothing for them, so the caller must
        /// supply unmanaged buffers large enough for each part, read them back, for example with
        /// Marshal.PtrToStringAnsi, and free them itself.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9MicrParse(
            [MarshalAs(UnmanagedType.LPStr)] string source,
            [MarshalAs(UnmanagedType.LPStr)] string char_translator,
            System.IntPtr auxOnus,
            System.IntPtr epc,
            System.IntPtr route,
            System.IntPtr onus,
            System.IntPtr amount
        );

        [DllImport(DLL)]
        public static extern int ax9ReturnToForwardFindList(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param,
            ref X9Conversions conversions
        );

        [DllImport(DLL)]
        public static extern int ax9ReturnToForwardList(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param,
            ref X9Conversions conversions
        );

        [DllImport(DLL)]
        public static extern int ax9ReturnToForwardItem(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param,
            ref X9Conversions conversions
        );

        [DllImport(DLL)]
        public static extern int ax9ReturnToForward(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param,
            ref X9Conversions conversions
        );

        [DllImport(DLL)]
        public static extern int ax9SortItems(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param
        );

        /// <summary>
        /// tocCount and hTocData are both passed by value. The native side therefore reads the
        /// handle and count supplied by the caller but can't replace them.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9GetFieldTOC(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param,
            int tocCount,
            UIntPtr hTocData
        );

        /// <summary>
        /// Both tocCount and hTocData are by ref, so the native side writes a count and a handle
        /// into the caller's variables. The runtime doesn't track or release that handle: the
        /// caller must keep it and hand it to ax9GetFieldTOC and ax9UnLoadTOC.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9LoadTOC(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param,
            ref int tocCount,
            ref UIntPtr hTocData
        );

        /// <summary>
        /// Takes the handle by value and nothing else. After this call the caller still holds the
        /// same UIntPtr value, and the runtime does not clear it.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9UnLoadTOC(
            UIntPtr hTocData
        );

        /// <summary>
        /// Has the same five-argument shape and order as ax9Read937EndorseEx, including
        /// X9EndorseParameters before conversions.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9BadCharCorrectionEx(
            [MarshalAs(UnmanagedType.LPStr)] string fileName,
            ref X9Parameters param,
            ref X9Parameters2 param2,
            ref X9EndorseParameters endorse,
            ref X9Conversions conversions
        );

        /// <summary>
        /// The directory path is the only argument, passed as an ANSI input string. The native side
        /// returns an int.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9SetWorkDir(
            [MarshalAs(UnmanagedType.LPStr)] string workDir
        );

        /// <summary>
        /// bRoamingEnvironment is a ref bool marshalled as a four-byte BOOL in both directions. Any
        /// nonzero value the native side writes reads back as true. nAvailable is a ref int that
        /// the native side also writes.
        /// </summary>
        [DllImport(DLL)]
        public static extern int ax9RoamingUsersAvailable(
            int nProductCode,
            [MarshalAs(UnmanagedType.Bool)] ref bool bRoamingEnvironment,
            ref int nAvailable
        );

        /// <summary>
        /// Takes one int by value and returns an int, with no structs or buffers involved.
        /// </summary>
        [DllImport(DLL)]
        public static extern int x9BaseFormat(
            int inFormat
        );
    }
}
