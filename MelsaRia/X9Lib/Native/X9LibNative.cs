/*
 * Routes each SDK operation to one of two native bindings, Ax9Lib64 or Ax9Lib32, choosing by the
 * pointer size of the running process through Is64. Most methods are thin pass-throughs: file
 * names go by value, parameter structs go by reference so the native side can update them, and the
 * native integer code comes back unchanged for callers to compare with Success. A few methods
 * marshal text through StringBuilder buffers or unmanaged memory and copy it back into ref
 * strings. The two license methods turn a native struct into a 32-entry array. Several wrappers
 * call a native entry point whose name differs from their own, with an Ex, 3, 4 or _3 suffix. A
 * table-of-contents handle from ax9LoadTOC is meant to be passed to ax9GetFieldTOC and then
 * released with ax9UnLoadTOC.
 */
using System;
using System.Text;
using System.Runtime.InteropServices;
using MelsaRia.Tools;
using MelsaRia.Licensing;

namespace MelsaRia.X9Lib.Native
{
    /// <summary>
    /// Maps all the native SDK library calls into C# with appropriate prototypes.
    /// Contains two instances of the native library class - Ax9Lib32 for 32-bit environments and
    /// Ax9Lib64 for 64-bit environments. All the native library calls are wrapped in a call which
    /// selects the native library class based on the program environment.
    /// </summary>
    internal class X9LibNative : IX9LibNative
    {
        /// <summary>Return value for success</summary>
        public const int Success = 0;
        /// <summary>Return value for error, possibly general, possibly specific error</summary>
        public const int Error = 1;



        /// <summary>
        /// Returns the DLL version information of the main SDK library.
        /// </summary>
        /// <returns>Zero (0) for success, One (1) for error.</returns>
        public int ax9GetFileVersion(ref string name, ref int major1, ref int major2, ref int minor1, ref int minor2)
        {
            // The Error default is overwritten by whichever branch runs, so the value returned is
            // the native library's own code; Error comes back only if neither assignment happens,
            // which the if/else never allows short of an exception.
            int i_ret = X9LibNative.Error;
            // Declared without a value because InitStr assigns it through its out parameter before
            // the native call can use it.
            StringBuilder sbName;

            // The name buffer is sized to 128 characters for the native call to fill. It is copied
            // back into the string whether or not the call succeeded.
            axString.InitStr(Global.Max128, ref name, out sbName);
            if (this.Is64())
            {
                // The StringBuilder travels as a writable buffer, while the four version parts
                // come back through the ref ints, which keep the caller's earlier values if the
                // native side does not write them.
                i_ret = Ax9Lib64.ax9GetFileVersion(sbName, ref major1, ref major2, ref minor1, ref minor2);

            }
            else
            {
                // The 32-bit branch passes exactly the same arguments in the same order; the two
                // branches may differ only in the class they call.
                i_ret = Ax9Lib32.ax9GetFileVersion(sbName, ref major1, ref major2, ref minor1, ref minor2);
            }
            // The name is copied back even on error, so the caller can receive an empty or partial
            // value.
            name = sbName.ToString();
            // Unlike ax9GetAmplibFileVersionInfo, this method never clears the four version parts,
            // so on failure they hold whatever the caller passed in or the native side left there.
            return (i_ret);
        }

        /// <summary>
        /// Returns the DLL version information of the amplib library.
        /// </summary>
        /// <returns>Zero (0) for success, One (1) for error.</returns>
        public int ax9GetAmplibFileVersionInfo(ref string name, ref int major1, ref int major2, ref int minor1, ref int minor2)
        {
            // Same Error default as every wrapper; it is always replaced by the branch that runs.
            int i_ret = X9LibNative.Error;
            // All outputs are reset first, so on failure the caller sees zeros and an empty name
            // rather than its earlier values.
            major1 = 0;
            major2 = 0;
            minor1 = 0;
            minor2 = 0;
            name = "";
            // Filled by InitStr below, after name has been cleared to an empty string.
            StringBuilder sbName;
            // The native call reports this extra value, but it is not returned to the caller.
            int fileVersion = 0;

            // The buffer gets the same Global.Max128 capacity as in ax9GetFileVersion, so both
            // version methods return names of at most that length.
            axString.InitStr(Global.Max128, ref name, out sbName);
            if (this.Is64())
            {
                // In the native argument order fileVersion comes straight after the buffer and
                // before major1; moving it would shift every version value into the wrong output.
                i_ret = Ax9Lib64.ax9GetAmplibFileVersionInfo(sbName, ref fileVersion, ref major1, ref major2, ref minor1, ref minor2);

            }
            else
            {
                i_ret = Ax9Lib32.ax9GetAmplibFileVersionInfo(sbName, ref fileVersion, ref major1, ref major2, ref minor1, ref minor2);
            }
            // Copied back whatever i_ret holds, like the version parts, which the native side may
            // or may not have written on failure.
            name = sbName.ToString();
            return (i_ret);
        }

        /// <summary>
        /// Returns licensing information from the main SDK library.
        /// </summary>
        /// <returns>Zero (0) for success, One (1) for error.</returns>
        public int ax9GetLicenseInfo(ref int expirationDate, out int[] LicData)
        {
            // Same Error default; only the Success comparison below decides whether LicData gets
            // built.
            int i_ret = X9LibNative.Error;
            // An out parameter must be assigned on every path, and null is the value callers get
            // whenever the native call fails.
            LicData = null;
            NativeLicData pLicData;
            // The struct is created and initialised before the call so the native side writes into
            // a prepared layout.
            pLicData = new NativeLicData();
            pLicData.Init();


            if (this.Is64())
            {
                // expirationDate is passed straight through by reference and is never reset here,
                // so on error it keeps whatever value the caller or the native side left in it.
                i_ret = Ax9Lib64.ax9GetLicenseInfo(ref expirationDate, ref pLicData);

            }
            else
            {
                i_ret = Ax9Lib32.ax9GetLicenseInfo(ref expirationDate, ref pLicData);
            }
            // Only an exact Success (0) builds the array; any other code, including values other
            // than 1, leaves LicData null.
            if (i_ret == X9LibNative.Success)
            {
                // The array is built only on success and holds 32 entries; on error the out
                // parameter stays null.
                LicData = new int[32];
                // CopyStructToArray receives an array already sized to 32, so the number of
                // entries callers can index is fixed by that allocation.
                pLicData.CopyStructToArray(ref LicData);
            }

            return (i_ret);

        }
        /// <summary>
        /// Returns licensing information from the amplib library.
        /// </summary>
        /// <returns>Zero (0) for success, One (1) for error.</returns>
        public int ax9GetAmplibLicenseInfo(out int[] LicData)
        {
            // Same Error default, replaced by the native code from whichever branch runs.
            int i_ret = X9LibNative.Error;
            LicData = null;
            NativeLicData data;
            // A fresh struct on every call, so nothing from an earlier license query carries into
            // this one.
            data = new NativeLicData();
            data.Init();


            if (this.Is64())
            {
                // Unlike ax9GetLicenseInfo there is no expiration date output here; the struct is
                // the only data exchanged with the native side.
                i_ret = Ax9Lib64.ax9GetAmplibLicenseInfo(ref data);

            }
            else
            {
                i_ret = Ax9Lib32.ax9GetAmplibLicenseInfo(ref data);
            }
            // As in ax9GetLicenseInfo, only an exact Success code leads to a populated 32-entry
            // array.
            if (i_ret == X9LibNative.Success)
            {
                // LicData is left null on error, so callers must check the return code before
                // indexing.
                LicData = new int[32];
                // The struct is copied into the array only after a successful call, so LicData
                // never reflects an uninitialised native layout.
                data.CopyStructToArray(ref LicData);
            }

            return (i_ret);

        }


        /// <summary>
        /// Passes the call on to the extended native entry point, which takes the second parameter
        /// block.
        /// </summary>
        public int ax9PrintReady(string fileName, ref X9Parameters param, ref X9Parameters2 param2)
        {
            // Same Error default; the native code from the chosen branch replaces it.
            int i_ret = X9LibNative.Error;
            if (this.Is64())
            {
                // Both parameter blocks go by reference, so any fields the native side changes
                // appear in the caller's structs once the call returns.
                i_ret = Ax9Lib64.ax9PrintReadyEx(fileName, ref param, ref param2);
            }
            else
            {
                i_ret = Ax9Lib32.ax9PrintReadyEx(fileName, ref param, ref param2);
            }
            return (i_ret);
        }
        /// <summary>
        /// Takes a message number by value and param by reference; the method returns only the
        /// native code, so any other output of the call has to come back through param.
        /// </summary>
        public int ax9MessageText(int messageNumber, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;
            if (this.Is64())
            {
                // messageNumber is passed by value, so the caller's copy is never changed by this
                // call.
                i_ret = Ax9Lib64.ax9MessageText(messageNumber, ref param);
            }
            else
            {
                i_ret = Ax9Lib32.ax9MessageText(messageNumber, ref param);
            }
            return (i_ret);
        }
        /// <summary>
        /// Maps onto the native ax9ExchangeReady3, while ax9ExchangeReadyEx further down maps onto
        /// ax9ExchangeReady4 with an extra exchange block.
        /// </summary>
        public int ax9ExchangeReady(string fileName, ref X9Parameters param, ref X9Parameters2 param2)
        {
            int i_ret = X9LibNative.Error;
            if (this.Is64())
            {
                // The extended exchange-ready wrapper further down calls a different native entry
                // point with an extra exchange parameter block.
                i_ret = Ax9Lib64.ax9ExchangeReady3(fileName, ref param, ref param2);

            }
            else
            {
                i_ret = Ax9Lib32.ax9ExchangeReady3(fileName, ref param, ref param2);
            }
            return (i_ret);
        }
        /// <summary>
        /// Overload that returns the amount as a double; the later overload with the same name
        /// returns it as a long.
        /// </summary>
        public int ax9ItemsInFile(ref X9Parameters param, string fileName, ref int items, ref int cashLetters, ref int records, ref double amount)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                // The native call fills items, cashLetters, records and amount through their
                // references; param comes first and fileName second, unlike most wrappers here.
                i_ret = Ax9Lib64.ax9ItemsInFile(ref param, fileName, ref items, ref cashLetters, ref records, ref amount);

            }
            else
            {
                i_ret = Ax9Lib32.ax9ItemsInFile(ref param, fileName, ref items, ref cashLetters, ref records, ref amount);
            }
            return (i_ret);
        }
        /// <summary>
        /// Passes the conversions block by reference next to param, so the native side can read and
        /// update both structs in one call.
        /// </summary>
        public int ax9ReadNsfSitWrite937(string fileName, ref X9Parameters param, ref X9Conversions conversions)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9ReadNsfSitWrite937(fileName, ref param, ref conversions);

            }
            else
            {
                i_ret = Ax9Lib32.ax9ReadNsfSitWrite937(fileName, ref param, ref conversions);
            }
            return (i_ret);
        }
        /// <summary>
        /// Same shape as most wrappers here: fileName by value, param by reference, native code
        /// returned unchanged; only the class called differs between the two branches.
        /// </summary>
        public int ax9SetAll(string fileName, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9SetAll(fileName, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9SetAll(fileName, ref param);
            }
            return (i_ret);
        }

        /// <summary>
        /// Forwards to the native function of the same name; it takes no param2, unlike the
        /// wrappers that route to Ex-suffixed entry points.
        /// </summary>
        public int ax9FindPick(string fileName, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9FindPick(fileName, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9FindPick(fileName, ref param);
            }
            return (i_ret);
        }
        /// <summary>
        /// Same argument shape as ax9ReturnList, ax9ReturnItem and the ReturnToForward family, but
        /// each calls its own native entry point, so they are not interchangeable.
        /// </summary>
        public int ax9ReturnFindList(string fileName, ref X9Parameters param, ref X9Conversions conversions)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9ReturnFindList(fileName, ref param, ref conversions);

            }
            else
            {
                i_ret = Ax9Lib32.ax9ReturnFindList(fileName, ref param, ref conversions);
            }
            return (i_ret);
        }
        /// <summary>
        /// Calls ax9Read937WriteCsvEx rather than an unsuffixed entry point, so a second parameter
        /// block is always sent; it has to be definitely assigned before it can be passed by ref.
        /// </summary>
        public int ax9Read937WriteCsv(string fileName, ref X9Parameters param, ref X9Parameters2 param2)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9Read937WriteCsvEx(fileName, ref param, ref param2);

            }
            else
            {
                i_ret = Ax9Lib32.ax9Read937WriteCsvEx(fileName, ref param, ref param2);
            }
            return (i_ret);
        }
        /// <summary>
        /// A single-block wrapper: only param travels by reference, so apart from the return code
        /// any output the native side reports arrives in that struct.
        /// </summary>
        public int ax9Read937WriteNsfBlob(string fileName, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9Read937WriteNsfBlob(fileName, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9Read937WriteNsfBlob(fileName, ref param);
            }
            return (i_ret);
        }
        /// <summary>
        /// Maps onto ax9Read937Write937_3, the variant taking param2 and conversions together; the
        /// C# name has no suffix, so the mapped name is the one to look for among the native
        /// exports.
        /// </summary>
        public int ax9Read937Write937(string fileName, ref X9Parameters param, ref X9Parameters2 param2, ref X9Conversions conversions)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9Read937Write937_3(fileName, ref param, ref param2, ref conversions);

            }
            else
            {
                i_ret = Ax9Lib32.ax9Read937Write937_3(fileName, ref param, ref param2, ref conversions);
            }
            return (i_ret);
        }
        /// <summary>
        /// Single-block wrapper with the common fileName-then-param order; the native name matches
        /// the C# name.
        /// </summary>
        public int ax9ReadMalWrite937(string fileName, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9ReadMalWrite937(fileName, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9ReadMalWrite937(fileName, ref param);
            }
            return (i_ret);
        }
        /// <summary>
        /// Same single-block shape, calling the native function of the same name in the selected
        /// library.
        /// </summary>
        public int ax9Read937WriteMal(string fileName, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9Read937WriteMal(fileName, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9Read937WriteMal(fileName, ref param);
            }
            return (i_ret);
        }
        /// <summary>
        /// Same single-block shape; the native code is returned unchanged.
        /// </summary>
        public int ax9Read937Write180(string fileName, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9Read937Write180(fileName, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9Read937Write180(fileName, ref param);
            }
            return (i_ret);
        }
        /// <summary>
        /// Unlike most wrappers, param comes before fileName, and eight ref strings receive text
        /// fields through StringBuilder buffers rather than through param.
        /// </summary>
        public int ax9HeaderInFile(ref X9Parameters param, string fileName, ref string testFileIndicator, ref string immediateDestinationRouting, ref string immediateOriginRouting, ref string immediateDestinationName, ref string immediateOriginName, ref string fileCreationDate, ref string fileCreationTime, ref string fileIdModifier)
        {
            int i_ret = X9LibNative.Error;
            StringBuilder sbTestFileIndicator;
            StringBuilder sbImmediateDestinationRouting;
            StringBuilder sbImmediateOriginRouting;
            StringBuilder sbImmediateDestinationName;
            StringBuilder sbImmediateOriginName;
            StringBuilder sbFileCreationDate;
            StringBuilder sbFileCreationTime;
            StringBuilder sbFileIdModifier;

            // Eight 128-character buffers receive the header fields. All of them are copied back
            // after the call, whatever the return code.
            axString.InitStr(Global.Max128, ref testFileIndicator, out sbTestFileIndicator);
            axString.InitStr(Global.Max128, ref immediateDestinationRouting, out sbImmediateDestinationRouting);
            axString.InitStr(Global.Max128, ref immediateOriginRouting, out sbImmediateOriginRouting);
            axString.InitStr(Global.Max128, ref immediateDestinationName, out sbImmediateDestinationName);
            axString.InitStr(Global.Max128, ref immediateOriginName, out sbImmediateOriginName);
            axString.InitStr(Global.Max128, ref fileCreationDate, out sbFileCreationDate);
            axString.InitStr(Global.Max128, ref fileCreationTime, out sbFileCreationTime);
            axString.InitStr(Global.Max128, ref fileIdModifier, out sbFileIdModifier);
            if (this.Is64())
            {
                // The eight buffers are matched by position, so their order must follow the native
                // signature; swapping two here would swap the values the caller receives.
                i_ret = Ax9Lib64.ax9HeaderInFile(ref param, fileName, sbTestFileIndicator, sbImmediateDestinationRouting, sbImmediateOriginRouting, sbImmediateDestinationName, sbImmediateOriginName, sbFileCreationDate, sbFileCreationTime, sbFileIdModifier);
            }
            else
            {
                i_ret = Ax9Lib32.ax9HeaderInFile(ref param, fileName, sbTestFileIndicator, sbImmediateDestinationRouting, sbImmediateOriginRouting, sbImmediateDestinationName, sbImmediateOriginName, sbFileCreationDate, sbFileCreationTime, sbFileIdModifier);
            }
            // The fields are copied back even when the call fails, so on error they may be empty
            // or partial.
            testFileIndicator = sbTestFileIndicator.ToString();
            immediateDestinationRouting = sbImmediateDestinationRouting.ToString();
            immediateOriginRouting = sbImmediateOriginRouting.ToString();
            immediateDestinationName = sbImmediateDestinationName.ToString();
            immediateOriginName = sbImmediateOriginName.ToString();
            fileCreationDate = sbFileCreationDate.ToString();
            fileCreationTime = sbFileCreationTime.ToString();
            fileIdModifier = sbFileIdModifier.ToString();
            return (i_ret);
        }
        /// <summary>
        /// Single-block wrapper; ax9Prepend937, ax9AppendCsv and ax9PrependCsv share this exact
        /// signature but each calls its own native entry point.
        /// </summary>
        public int ax9Append937(string fileName, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9Append937(fileName, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9Append937(fileName, ref param);
            }
            return (i_ret);
        }
        /// <summary>
        /// The C# name has no suffix, but the call goes to ax9BalanceFileEx, which takes param2 as
        /// well.
        /// </summary>
        public int ax9BalanceFile(string fileName, ref X9Parameters param, ref X9Parameters2 param2)
        {
            int i_ret = X9LibNative.Error;
            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9BalanceFileEx(fileName, ref param, ref param2);

            }
            else
            {
                i_ret = Ax9Lib32.ax9BalanceFileEx(fileName, ref param, ref param2);
            }
            return (i_ret);
        }
        /// <summary>
        /// Same arguments as ax9BalanceFile but routed to the separate native ax9TestBalanceFileEx.
        /// </summary>
        public int ax9TestBalanceFile(string fileName, ref X9Parameters param, ref X9Parameters2 param2)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9TestBalanceFileEx(fileName, ref param, ref param2);

            }
            else
            {
                i_ret = Ax9Lib32.ax9TestBalanceFileEx(fileName, ref param, ref param2);
            }
            return (i_ret);
        }
        /// <summary>
        /// Forwards fileName, param and conversions to the native ax9ReturnList with no changes to
        /// any of them on the managed side.
        /// </summary>
        public int ax9ReturnList(string fileName, ref X9Parameters param, ref X9Conversions conversions)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9ReturnList(fileName, ref param, ref conversions);

            }
            else
            {
                i_ret = Ax9Lib32.ax9ReturnList(fileName, ref param, ref conversions);
            }
            return (i_ret);
        }
        /// <summary>
        /// Same shape as ax9ReturnList, routed to the native ax9ReturnItem.
        /// </summary>
        public int ax9ReturnItem(string fileName, ref X9Parameters param, ref X9Conversions conversions)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9ReturnItem(fileName, ref param, ref conversions);

            }
            else
            {
                i_ret = Ax9Lib32.ax9ReturnItem(fileName, ref param, ref conversions);
            }
            return (i_ret);
        }
        /// <summary>
        /// Calls the four-argument ax9ReadCsvWrite937Ex, so param, param2 and conversions must all
        /// be assigned before the call.
        /// </summary>
        public int ax9ReadCsvWrite937(string fileName, ref X9Parameters param, ref X9Parameters2 param2, ref X9Conversions conversions)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9ReadCsvWrite937Ex(fileName, ref param, ref param2, ref conversions);

            }
            else
            {
                i_ret = Ax9Lib32.ax9ReadCsvWrite937Ex(fileName, ref param, ref param2, ref conversions);
            }
            return (i_ret);
        }

        /// <summary>
        /// Checks if this is being run from a 32-bit or 64-bit platform
        /// </summary>
        private bool Is64()
        {
            // A 4-byte pointer means a 32-bit process; any other size selects the 64-bit library.
            // The process bitness is fixed for its lifetime, so every call in a process uses the
            // same native build.
            return (!(IntPtr.Size == 4));
        }

        /// <summary>
        /// Single-block wrapper; Is64 is evaluated on each call, but since the pointer size never
        /// changes within a process, every call goes to the same library.
        /// </summary>
        public int ax9SplitBundle(string fileName, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;
            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9SplitBundle(fileName, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9SplitBundle(fileName, ref param);
            }
            return (i_ret);
        }
        /// <summary>
        /// Same single-block shape as ax9SplitBundle, calling its own native entry point.
        /// </summary>
        public int ax9SplitCashLetter(string fileName, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9SplitCashLetter(fileName, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9SplitCashLetter(fileName, ref param);
            }
            return (i_ret);
        }
        /// <summary>
        /// ax9Merge and ax9MergeFiles share this signature but call separate native functions.
        /// </summary>
        public int ax9Merge(string fileName, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9Merge(fileName, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9Merge(fileName, ref param);
            }
            return (i_ret);
        }
        /// <summary>
        /// Single-block wrapper forwarding to the native function of the same name.
        /// </summary>
        public int ax9Read937WriteNsfSit(string fileName, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9Read937WriteNsfSit(fileName, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9Read937WriteNsfSit(fileName, ref param);
            }
            return (i_ret);
        }
        /// <summary>
        /// Same shape as ax9Read937WriteNsfSit, routed to its own native entry point.
        /// </summary>
        public int ax9Read937WriteNsfMit(string fileName, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9Read937WriteNsfMit(fileName, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9Read937WriteNsfMit(fileName, ref param);
            }
            return (i_ret);
        }
        /// <summary>
        /// Here the C# name keeps the Ex suffix and matches the native ax9CutterSortEx exactly.
        /// </summary>
        public int ax9CutterSortEx(string fileName, ref X9Parameters param, ref X9Parameters2 param2)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9CutterSortEx(fileName, ref param, ref param2);

            }
            else
            {
                i_ret = Ax9Lib32.ax9CutterSortEx(fileName, ref param, ref param2);
            }
            return (i_ret);
        }
        /// <summary>
        /// Single-block wrapper; ax9CopyItem, ax9DeleteList and ax9DeleteItem follow with the same
        /// signature.
        /// </summary>
        public int ax9CopyList(string fileName, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9CopyList(fileName, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9CopyList(fileName, ref param);
            }
            return (i_ret);
        }
        /// <summary>
        /// Same shape as ax9CopyList, calling the native ax9CopyItem.
        /// </summary>
        public int ax9CopyItem(string fileName, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9CopyItem(fileName, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9CopyItem(fileName, ref param);
            }
            return (i_ret);
        }
        /// <summary>
        /// Same single-block shape, calling the native ax9DeleteList.
        /// </summary>
        public int ax9DeleteList(string fileName, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9DeleteList(fileName, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9DeleteList(fileName, ref param);
            }
            return (i_ret);
        }
        /// <summary>
        /// Same single-block shape, calling the native ax9DeleteItem.
        /// </summary>
        public int ax9DeleteItem(string fileName, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9DeleteItem(fileName, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9DeleteItem(fileName, ref param);
            }
            return (i_ret);
        }
        /// <summary>
        /// Same shape as ax9Append937, routed to the native ax9Prepend937.
        /// </summary>
        public int ax9Prepend937(string fileName, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9Prepend937(fileName, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9Prepend937(fileName, ref param);
            }
            return (i_ret);
        }
        /// <summary>
        /// Same single-block shape, routed to the native ax9AppendCsv.
        /// </summary>
        public int ax9AppendCsv(string fileName, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9AppendCsv(fileName, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9AppendCsv(fileName, ref param);
            }
            return (i_ret);
        }
        /// <summary>
        /// Same single-block shape, routed to the native ax9PrependCsv.
        /// </summary>
        public int ax9PrependCsv(string fileName, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9PrependCsv(fileName, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9PrependCsv(fileName, ref param);
            }
            return (i_ret);
        }
        /// <summary>
        /// No string buffer is passed, so any value the native side reads can reach the caller only
        /// through param.
        /// </summary>
        public int ax9GetField(string fileName, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9GetField(fileName, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9GetField(fileName, ref param);
            }
            return (i_ret);
        }
        /// <summary>
        /// Same shape as ax9GetField; whatever the native side needs as input has to be set in
        /// param before the call.
        /// </summary>
        public int ax9SetField(string fileName, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9SetField(fileName, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9SetField(fileName, ref param);
            }
            return (i_ret);
        }
        /// <summary>
        /// One of four select wrappers with identical signatures, each calling a different native
        /// entry point.
        /// </summary>
        public int ax9SelectList937(string fileName, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9SelectList937(fileName, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9SelectList937(fileName, ref param);
            }
            return (i_ret);
        }
        /// <summary>
        /// Same shape as ax9SelectList937, calling the native ax9SelectItem937.
        /// </summary>
        public int ax9SelectItem937(string fileName, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9SelectItem937(fileName, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9SelectItem937(fileName, ref param);
            }
            return (i_ret);
        }
        /// <summary>
        /// Same single-block shape, calling the native ax9SelectItemCsv.
        /// </summary>
        public int ax9SelectItemCsv(string fileName, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9SelectItemCsv(fileName, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9SelectItemCsv(fileName, ref param);
            }
            return (i_ret);
        }
        /// <summary>
        /// Same single-block shape, calling the native ax9SelectListCsv.
        /// </summary>
        public int ax9SelectListCsv(string fileName, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9SelectListCsv(fileName, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9SelectListCsv(fileName, ref param);
            }
            return (i_ret);
        }
        /// <summary>
        /// Single-block wrapper; the other sort wrappers below add a sort-order block or
        /// duplicate-scan arguments.
        /// </summary>
        public int ax9Sort(string fileName, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;
            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9Sort(fileName, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9Sort(fileName, ref param);
            }
            return (i_ret);
        }
        /// <summary>
        /// Takes a second file name, histName, passed by value ahead of param.
        /// </summary>
        public int ax9DupFileTest(string fileName, string histName, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9DupFileTest(fileName, histName, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9DupFileTest(fileName, histName, ref param);
            }
            return (i_ret);
        }
        /// <summary>
        /// Same arguments as ax9DupFileTest but a separate native entry point, ax9DupFileTestAdd.
        /// </summary>
        public int ax9DupFileTestAdd(string fileName, string histName, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9DupFileTestAdd(fileName, histName, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9DupFileTestAdd(fileName, histName, ref param);
            }
            return (i_ret);
        }
        /// <summary>
        /// Passes conversions by reference next to param; the native name matches the C# name.
        /// </summary>
        public int ax9TypeTest(string fileName, ref X9Parameters param, ref X9Conversions conversions)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9TypeTest(fileName, ref param, ref conversions);

            }
            else
            {
                i_ret = Ax9Lib32.ax9TypeTest(fileName, ref param, ref conversions);
            }
            return (i_ret);
        }
        /// <summary>
        /// Routed to ax9Read937Write937MergeCLEx with three blocks, all by reference.
        /// </summary>
        public int ax9Read937Write937MergeCL(string fileName, ref X9Parameters param, ref X9Parameters2 param2, ref X9Conversions conversions)
        {
            int i_ret = X9LibNative.Error;
            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9Read937Write937MergeCLEx(fileName, ref param, ref param2, ref conversions);

            }
            else
            {
                i_ret = Ax9Lib32.ax9Read937Write937MergeCLEx(fileName, ref param, ref param2, ref conversions);
            }
            return (i_ret);
        }
        /// <summary>
        /// Same shape as the MergeCL wrapper, routed to ax9Read937Write937MergeBUEx.
        /// </summary>
        public int ax9Read937Write937MergeBU(string fileName, ref X9Parameters param, ref X9Parameters2 param2, ref X9Conversions conversions)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9Read937Write937MergeBUEx(fileName, ref param, ref param2, ref conversions);

            }
            else
            {
                i_ret = Ax9Lib32.ax9Read937Write937MergeBUEx(fileName, ref param, ref param2, ref conversions);
            }
            return (i_ret);
        }
        /// <summary>
        /// Five arguments reach ax9Read937EndorseEx; the endorse block sits between param2 and
        /// conversions, and that order has to match the native signature.
        /// </summary>
        public int ax9Read937Endorse(string fileName, ref X9Parameters param, ref X9Parameters2 param2, ref X9EndorseParameters endorse, ref X9Conversions conversions)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9Read937EndorseEx(fileName, ref param, ref param2, ref endorse, ref conversions);

            }
            else
            {
                i_ret = Ax9Lib32.ax9Read937EndorseEx(fileName, ref param, ref param2, ref endorse, ref conversions);
            }
            return (i_ret);
        }
        /// <summary>
        /// Single-block wrapper calling the native ax9Read937WriteSOP.
        /// </summary>
        public int ax9Read937WriteSOP(string fileName, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9Read937WriteSOP(fileName, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9Read937WriteSOP(fileName, ref param);
            }
            return (i_ret);
        }
        /// <summary>
        /// Single-block wrapper; ax9SortBofd, ax9SortBofdAccount and ax9GroupAccount share this
        /// signature.
        /// </summary>
        public int ax9SortPayor(string fileName, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9SortPayor(fileName, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9SortPayor(fileName, ref param);
            }
            return (i_ret);
        }
        /// <summary>
        /// Same single-block shape, calling the native ax9SortBofd.
        /// </summary>
        public int ax9SortBofd(string fileName, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9SortBofd(fileName, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9SortBofd(fileName, ref param);
            }
            return (i_ret);
        }
        /// <summary>
        /// Same single-block shape, calling the native ax9SortBofdAccount.
        /// </summary>
        public int ax9SortBofdAccount(string fileName, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9SortBofdAccount(fileName, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9SortBofdAccount(fileName, ref param);
            }
            return (i_ret);
        }

        /// <summary>
        /// Same single-block shape, calling the native ax9GroupAccount.
        /// </summary>
        public int ax9GroupAccount(string fileName, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9GroupAccount(fileName, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9GroupAccount(fileName, ref param);
            }
            return (i_ret);
        }
        /// <summary>
        /// The extra X9MicrSortOrder block is passed by reference after param, so the native side
        /// can read it and also write back to it.
        /// </summary>
        public int ax9SortMicr(string fileName, ref X9Parameters param, ref X9MicrSortOrder sort)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9SortMicr(fileName, ref param, ref sort);

            }
            else
            {
                i_ret = Ax9Lib32.ax9SortMicr(fileName, ref param, ref sort);
            }
            return (i_ret);
        }
        public int ax9SortDups(string fileName, ref X9Parameters param, ref int duplicateCount, int startItem, ref X9ParametersExtra extra)
        {
            // duplicateCount is filled by the native side, and startItem sets where the scan
            // begins.
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                // duplicateCount and extra go by reference, startItem by value; the caller's
                // startItem is never changed by the call.
                i_ret = Ax9Lib64.ax9SortDups(fileName, ref param, ref duplicateCount, startItem, ref extra);

            }
            else
            {
                i_ret = Ax9Lib32.ax9SortDups(fileName, ref param, ref duplicateCount, startItem, ref extra);
            }
            return (i_ret);
        }
        /// <summary>
        /// Same arguments in the same order as ax9SortDups, routed to the native
        /// ax9SortDupsWithoutAmount.
        /// </summary>
        public int ax9SortDupsWithoutAmount(string fileName, ref X9Parameters param, ref int duplicateCount, int startItem, ref X9ParametersExtra extra)
        {
            int i_ret = X9LibNative.Error;
            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9SortDupsWithoutAmount(fileName, ref param, ref duplicateCount, startItem, ref extra);

            }
            else
            {
                i_ret = Ax9Lib32.ax9SortDupsWithoutAmount(fileName, ref param, ref duplicateCount, startItem, ref extra);
            }
            return (i_ret);
        }
        /// <summary>
        /// Three-argument wrapper with conversions, calling the native function of the same name.
        /// </summary>
        public int ax9Read937Write937LimitBU(string fileName, ref X9Parameters param, ref X9Conversions conversions)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9Read937Write937LimitBU(fileName, ref param, ref conversions);

            }
            else
            {
                i_ret = Ax9Lib32.ax9Read937Write937LimitBU(fileName, ref param, ref conversions);
            }
            return (i_ret);
        }
        /// <summary>
        /// Same shape as ax9Merge, routed to the native ax9MergeFiles.
        /// </summary>
        public int ax9MergeFiles(string fileName, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9MergeFiles(fileName, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9MergeFiles(fileName, ref param);
            }
            return (i_ret);
        }
        /// <summary>
        /// Single-block form; ax9NotCorrectablePickListEx adds a correctType value.
        /// </summary>
        public int ax9NotCorrectablePickList(string fileName, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9NotCorrectablePickList(fileName, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9NotCorrectablePickList(fileName, ref param);
            }
            return (i_ret);
        }
        /// <summary>
        /// Enables internal trace logging for the native library. 
        /// </summary>
        /// <returns>Zero (0) for success, One (1) for error.</returns>
        public int x9TraceEnable(bool state, string fileName)
        {
            // The state flag turns tracing on or off, and fileName names the trace log.
            int i_ret = X9LibNative.Error;

            // This and the other two trace calls use the x9 prefix rather than ax9, both in C# and
            // in the native names.
            if (this.Is64())
            {
                i_ret = Ax9Lib64.x9TraceEnable(state, fileName);

            }
            else
            {
                i_ret = Ax9Lib32.x9TraceEnable(state, fileName);
            }
            return (i_ret);
        }
        /// <summary>
        /// Takes a second file name, logFileName, by value, plus three blocks by reference in the
        /// order param, param2, conversions.
        /// </summary>
        public int ax9TemplateEx(string fileName, string logFileName, ref X9Parameters param, ref X9Parameters2 param2, ref X9Conversions conversions)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9TemplateEx(fileName, logFileName, ref param, ref param2, ref conversions);

            }
            else
            {
                i_ret = Ax9Lib32.ax9TemplateEx(fileName, logFileName, ref param, ref param2, ref conversions);
            }
            return (i_ret);
        }
        /// <summary>
        /// mode and processes go by value between fileName and param; their meaning is set by the
        /// native side, and nothing here checks their range.
        /// </summary>
        public int ax9Verify937WriteNsfBlob(string fileName, int mode, int processes, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9Verify937WriteNsfBlob(fileName, mode, processes, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9Verify937WriteNsfBlob(fileName, mode, processes, ref param);
            }
            return (i_ret);
        }
        /// <summary>
        /// correctType comes after param here, unlike ax9Verify937WriteNsfBlob, which puts its
        /// extra ints before param.
        /// </summary>
        public int ax9NotCorrectablePickListEx(string fileName, ref X9Parameters param, int correctType)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9NotCorrectablePickListEx(fileName, ref param, correctType);

            }
            else
            {
                i_ret = Ax9Lib32.ax9NotCorrectablePickListEx(fileName, ref param, correctType);
            }
            return (i_ret);
        }
        /// <summary>
        /// fileName, product and userDefName go by value; only the two ulong values are narrowed
        /// before the call.
        /// </summary>
        public int ax9SecurityEnableAppsFile(string fileName, int product, string userDefName, ulong p1, ulong p2)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                // The 64-bit values are cast to uint before the call, so any bits above the low 32
                // are dropped; a value of 0x1_0000_0005 reaches the native side as 5.
                i_ret = Ax9Lib64.ax9SecurityEnableAppsFile(fileName, product, userDefName, (uint)p1, (uint)p2);

            }
            else
            {
                i_ret = Ax9Lib32.ax9SecurityEnableAppsFile(fileName, product, userDefName, (uint)p1, (uint)p2);
            }
            return (i_ret);
        }
        /// <summary>
        /// Maps onto ax9ExchangeReady4, which takes a fourth block of type X9ExchangeParameters by
        /// reference after param2.
        /// </summary>
        public int ax9ExchangeReadyEx(string fileName, ref X9Parameters param, ref X9Parameters2 param2, ref X9ExchangeParameters toughparam)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9ExchangeReady4(fileName, ref param, ref param2, ref toughparam);

            }
            else
            {
                i_ret = Ax9Lib32.ax9ExchangeReady4(fileName, ref param, ref param2, ref toughparam);
            }
            return (i_ret);
        }
        /// <summary>
        /// Same native entry point name as the double overload, but the amount is marshalled as a
        /// 64-bit integer.
        /// </summary>
        public int ax9ItemsInFile(ref X9Parameters param, string fileName, ref int items, ref int cashletters, ref int records, ref long amount)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                // This overload is used when amount is a long variable; a double variable selects
                // the earlier overload, and an int variable matches neither.
                i_ret = Ax9Lib64.ax9ItemsInFile(ref param, fileName, ref items, ref cashletters, ref records, ref amount);

            }
            else
            {
                i_ret = Ax9Lib32.ax9ItemsInFile(ref param, fileName, ref items, ref cashletters, ref records, ref amount);
            }
            return (i_ret);
        }
        /// <summary>
        /// Writes a trace line to the trace log when tracing is enabled.
        /// </summary>
        public int x9TraceMessage(string traceMessage)
        {
            // Has an effect only while tracing is enabled through x9TraceEnable.
            int i_ret = X9LibNative.Error;

            // The message string is passed by value; the return code is the only result that comes
            // back.
            if (this.Is64())
            {
                i_ret = Ax9Lib64.x9TraceMessage(traceMessage);
            }
            else
            {
                i_ret = Ax9Lib32.x9TraceMessage(traceMessage);
            }
            return (i_ret);
        }

        /// <summary>
        /// Writes a trace error line to the trace log when tracing is enabled.
        /// </summary>
        public int x9TraceError(string traceMessage)
        {
            // Same shape as x9TraceMessage, routed to the native x9TraceError.
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.x9TraceError(traceMessage);
            }
            else
            {
                i_ret = Ax9Lib32.x9TraceError(traceMessage);
            }
            return (i_ret);
        }

        /// <summary>
        /// Gets just the account number and account type from x9 account on-us.
        /// </summary>
        public int ax9AccountParse(ref X9Parameters param, ref string onUs, ref string auxOnUs, ref string account, ref string notAccount, ref int accountType)
        {
            int i_ret = X9LibNative.Error;
            StringBuilder sbOnUs;
            StringBuilder sbAuxOnUs;
            StringBuilder sbAccount;
            StringBuilder sbNotAccount;

            // On-us and aux on-us are both inputs and outputs: their current text is copied into
            // the buffers, and the parsed result is copied back after the call.
            axString.InitStr(onUs, Global.Max128, ref onUs, out sbOnUs);
            // The aux on-us buffer holds only 16 characters, while the other three hold 128.
            axString.InitStr(auxOnUs, Global.MaxAuxOnUs, ref auxOnUs, out sbAuxOnUs);
            // account and notAccount use the three-argument InitStr with no source text, unlike
            // onUs and auxOnUs above, since they are outputs only.
            axString.InitStr(Global.Max128, ref account, out sbAccount);
            axString.InitStr(Global.Max128, ref notAccount, out sbNotAccount);

            if (this.Is64())
            {
                // The capacities passed here (128, 16, 128, 128) must match the InitStr sizes
                // above, or the native side may write past the end of a buffer.
                i_ret = Ax9Lib64.ax9AccountParse(ref param, sbOnUs, Global.Max128, sbAuxOnUs, Global.MaxAuxOnUs, sbAccount, Global.Max128, sbNotAccount, Global.Max128, ref accountType, 0);
            }
            else
            {
                i_ret = Ax9Lib32.ax9AccountParse(ref param, sbOnUs, Global.Max128, sbAuxOnUs, Global.MaxAuxOnUs, sbAccount, Global.Max128, sbNotAccount, Global.Max128, ref accountType, 0);
            }
            // All four strings are copied back whatever the return code, so after a failure onUs
            // and auxOnUs may no longer match what the caller passed in.
            onUs = sbOnUs.ToString();
            auxOnUs = sbAuxOnUs.ToString();
            account = sbAccount.ToString();
            notAccount = sbNotAccount.ToString();
            return (i_ret);
        }

        /// <summary>
        /// infoType goes by reference, so the native side can both read it and write it back next
        /// to the text info.
        /// </summary>
        public int ax9GetLicenseAvailability(int product, ref LicAvailability infoType, ref string info)
        {
            int i_ret = X9LibNative.Error;
            StringBuilder sbInfo;

            // The info buffer is 3072 characters, and the same size is passed to the native call
            // so it knows the limit.
            axString.InitStr(3072, ref info, out sbInfo);
            if (this.Is64())
            {
                // The 3072 here and in InitStr above have to stay equal; if only one changes, the
                // capacity the native side is told no longer matches the real buffer.
                i_ret = Ax9Lib64.ax9GetLicenseAvailability(product, ref infoType, 3072, sbInfo);
            }
            else
            {
                i_ret = Ax9Lib32.ax9GetLicenseAvailability(product, ref infoType, 3072, sbInfo);
            }
            info = sbInfo.ToString();
            return (i_ret);
        }

        /// <summary>
        /// Three-argument wrapper with conversions, calling the native function of the same name.
        /// </summary>
        public int ax9Return(string fileName, ref X9Parameters param, ref X9Conversions conversions)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9Return(fileName, ref param, ref conversions);

            }
            else
            {
                i_ret = Ax9Lib32.ax9Return(fileName, ref param, ref conversions);
            }
            return (i_ret);
        }

        /// <summary>
        /// Separates MICR line components aux on-us, epc, routing, on-us and amount.
        /// </summary>
        public int ax9MicrParse(string source, string char_translator, ref string auxOnus, ref string epc, ref string route, ref string onus, ref string amount)
        {
            // Same Error default; it is replaced only if the native call returns, since an
            // exception goes through the catch block instead.
            int i_ret = X9LibNative.Error;
            IntPtr pOnUs = IntPtr.Zero;
            IntPtr pAuxOnUs = IntPtr.Zero;
            IntPtr pEpc = IntPtr.Zero;
            IntPtr pRoute = IntPtr.Zero;
            IntPtr pAmount = IntPtr.Zero;

            // The out strings start empty so that a caller reading them after an exception still
            // has defined values.
            onus = "";
            auxOnus = "";
            epc = "";
            route = "";
            amount = "";
            // Each of the five output buffers is 64 bytes of unmanaged memory; the native parser
            // writes a null-terminated ANSI string into each, so a component longer than 63
            // characters would not fit.
            pOnUs = Marshal.AllocHGlobal(64);
            pAuxOnUs = Marshal.AllocHGlobal(64);
            pEpc = Marshal.AllocHGlobal(64);
            pRoute = Marshal.AllocHGlobal(64);
            pAmount = Marshal.AllocHGlobal(64);

            try
            {
                // The argument order here (aux on-us, epc, route, on-us, amount) is the native
                // order and differs from the order of this method's own parameters; keep the
                // pointers matched by name, not by position.
                if (this.Is64())
                {
                    i_ret = Ax9Lib64.ax9MicrParse(source, char_translator, pAuxOnUs, pEpc, pRoute, pOnUs, pAmount);
                }
                else
                {
                    i_ret = Ax9Lib32.ax9MicrParse(source, char_translator, pAuxOnUs, pEpc, pRoute, pOnUs, pAmount);
                }
                // The strings are read back before the finally block frees the buffers; reading
                // after FreeHGlobal would touch released memory.
                onus = Marshal.PtrToStringAnsi(pOnUs);
                auxOnus = Marshal.PtrToStringAnsi(pAuxOnUs);
                epc = Marshal.PtrToStringAnsi(pEpc);
                route = Marshal.PtrToStringAnsi(pRoute);
                amount = Marshal.PtrToStringAnsi(pAmount);
            }
            catch
            {
                // On an exception the out strings are reset to empty before rethrowing, so a
                // caller that catches never sees a half-filled set of components.
                onus = "";
                auxOnus = "";
                epc = "";
                route = "";
                amount = "";
                throw;  // rethrow
            }
            finally
            {
                // All five buffers are freed here whether the native call returned, failed or
                // threw, so no path leaks unmanaged memory.
                Marshal.FreeHGlobal(pOnUs);
                Marshal.FreeHGlobal(pAuxOnUs);
                Marshal.FreeHGlobal(pEpc);
                Marshal.FreeHGlobal(pRoute);
                Marshal.FreeHGlobal(pAmount);
            }
            return (i_ret);
        }

        /// <summary>
        /// First of four ReturnToForward wrappers sharing one signature, each routed to its own
        /// native entry point.
        /// </summary>
        public int ax9ReturnToForward(string fileName, ref X9Parameters param, ref X9Conversions conversions)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9ReturnToForward(fileName, ref param, ref conversions);

            }
            else
            {
                i_ret = Ax9Lib32.ax9ReturnToForward(fileName, ref param, ref conversions);
            }
            return (i_ret);
        }

        /// <summary>
        /// Same shape as ax9ReturnToForward, calling the native ax9ReturnToForwardFindList.
        /// </summary>
        public int ax9ReturnToForwardFindList(string fileName, ref X9Parameters param, ref X9Conversions conversions)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9ReturnToForwardFindList(fileName, ref param, ref conversions);

            }
            else
            {
                i_ret = Ax9Lib32.ax9ReturnToForwardFindList(fileName, ref param, ref conversions);
            }
            return (i_ret);
        }

        /// <summary>
        /// Same shape, calling the native ax9ReturnToForwardList.
        /// </summary>
        public int ax9ReturnToForwardList(string fileName, ref X9Parameters param, ref X9Conversions conversions)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9ReturnToForwardList(fileName, ref param, ref conversions);

            }
            else
            {
                i_ret = Ax9Lib32.ax9ReturnToForwardList(fileName, ref param, ref conversions);
            }
            return (i_ret);
        }

        /// <summary>
        /// Same shape, calling the native ax9ReturnToForwardItem.
        /// </summary>
        public int ax9ReturnToForwardItem(string fileName, ref X9Parameters param, ref X9Conversions conversions)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9ReturnToForwardItem(fileName, ref param, ref conversions);

            }
            else
            {
                i_ret = Ax9Lib32.ax9ReturnToForwardItem(fileName, ref param, ref conversions);
            }
            return (i_ret);
        }

        /// <summary>
        /// Single-block wrapper calling the native ax9SortItems.
        /// </summary>
        public int ax9SortItems(string fileName, ref X9Parameters param)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9SortItems(fileName, ref param);

            }
            else
            {
                i_ret = Ax9Lib32.ax9SortItems(fileName, ref param);
            }
            return (i_ret);
        }

        /// <summary>
        /// The handle travels as nuint by value, so this call cannot replace it; it reads through
        /// the handle that ax9LoadTOC returned.
        /// </summary>
        public int ax9GetFieldTOC(string fileName, ref X9Parameters param, int tocCount, nuint pTocData)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                // The handle comes from ax9LoadTOC; tocCount gives how many entries the native
                // side may read through it.
                i_ret = Ax9Lib64.ax9GetFieldTOC(fileName, ref param, tocCount, pTocData);

            }
            else
            {
                i_ret = Ax9Lib32.ax9GetFieldTOC(fileName, ref param, tocCount, pTocData);
            }
            return (i_ret);
        }


        /// <summary>
        /// Expected order of calls: ax9LoadTOC to get a count and handle, ax9GetFieldTOC with that
        /// pair, then ax9UnLoadTOC to release the handle.
        /// </summary>
        public int ax9LoadTOC(string fileName, ref X9Parameters param, ref int tocCount, ref nuint pTocData)
        {
            int i_ret = X9LibNative.Error;
            // The handle is cleared before the call, so it is zero if the native side never sets
            // it. A nonzero handle returned here must later be released with ax9UnLoadTOC.
            pTocData = new UIntPtr(0);
            if (this.Is64())
            {
                // tocCount and pTocData both come back by reference; that pair is what
                // ax9GetFieldTOC takes as its tocCount and pTocData.
                i_ret = Ax9Lib64.ax9LoadTOC(fileName, ref param, ref tocCount, ref pTocData);

            }
            else
            {
                i_ret = Ax9Lib32.ax9LoadTOC(fileName, ref param, ref tocCount, ref pTocData);
            }
            return (i_ret);
        }


        /// <summary>
        /// Frees the native memory allocated for the table of content supplied as
        /// an argument
        /// </summary>
        public int ax9UnLoadTOC(nuint hTocData)
        {
            // Same Error default; the native code from the selected library replaces it.
            int i_ret = X9LibNative.Error;
            if (this.Is64())
            {
                // The handle must be one returned by ax9LoadTOC, and it must be released through
                // the same bitness of library that allocated it.
                i_ret = Ax9Lib64.ax9UnLoadTOC(hTocData);

            }
            else
            {
                i_ret = Ax9Lib32.ax9UnLoadTOC(hTocData);
            }
            return (i_ret);
        }

        /// <summary>
        /// Same five-argument shape as ax9Read937Endorse, routed to ax9BadCharCorrectionEx.
        /// </summary>
        public int ax9BadCharCorrection(string fileName, ref X9Parameters param, ref X9Parameters2 param2, ref X9EndorseParameters endorse, ref X9Conversions conversions)
        {
            int i_ret = X9LibNative.Error;

            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9BadCharCorrectionEx(fileName, ref param, ref param2, ref endorse, ref conversions);

            }
            else
            {
                i_ret = Ax9Lib32.ax9BadCharCorrectionEx(fileName, ref param, ref param2, ref endorse, ref conversions);
            }
            return (i_ret);
        }

        /// <summary>
        /// Sets the working directory used by the native library for the calls that follow.
        /// </summary>
        public int ax9SetWorkDir(string workingDir)
        {
            int i_ret = X9LibNative.Error;
            if (this.Is64())
            {
                // The directory string is passed by value; no path check or normalisation happens
                // on the managed side.
                i_ret = Ax9Lib64.ax9SetWorkDir(workingDir);

            }
            else
            {
                i_ret = Ax9Lib32.ax9SetWorkDir(workingDir);
            }
            return (i_ret);
        }

        /// <summary>
        /// roamingEnvironment and available are both outputs by reference; the caller keeps their
        /// earlier values if the native side does not write them.
        /// </summary>
        public int ax9RoamingUsersAvailable(int product, ref bool roamingEnvironment, ref int available)
        {
            int i_ret = X9LibNative.Error;
            if (this.Is64())
            {
                i_ret = Ax9Lib64.ax9RoamingUsersAvailable(product, ref roamingEnvironment, ref available);

            }
            else
            {
                i_ret = Ax9Lib32.ax9RoamingUsersAvailable(product, ref roamingEnvironment, ref available);
            }
            return (i_ret);
        }

        /// <summary>
        /// Returns the base format of the formats including different version of the same formatted content as one enumerated format type.
        /// </summary>
        public int x9BaseFormat(int inFormat)
        {
            // The result starts as the input format but is always overwritten by the native
            // result, since both branches assign it.
            int i_ret = inFormat;

            // inFormat is passed by value, so the caller's variable is never changed; the result
            // comes back only as the return value.
            if (this.Is64())
            {
                // Unlike the other wrappers, this returns a format value rather than a
                // Success/Error code.
                i_ret = Ax9Lib64.x9BaseFormat(inFormat);
            }
            else
            {
                i_ret = Ax9Lib32.x9BaseFormat(inFormat);
            }
            return (i_ret);
        }
    }
}
