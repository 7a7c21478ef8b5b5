/*
 * Wraps a native file-processing engine, reached through oNative, for COM and .NET callers. Most
 * public operations follow one pattern. A Start overload resets per-call state, checks
 * WorkingDirectory and fills X9Parameters, and for some calls X9Parameters2 and a text buffer,
 * from the instance's properties. The method then sets its own fields, logs them and makes one
 * native call. Finish closes the run by recording LastProcessTime, LastMessage and LastResult and
 * hiding the progress form. Exceptions become X9Result codes through HandleException, and progress
 * from the engine arrives through DefaultProgressCallback, whose return value can cancel a run.
 */
using System;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;

using MelsaRia.Tools;
using MelsaRia.Licensing;

using MelsaRia.X9Lib.Native;
using MelsaRia.X9Lib.Input;

namespace MelsaRia.X9Lib
{
    /// <summary>
    /// COM clients create this class through the ProgId and GUID below. With
    /// ClassInterfaceType.None no class interface is generated, so COM clients reach only the
    /// members declared on IX9Lib, while .NET callers can use every public member.
    /// </summary>
    [ComVisible(true)]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("53432B0F-4AC7-474C-B3BC-9C7051907EE1")]
    [ProgId("MelsaRia.X9Lib")]
    public class X9Lib: IX9Lib
    {
        internal const int Success = 0;
        internal const int Error = 1;

        /// <summary>
        /// TestDebug tests this bit against its exchange usage mask. When the bit is present in the
        /// mask, the decompression test flag is set to 1.
        /// </summary>
        public const int ax9ExchangeNotDecomp = 0x00400000;

        /// <summary>
        /// Every engine call and every native trace in this class goes through this one object. It
        /// is internal, so other types in the same assembly can reach it as well.
        /// </summary>
        internal IX9LibNative oNative;

        /// <summary>
        /// Created once in the constructor and reused by every run. DefaultProgressCallback shows
        /// and updates it, Finish hides it, and the StartProgressDialog methods clear its cancelled
        /// flag.
        /// </summary>
        FormProgress formProgress;

        /// <summary>
        /// Gives every property a usable value before any operation runs. The strings start empty
        /// rather than null, which matters where code reads Length directly, as TestDebug does with
        /// AnalysisFile.
        /// </summary>
        public X9Lib()
        {
            oNative = new X9LibNative();

            // The WorkingDirectory setter on the next line clears this cache as well, so the first
            // read after construction validates and creates the directory.
            InternalWorkingDirectory = "";
            WorkingDirectory = "";
            // Both record 61 versions start at 0. ValidateOnlyNeedSource treats a source value of
            // 1 or less as not set, so these defaults pass its checks.
            VersionSourceRecord61 = 0;
            VersionDestRecord61 = 0;
            VersionSourceRecord68 = X9Record68Format.Default937;
            VersionDestRecord68 = X9Record68Format.Default937;
            AccountNumber = "";
            DestinationFile = "";
            PickFile = "";
            ReportFile = "";
            // Copied into nRepairThreshold by Start on every call. ConvertToUCD and ConvertFromUCD
            // force it to 0 for their own run, without changing the property.
            RepairThreshold = 6;
            RepairImages = false;
            // Copied into nMaxImageSize by Start. The two UCD conversions send 0 instead.
            MaxImageSize = 140000;
            // This assignment runs after the field initializer of 200, so a new instance reports 0
            // here and Start passes 0 to nMaxBundleItems until a caller sets another value.
            MaxBundleItems = 0;
            AuxillaryFile = "";

            CashLetterID = "";
            CreatorDate = "";
            CreatorRouting = "";
            SequenceNumber = "";
            DestinationRouting = "";

            LogFile = "";
            FederalFormat = false;
            AnalysisFile = "";
            // Starts at Go, so the first progress tick returns a value that lets the engine
            // continue.
            ProgressStatus = X9ProgressStatus.Go;
            // Logging is on unless the caller turns it off; the program reads the per-input log.
            EnableLogging = true;
            // Left empty, SortDetectDups keeps szPickFileTwo at the value of a freshly created
            // extra block.
            SourcePickFile = "";

            // The dialog stays off until StartProgressDialog, StartProgressDialogEx or
            // UpdateProgressDialog sets this to true.
            ShowProgressDialog = false;
            ProgressCallback = null;

            // Six X and Y pairs, copied unchanged into X9Parameters2 by StartParam2. Every X value
            // starts at 315 and the Y values range from 28 to 112.
            XAccountNumber = 315;
            YAccountNumber = 112;
            XDepositorRouting = 315;
            YDepositorRouting = 98;
            XDepositorName = 315;
            YDepositorName = 42;
            XDepositorDate = 315;
            YDepositorDate = 28;
            XAmount = 315;
            YAmount = 56;
            XItemCount = 315;
            YItemCount = 70;

            formProgress = new FormProgress();
            
            UpdateCreditImage = false;
            DepositorName = "";
            // The date is fixed when the instance is built. An instance kept across midnight still
            // sends the earlier day, unless DepositorDate is set to empty, in which case
            // StartParam2 uses the current day at call time.
            DepositorDate =  DateTime.Today.ToString("yyyyMMdd");
            DepositorRouting = "";
            Add26ForCredit = false;
            Add28ForCredit = false;
        }

        /// <summary>
        /// The initializer runs before the constructor body, which then sets MaxBundleItems to 0. A
        /// new instance therefore never exposes this 200.
        /// </summary>
        private int _MaxBundleItems = 200;

        /// <summary>
        /// The native engine calls this during long operations. The int it returns is the current
        /// ProgressStatus, so setting Stop, from the dialog or a caller, is how a run gets
        /// cancelled.
        /// </summary>
        internal int DefaultProgressCallback(int totalItems, int currentItems, int totalStages, int currentStages, string stageDescription)
        {
            // Everything below is wrapped so that no exception escapes into the native caller. The
            // method always ends by returning the status.
            try
            {
            // Notify external user
            if (ProgressCallback != null)
                {
                    // A fault in the caller's delegate is traced and swallowed, so the native run
                    // is not aborted by it and the dialog update below still happens.
                    try
                    {
                    // Only the item counts reach the external callback. The stage counts and the
                    // stage description are dropped, and an empty string is passed instead.
                    ProgressCallback.Invoke(totalItems, currentItems, "");
                }
                catch (Exception ex)
                {
                    oNative.x9TraceError("Error in ProcessCallback " + ex.Message);
                }
            }

            // Display Dialog
            if (totalItems <= 100 || !ShowProgressDialog || !Environment.UserInteractive)
            {
                // The dialog is skipped for runs of 100 items or fewer, when it was not requested,
                // or when the process has no interactive desktop (a service, for example). The
                // status is still returned, so a Stop set earlier still cancels.
                return (int)ProgressStatus;
            }

            // The bar's range is reset on every tick, because totalItems can differ from one call
            // to the next.
            formProgress.progressBarItems.Minimum = 0;
            // Maximum is set before Value so that Value stays inside the bar's range. If
            // totalItems shrank between calls, an old Value could otherwise fall outside it.
            formProgress.progressBarItems.Maximum = totalItems;
            // Value is left alone on the final tick, so currentItems never exceeds Maximum. With
            // 250 of 250, the label still reads 100% while the bar keeps its last value.
            if (currentItems < totalItems)
                formProgress.progressBarItems.Value = currentItems;
            // Example: 37 of 250 gives 14.8, shown as "14.8% Complete". totalItems is above 100
            // here, so the division never sees zero.
            double pct = ((double)currentItems / (double)totalItems) * 100;
            formProgress.labelProgress.Text = String.Format("Item {0} of {1} - {2:0.#}% Complete", currentItems, totalItems, pct);

            // Show is repeated on every tick. Once the form is visible, this has no further
            // effect. After Finish has hidden the form, the next qualifying tick of a later run
            // brings it back.
            formProgress.Show();
            // Pumps pending window messages so the form can paint and its Cancel button can be
            // clicked while the native code holds this thread.
            Application.DoEvents();
            // Update paints the invalidated areas right away, so the new label and bar are drawn
            // before control returns to the engine, even between DoEvents calls.
            formProgress.Update();

            // Cancellation is sticky. Once Stop is set, only StartProgressDialog resets it to Go,
            // and until then every later callback returns Stop.
            if (formProgress.cancelled)
                ProgressStatus = X9ProgressStatus.Stop;
            }
            catch (Exception ex)
            {
                // Any UI failure, such as a disposed form, is traced and not thrown back into the
                // native caller. The run continues with the current status.
                oNative.x9TraceError("Error in DefaultProcessCallback " + ex.Message);
            }
            return (int)ProgressStatus;

        }

        /// <summary>
        /// This int overload lets catch blocks that track a raw int code share the enum logic. The
        /// value round-trips through X9Result.
        /// </summary>
        public void HandleException(Exception ex, ref int rc)
        {
            var r = (X9Result)rc;
            HandleException(ex, ref r);
            // The value, possibly reclassified, is written back. For example, a caller holding the
            // int for Error receives the int for ExceptionError after a plain exception.
            rc = (int)r;
        }

        public void HandleException(Exception ex, ref X9Result result)
        {
            try
            {
                // A specific result that is already set is kept, because the native engine may
                // have reported a more precise code before the exception. Only the generic Success
                // or Error codes are replaced.
                if (result == X9Result.Success || result == X9Result.Error)
                {
                    // ExceptionError is the default classification for any exception. The two type
                    // checks below refine it when the exception type is known.
                    result = X9Result.ExceptionError;
                    if (ex is NotImplementedException)
                        result = X9Result.NotImplemented;
                    // Access-denied failures raised by .NET file operations get their own code, so
                    // callers can tell them apart from engine errors.
                    if (ex is System.UnauthorizedAccessException)
                        result = X9Result.NetFileAccessError;

                    // LastResult is updated only when the code was generic. Finish overwrites it
                    // again afterwards in the normal flow.
                    LastResult = result;
                }

                // The message text is compared upper-cased so that the DLL-load check does not
                // depend on letter case. A missing native library beats every other
                // classification.
                var msg = ex.Message.ToUpper();

                // Unlike the block above, this check runs whatever code result already held, so it
                // replaces even a specific engine code. Example: a message containing "Unable to
                // load DLL 'Ax9Lib64.dll'" upper-cases to text holding both markers and yields
                // MissingAx9LibDLL.
                if (msg.Contains("UNABLE TO LOAD DLL"))
                {
                    // The engine's own DLL gets its own code, so GetMessage can name the file. Any
                    // other unloadable DLL gets the general MissingDll code.
                    if (msg.Contains("AX9LIB"))
                        result = X9Result.MissingAx9LibDLL;
                    else
                        result = X9Result.MissingDll;
                }

                // Kept so GetMessage can append the .NET exception text when both the queried
                // result and LastResult are ExceptionError.
                ExceptionMessage = ex.Message;
                // This goes through the native trace. If the native DLL itself failed to load,
                // this call throws as well, and the empty catch below absorbs it.
                oNative.x9TraceError($"Ax9LibNet Error: {result} {ex.Message}");
                
            }
            catch
            {
            }
        }

        /// <summary>
        /// An empty or null source leaves the target unchanged, so an unset property keeps whatever
        /// default the native struct already holds.
        /// </summary>
        private void CopyIfExists(string from, ref string to)
        {
            if (from != null && from.Length > 0)
                to = from;
        }

        /// <summary>
        /// Unlike CopyIfExists, an empty source is replaced by the default, so the target is never
        /// left empty.
        /// </summary>
        private void CopyOrDefault(string from, ref string to, string defaultValue)
        {
            if (from != null && from.Length > 0)
            {
                to = from;
            }
            else
            {
                to = defaultValue;
            }
        }

        /// <summary>
        /// Resets the per-call state, so LastMessage, ExceptionMessage and LastResult describe only
        /// the current operation. The engine's work directory is pushed before every call because
        /// it can change between calls.
        /// </summary>
        private X9Result Start()
        {
            // Logging here happens before WorkingDirectory is known to be valid. LogToFile
            // silently does nothing when it is empty or missing.
            LogToFile(null, "Start");
            LastProcessTime = new TimeSpan();
            LastMessage = "";
            ExceptionMessage = "";
            KeepExtensionForLog = false;
            LastResult = X9Result.Success;
            // Finish subtracts this from DateTime.Now to get LastProcessTime. A start at
            // 10:00:00.0 and a finish at 10:00:02.5 give 2.5 seconds.
            StartDateTime = DateTime.Now;

            // Reading WorkingDirectory here runs its getter, which creates the folder on first use
            // before the engine sees the path. An empty value is passed through unchanged.
            oNative.ax9SetWorkDir(WorkingDirectory);

            // This overload always returns Success. Any exception it raises propagates to the
            // caller's catch block, where HandleException classifies it.
            return X9Result.Success;
        }

        internal X9Result Start(out X9Parameters p)
        {
            X9Result rc = Start();
            // p is assigned before any check, as the out parameter requires. A caller whose Start
            // fails still holds a freshly created block.
            p = new X9Parameters();
            // Every file operation needs a working directory for its output and log files. Without
            // one the call stops here, and the engine is never reached.
            if (X9Result.Success == rc && String.IsNullOrEmpty(WorkingDirectory))
                rc = X9Result.WorkingDirectoryNotSet;
            if (X9Result.Success == rc)
            {
                // This starts as false on every call. Methods that take a nonABAtoCredit argument
                // copy it in after Start returns.
                p.bNonABAtoCredit = false;
                // The file names are first copied only when non-empty. The direct assignments
                // below then overwrite these fields with the raw property values, empty ones
                // included.
                CopyIfExists(WorkingDirectory, ref p.szWorkingDir);
                CopyIfExists(ReportFile, ref p.szReportFileName);
                CopyIfExists(PickFile, ref p.szPickFileName);
                CopyIfExists(AuxillaryFile, ref p.szAuxFileName);
                CopyIfExists(DestinationFile, ref p.szDestFileName);

                // Record 61 versions are sent as the properties hold them. GetFileType may already
                // have replaced VersionSourceRecord61 with the version it detected.
                p.nVersion61Dest = VersionDestRecord61;
                p.nVersion61Sour = VersionSourceRecord61; 
                p.szDestFileName = DestinationFile;
                p.szPickFileName = PickFile;
                p.szReportFileName = ReportFile;
                p.nRepairThreshold = RepairThreshold;
                p.bRepairImages = RepairImages;
                p.nMaxImageSize = MaxImageSize;
                p.nMaxBundleItems = MaxBundleItems;
                p.szCashLetterID = CashLetterID;
                p.szCreatorDate = CreatorDate;
                p.szCreatorRouting = CreatorRouting;
                p.szDestinationRouting = DestinationRouting;
                p.bFed = FederalFormat;
                // EnableLogging goes to the engine here. In this class it also gates
                // LogX9Parameters, LogX9Conversions, LogX9ParametersExtra and Finish's result
                // line, though LogToFile itself does not check it.
                p.bLogging = EnableLogging;

                // The native side always gets the wrapper's own callback. It forwards to
                // ProgressCallback and drives the dialog, so the engine never calls user code
                // directly.
                p.callback = DefaultProgressCallback;
                // The fixed widths 16 and 20 are the byte-array sizes the native structure expects
                // for the sequence and account fields.
                p.arSequence = axConvert.StrToByteArray(SequenceNumber, Global.MaxSequence);
                p.arAccount = axConvert.StrToByteArray(AccountNumber, Global.MaxAccount);
                // By default there is no data buffer. Overloads that need output text replace this
                // with a 3072-character buffer.
                p.nDataLength = 0;
                p.szData = "";
            }

            // Tracing is configured on every call, so changes to LogFile or EnableVerboseLogging
            // take effect from the next operation. EnableTrace also runs Finish, which refreshes
            // LastResult and LastMessage.
            if (X9Result.Success == rc)
                EnableTrace(LogFile, EnableVerboseLogging);
            // rc does not include the value EnableTrace returned, so a trace setup failure does
            // not stop the operation from reaching the engine.
            return rc;
        }

        internal X9Result Start(out X9Parameters p, out StringBuilder sb)
        {
            X9Result rc = Start(out p);
            // Output operations read their text from szData after the call. 3072 is the capacity
            // that nDataLength reports to the engine, and the two must stay equal.
            axString.InitStr(Global.MaxData, ref p.szData, out sb);
            p.nDataLength = Global.MaxData;
            return rc;
        }

        /// <summary>
        /// Builds the second block from properties only. Unlike Start, it checks nothing and can
        /// fail only by throwing.
        /// </summary>
        internal void StartParam2(out X9Parameters2 p2)
        {
            p2 = new X9Parameters2();
            p2.Version68Sour = VersionSourceRecord68;
            p2.Version68Dest = VersionDestRecord68;
            p2.bUpdateCreditImage = UpdateCreditImage;
            p2.szDepositorName = DepositorName;
            // DepositorName and DepositorRouting are copied as they are, empty or null included.
            // Only the date below gets a fallback.
            p2.szDepositorRouting = DepositorRouting;
            // An empty DepositorDate falls back to today in yyyyMMdd, for example 20240131, so the
            // native side always receives a date.
            CopyOrDefault(DepositorDate, ref p2.szDepositorDate, DateTime.Today.ToString("yyyyMMdd"));
            p2.nXAccountNumber = XAccountNumber;
            p2.nYAccountNumber = YAccountNumber;
            p2.nXDepositorRouting = XDepositorRouting;
            p2.nYDepositorRouting = YDepositorRouting;
            p2.nXDepositorName = XDepositorName;
            p2.nYDepositorName = YDepositorName;
            p2.nXDepositorDate = XDepositorDate;
            p2.nYDepositorDate = YDepositorDate;
            p2.nXAmount = XAmount;
            p2.nYAmount = YAmount;
            p2.nXItemCount = XItemCount;
            p2.nYItemCount = YItemCount;
            p2.bAdd26ForCredit = Add26ForCredit;
            p2.bAdd28ForCredit = Add28ForCredit;
            // These three schemes are never set in the constructor, so they hold the enum's zero
            // value until a caller assigns them.
            p2.CreditItemTotalScheme = CreditItemTotalScheme;
            p2.CreditImageTotalScheme = CreditImageTotalScheme;
            p2.CreditAmountTotalScheme = CreditAmountTotalScheme;
            // The reserved block is allocated here because the native structure expects an array
            // of exactly 104 ints in place.
            p2.Reserved = new int[104];
        }

        internal X9Result Start(out X9Parameters p, out X9Parameters2 p2, out StringBuilder sb)
        {
            X9Result rc = Start(out p, out sb);
            // The second block is built even when rc already holds a failure. The failure is still
            // what gets returned.
            StartParam2(out p2);
            return rc;
        }

        internal X9Result Start(out X9Parameters p, out X9Parameters2 p2)
        {
            X9Result rc = Start(out p);
            StartParam2(out p2);
            return rc;
        }

        internal X9Result Start(string input, out X9Parameters p, out StringBuilder sb)
        {
            X9Result rc = Start(out p);
            // With no input the buffer is blank. Otherwise the input is placed at the start of the
            // 3072-character buffer, and the engine both reads and writes the same field.
            if (string.IsNullOrEmpty(input))
                axString.InitStr(Global.MaxData, ref p.szData, out sb);
            else
                axString.InitStr(input, Global.MaxData, ref p.szData, out sb);
            // This is the buffer capacity, not the input length. Callers that pass real data, such
            // as SetField and Template, overwrite it with data.Length afterwards.
            p.nDataLength = Global.MaxData;
            return rc;
        }

        internal X9Result Start(string input, out X9Parameters p, out X9Parameters2 p2, out StringBuilder sb)
        {
            X9Result rc = Start(input, out p, out sb);
            StartParam2(out p2);
            return rc;
        }

        // Set param.szDestFileName based on fileName and WorkingDirectory
        internal void SetFileDefaults(ref X9Parameters param, string fileName, bool addDestExt, string destExt)
        {
            // An explicit destination always wins. Only an empty szDestFileName is filled in.
            // Example: WorkingDirectory "out" and fileName "in\data.x9" give "out\data.x9", and
            // "out\data.x9" plus destExt when addDestExt is true.
            if (String.IsNullOrEmpty(param.szDestFileName))
            {
                param.szDestFileName = System.IO.Path.Combine(WorkingDirectory, System.IO.Path.GetFileName(fileName));
                if (addDestExt)
                    param.szDestFileName += destExt;
            }
        }

        /// <summary>
        /// Packs a 32-entry flag array into an int: entry n equal to 1 sets bit n. Any other value,
        /// 2 included, leaves the bit clear. Example: entries 0 and 4 set give 0x11 (17). The array
        /// must hold at least 32 entries.
        /// </summary>
        private int GetBits(ref int[] LicData)
        {
            int bits = 0;
            int mask = 0x01;
            for (int n = 0; n < 32; n++)
            {
                if (LicData[n] == 1)
                    bits |= mask;
                // At n = 31 the mask is 0x80000000, so a 1 in entry 31 sets the sign bit and makes
                // the packed int negative. The final shift moves the bit out of range and is never
                // used.
                mask <<= 1;
            }
            return bits;
        }

        /// <summary>
        /// An expdate of -1 means there is no end date; the flag then only decides the wording. Any
        /// other value is read as seconds since 1970-01-01, so 86400 gives January 2, 1970.
        /// </summary>
        private string GetExpirationDesc(int expdate, int nFreeBit)
        {
            string strExpDate;
            if (expdate == -1)
            {
                // Any nonzero flag, not only 1, selects the non-expiring wording.
                if (nFreeBit == 0)
                    strExpDate = "Free Version";
                else
                    strExpDate = "Does not expire";
            }
            else
            {
                // The DateTime is built unspecified, not as UTC, so the date shown is the raw
                // calendar day, with no time-zone shift.
                var theTime = new DateTime(1970, 1, 1, 0, 0, 0).AddSeconds(expdate);
                // ToShortDateString follows the current culture, so the same day can read 1/2/1970
                // on one machine and 02.01.1970 on another. A negative value other than -1 gives a
                // date before 1970.
                strExpDate = $"Expires {theTime.ToShortDateString()}";
            }

            return strExpDate;
        }

        /// <summary>
        /// A holder for flags decoded from the two native license arrays. The engine array and the
        /// amplib array fill separate fields.
        /// </summary>
        class LicenseInfo
        {
            /// <summary>
            /// Each array is packed into an int with GetBits, so a caller can test a single entry
            /// as a bit.
            /// </summary>
            public int amplibBits;
            public int ax9libBits;
            /// <summary>
            /// Engine entry 23. It also selects the wording of expirationDate when the engine
            /// reports -1.
            /// </summary>
            public int x9TQ;
            /// <summary>
            /// Not filled by GetLicenseInfo. GetLicense reads entry 19 directly for this value.
            /// </summary>
            public int x937;
            /// <summary>
            /// Engine entry 22.
            /// </summary>
            public int x9180;
            /// <summary>
            /// Set to 1 when amplib entry 14 is positive, and 0 otherwise.
            /// </summary>
            public int amplib;
            /// <summary>
            /// speed1 and speed2 come only from amplib entries 2 and 3. speed3 to speed5 start from
            /// engine entries 4 to 6.
            /// </summary>
            public int speed1;
            public int speed2;
            public int speed3;
            public int speed4;
            public int speed5;
            public string expirationDate;

            public LicenseInfo()
            {
                amplibBits = 0;
                ax9libBits = 0;
                x9TQ = 0;
                x937 = 0;
                x9180 = 0;
                amplib = 0;
                speed1 = 0;
                speed2 = 0;
                speed3 = 0;
                speed4 = 0;
                speed5 = 0;
                expirationDate = "";
            }
        }


        /// <summary>
        /// Combines the engine and amplib license data. A missing engine array is reported as
        /// LicenseRequired. A failed amplib query is downgraded to Success, so the amplib fields
        /// simply stay 0.
        /// </summary>
        private X9Result GetLicenseInfo(out LicenseInfo info)
        {
            info = new LicenseInfo();

            var result = X9Result.Success;

            try
            {
                // Passed by ref and filled by the engine. The 0 is only a starting value.
                var nExpDate = 0;
                // The out argument replaces this array, so its 32 zero entries are never read.
                var LicData = new int[32];
                result = (X9Result)oNative.ax9GetLicenseInfo(ref nExpDate, out LicData);
                // The native call may report success yet return no array. That case is treated as
                // unlicensed, which also avoids indexing a null array below.
                if (result == X9Result.Success && LicData == null)
                    result = X9Result.LicenseRequired;

                if (result == X9Result.Success)
                {
                    // GetBits below reads entries 0 to 31, so the engine array must hold at least
                    // 32 entries for this branch to run without an index error.
                    info.x9TQ = LicData[23];
                    info.x9180 = LicData[22];
                    info.speed3 = LicData[4];
                    info.speed4 = LicData[5];
                    info.speed5 = LicData[6];
                    // With nExpDate of -1, x9TQ decides between the free and the non-expiring
                    // wording.
                    info.expirationDate = GetExpirationDesc(nExpDate, info.x9TQ);
                    info.ax9libBits = GetBits(ref LicData);
                }
                // As with LicData, the out argument replaces this array.
                var ampLibData = new int[32];
                // This overwrites the engine result, so an engine failure above is not reported
                // unless the amplib query fails too, and that failure is then reset to Success.
                result = (X9Result)oNative.ax9GetAmplibLicenseInfo(out ampLibData);    // Amplib's license data
                if (result == X9Result.Success)
                {
                    // Any positive amplib entry counts as enabled and is normalized to 1. speed3
                    // to speed5 set from the engine array above can only be raised to 1 here,
                    // never cleared.
                    if (ampLibData[14] > 0) info.amplib = 1;
                    if (ampLibData[2] > 0) info.speed1 = 1;
                    if (ampLibData[3] > 0) info.speed2 = 1;
                    if (ampLibData[4] > 0) info.speed3 = 1;
                    if (ampLibData[5] > 0) info.speed4 = 1;
                    if (ampLibData[6] > 0) info.speed5 = 1;
                    // amplibBits packs the raw entries under GetBits' rule. An entry of 2
                    // therefore turns amplib on above but leaves its own bit clear here.
                    info.amplibBits = GetBits(ref ampLibData);
                }
                else
                {
                    result = X9Result.Success;
                }
            }
            catch (Exception ex)
            {
                // After an exception, info keeps its constructor values in every field that was
                // not yet assigned.
                HandleException(ex, ref result);
            }

            return result;
        }

        /// <summary>
        /// The prefix makes validation failures easy to find in the shared log and the per-input
        /// log.
        /// </summary>
        void LogToFileAsError(string inputFileName, string fmt, params object[] args)
        {
            // The prefix is added to the format string before formatting, so args still line up
            // with the placeholders in fmt.
            LogToFile(inputFileName, "**ERROR** " + fmt, args);
        }

        /// <summary>
        /// Writes one line to the common log and, when an input file is given, also to &lt;input
        /// name&gt;.log. Both files live in WorkingDirectory, and both are opened for append and
        /// closed per line.
        /// </summary>
        protected void LogToFile(string inputFileName, string fmt, params object[] args)
        {
            try
            {
                // The stack is walked first so the name of the calling public method prefixes each
                // line.
                string methodName = GetMethodName();

                // Nothing is written when WorkingDirectory is empty, which includes the case where
                // the getter could not create the folder and returned empty.
                if (String.IsNullOrEmpty(WorkingDirectory))
                    return;
                if (!System.IO.Directory.Exists(WorkingDirectory))
                    return;

                // Don't want to write LogFile to input directories
                string logFileName = System.IO.Path.Combine(WorkingDirectory, System.IO.Path.GetFileName(LogFile));

                // Any IO failure, such as a locked file or a bad path, is swallowed by the outer
                // catch. Logging must never change an operation's result.
                var fs = new System.IO.StreamWriter(logFileName, true);
                try
                {
                    // fmt is a composite format string. A literal brace in a message, without
                    // matching args, throws, and the line is then silently lost.
                    fs.WriteLine(methodName + ": " + String.Format(fmt, args));
                }
                finally
                {
                    // Each line is written with its own open and close, so no log handle stays
                    // open between calls.
                    if (fs != null)
                        fs.Close();
                }

                // Calls that pass a null or empty name, such as Start, EnableTrace and
                // Finish(null, ...), write only to the shared log.
                if (!String.IsNullOrEmpty(inputFileName))
                {
                    string moreLogFileName;
                    // CSV input keeps its extension in the log name, so data.csv logs to
                    // data.csv.log and not data.log. This avoids sharing a log with a same-named
                    // 937 file.
                    if (KeepExtensionForLog)
                        moreLogFileName = System.IO.Path.Combine(WorkingDirectory, System.IO.Path.GetFileName(inputFileName) + ".log");
                    else
                        moreLogFileName = System.IO.Path.Combine(WorkingDirectory, System.IO.Path.GetFileNameWithoutExtension(inputFileName) + ".log");
                    // This file is opened separately after the shared line was written. A failure
                    // here loses only the per-input copy of the line.
                    var fs2 = new System.IO.StreamWriter(moreLogFileName, true);
                    try
                    {
                        fs2.WriteLine(methodName + ": " + String.Format(fmt, args));
                    }
                    finally
                    {
                        if (fs2 != null)
                            fs2.Close();
                    }
                }

            }
            catch
            {
            }
        }


        /// <summary>
        /// The single-block overload passes a blank second block and asks for it not to be logged.
        /// </summary>
        internal void LogX9Parameters(string filename, X9Parameters param)
        {
            LogX9Parameters(filename, param, new X9Parameters2(), false);
        }

        internal void LogX9Parameters(string filename, X9Parameters param, X9Parameters2 param2)
        {
            LogX9Parameters(filename, param, param2, true);
        }

        /// <summary>
        /// Logs every field the engine will see, so a failing call can be reproduced from the log
        /// alone.
        /// </summary>
        internal void LogX9Parameters(string filename, X9Parameters param, X9Parameters2 param2, bool bLogParam2)
        {
            // GetMethodName skips names containing Log or Parameter, so this normally yields the
            // public method that called LogX9Parameters, such as Balance or Merge.
            String methodName = GetMethodName();

            // Unlike LogToFile, which writes whenever a working directory exists, the whole
            // parameter dump is skipped when EnableLogging is false.
            if (!EnableLogging)
                return;

            // The four headings differ only in whether a caller name was found and whether a
            // parameter block was given.
            if (!String.IsNullOrEmpty(methodName))
                if ((object)param != null)
                    LogToFile(filename, "AX9LibNet: {0} with input AX9 Parameters ", methodName);
                else
                    LogToFile(filename, "AX9LibNet: {0} ", methodName);
            else
                if ((object)param != null)
                    LogToFile(filename, "AX9LibNet function with input AX9 Parameters ");
                else
                    LogToFile(filename, "AX9LibNet function ");

            // filename is also the per-input log target, so every line of this dump lands in that
            // file's own log as well as in the shared one.
            if (!String.IsNullOrEmpty(filename))
                LogToFile(filename, "Filename: {0} ", filename);

            if ((object)param != null)
            {
                LogToFile(filename, "Input Parameters: ");
                LogToFile(filename, "      szDestinationRouting = {0}", param.szDestinationRouting);
                LogToFile(filename, "      szCreatorRouting = {0}", param.szCreatorRouting);
                LogToFile(filename, "      szCreatorDate = {0}", param.szCreatorDate);
                LogToFile(filename, "      szWorkingDir = {0}", param.szWorkingDir);
                string data = "";
                // A buffer that starts with a NUL is logged as empty, rather than writing a
                // control character into the log.
                if (param.szData.Length > 0 && param.szData[0] != '\0')
                    data = param.szData;
                LogToFile(filename, "      szData = {0}", data);
                LogToFile(filename, "      szAuxFileName = {0}", param.szAuxFileName);
                LogToFile(filename, "      szDestFileName = {0}", param.szDestFileName);
                LogToFile(filename, "      szPickFileName = {0}", param.szPickFileName);
                LogToFile(filename, "      szReportFileName = {0}", param.szReportFileName);
                LogToFile(filename, "      szCashLetterID = {0}", param.szCashLetterID);
                LogToFile(filename, "      nCsvOn = {0}", param.eCsvOn);
                LogToFile(filename, "      nCashLetter = {0}", param.nCashLetter);
                LogToFile(filename, "      nBundle = {0}", param.nBundle);
                LogToFile(filename, "      nItem = {0}", param.nItem);
                LogToFile(filename, "      nRecord = {0}", param.nRecord);
                LogToFile(filename, "      nField = {0}", param.nField);
                LogToFile(filename, "      nDataLength = {0}", param.nDataLength);
                LogToFile(filename, "      nFileSet = {0}", param.nFileSet);
                LogToFile(filename, "      nTiffOutput = {0}", param.eTiffOutput);
                LogToFile(filename, "      nRepair = {0}", param.bRepair);
                LogToFile(filename, "      nUp = {0}", param.nUp);
                LogToFile(filename, "      nOccurrence = {0}", param.nOccurrence);
                LogToFile(filename, "      nLogging = {0}", param.bLogging);
                LogToFile(filename, "      nTiffVerify = {0}", param.bTiffVerify);
                LogToFile(filename, "      nFed = {0}", param.bFed);
                // The byte arrays are passed as single format arguments, so the log shows the
                // array's type name and not its contents.
                LogToFile(filename, "      szSequence = {0}", param.arSequence);
                LogToFile(filename, "      nVersion61Sour = {0}", param.nVersion61Sour);
                LogToFile(filename, "      nVersion61Dest = {0}", param.nVersion61Dest);
                if (bLogParam2)
                {
                    LogToFile(filename, "      Version68Sour = {0}", param2.Version68Sour);
                    LogToFile(filename, "      Version68Dest = {0}", param2.Version68Dest);
                    LogToFile(filename, "      bUpdateCreditImage = {0}", param2.bUpdateCreditImage);
                    LogToFile(filename, "      szDepositorDate = {0}", param2.szDepositorDate);
                    LogToFile(filename, "      szDepositorName = {0}", param2.szDepositorName);
                    LogToFile(filename, "      nXAccountNumber = {0}", param2.nXAccountNumber);
                    LogToFile(filename, "      nYAccountNumber = {0}", param2.nYAccountNumber);
                    LogToFile(filename, "      nXDepositorName = {0}", param2.nXDepositorName);
                    LogToFile(filename, "      nYDepositorName = {0}", param2.nYDepositorName);
                    LogToFile(filename, "      nXDepositorDate = {0}", param2.nXDepositorDate);
                    LogToFile(filename, "      nYDepositorDate = {0}", param2.nYDepositorDate);
                    LogToFile(filename, "      nXAmount = {0}", param2.nXAmount);
                    LogToFile(filename, "      nYAmount = {0}", param2.nYAmount);
                    LogToFile(filename, "      nXItemCount = {0}", param2.nXItemCount);
                    LogToFile(filename, "      nYItemCount = {0}", param2.nYItemCount);
                    LogToFile(filename, "      szDepositorRouting = {0}", param2.szDepositorRouting);
                    LogToFile(filename, "      nXDepositorRouting = {0}", param2.nXDepositorRouting);
                    LogToFile(filename, "      nYDepositorRouting = {0}", param2.nYDepositorRouting);
                    LogToFile(filename, "      bAdd26ForCredit = {0}", param2.bAdd26ForCredit);
                    LogToFile(filename, "      bAdd28ForCredit = {0}", param2.bAdd28ForCredit);
                }
                LogToFile(filename, "      nConvertImages = {0}", param.bConvertImages);
                LogToFile(filename, "      szAccount = {0}", param.arAccount);
                LogToFile(filename, "      bNonABAtoCredit = {0}", param.bNonABAtoCredit);
                LogToFile(filename, "      nMaxBundleItems = {0}", param.nMaxBundleItems);
                LogToFile(filename, "      bRepairImages = {0}", param.bRepairImages);
                LogToFile(filename, "      nRepairThreshold = {0}", param.nRepairThreshold);
                LogToFile(filename, "      nMaxImageSize = {0}", param.nMaxImageSize);
            }
        }
            

        /// <summary>
        /// Records the encoding and byte orders handed to the engine. They are logged as ints so
        /// the log shows the raw values the native side receives.
        /// </summary>
        private void LogX9Conversions(string filename, X9Conversions conversions)
        {
            // i is passed as a spare argument to the heading lines, which have no placeholder.
            // String.Format ignores extra arguments.
            int i = 0;

            if (!EnableLogging)
                return;

            if ((object)conversions != null)
            {
                LogToFile(filename, "X9 Conversion Parameters: ", i);
                i = (int)conversions.convertTiffToByte;
                LogToFile(filename, "      convertTiffToByte = {0}", i);
                i = (int)conversions.convertToByte;
                LogToFile(filename, "      convertToByte = {0}", i);
                i = (int)conversions.convertToChar;
                LogToFile(filename, "      convertToChar = {0}", i);
            }
            else
            {
                LogToFile(filename, "No Conversion Parameters present", i);
            }
        }

        /// <summary>
        /// Used only by SortDetectDups, to record the second pick file it hands to the duplicate
        /// sort.
        /// </summary>
        private void LogX9ParametersExtra(string filename, X9ParametersExtra extra)
        {
            int i = 0;

            if (!EnableLogging)
                return;

            if ((object)extra != null)
            {
                LogToFile(filename, "X9 Extra Parameters: ", i);
                LogToFile(filename, "      szPickFileTwo = {0}", extra.szPickFileTwo);
            }
            else
            {
                LogToFile(filename, "No X9 Extra Parameters present", i);
            }
        }

        /// <summary>
        /// Must run exactly once for each operation that called Start. It sets LastProcessTime,
        /// LastMessage and LastResult, and hides the progress form.
        /// </summary>
        protected void Finish(string filename, ref X9Result nResult)
        {
            try
            {
                // Measured from StartDateTime. Calls that reach Finish without running Start, such
                // as UsersAvailable or LogMessage, measure from whatever call last ran Start.
                LastProcessTime = DateTime.Now - StartDateTime;

                // For a license failure the message comes from the license-availability query, not
                // the generic text, so the caller sees why the license is missing.
                if (nResult == X9Result.LicenseRequired)
                {
                    // availability is an in-out argument, so Available is only its starting value
                    // before the engine fills it.
                    var availability = LicAvailability.Available;
                    string info = "";
                    // The product code sent here is the literal 104. GetLicenseAvailability
                    // instead sends the code its caller chose.
                    oNative.ax9GetLicenseAvailability(104, ref availability, ref info);
                    _LastMessage = info;
                }
                else
                {
                    // GetMessage's own status is ignored here. The backing field is passed because
                    // an out argument must be a variable and cannot be a property.
                    GetMessage(nResult, out _LastMessage);
                }
                LastResult = nResult;

                // Hidden on every completion, success or failure, so a dialog shown during the run
                // never lingers. The form is reused by the next call.
                formProgress.Hide();

                // Elapsed time, message and result are already stored at this point, so turning
                // logging off only drops the log line.
                if (!EnableLogging)
                    return;

                LogToFile(filename, "Result is {0}", nResult);
            }
            catch (Exception ex)
            {
                // The finishing exception's text replaces any message set earlier in this method.
                LastMessage = ex.Message;
                int rc = 0;
                HandleException(ex, ref rc);
                // An exception while finishing only replaces a successful result. A real failure
                // from the operation stays as the reported code.
                if (nResult == X9Result.Success)
                    nResult = (X9Result)rc;
                LastResult = nResult;
            }
        }

        #region Public Properties
        private string _WorkingDirectory;
        /// <summary>
        /// Caches the checked directory. An empty value means it has not been checked since the
        /// last assignment.
        /// </summary>
        private string InternalWorkingDirectory { get; set; }

        public string WorkingDirectory
        {
            get
            {
                try
                {
                    // The directory is checked and created only once per assignment, not on every
                    // read, because the getter is used many times per call.
                    if (!String.IsNullOrEmpty(InternalWorkingDirectory))
                    { // Only check once per instance
                        return InternalWorkingDirectory;
                    }
                    // The raw value is copied into the cache before the checks. An empty
                    // assignment therefore leaves the cache empty, and each read goes through this
                    // path again.
                    InternalWorkingDirectory = _WorkingDirectory;

                    if (String.IsNullOrEmpty(InternalWorkingDirectory))
                    {
                        return InternalWorkingDirectory;
                    }

                    if (!System.IO.Directory.Exists(InternalWorkingDirectory))
                    {
                        // A missing directory is created on first read, so callers may name a new
                        // folder. Creation failures are swallowed and the getter returns empty,
                        // which makes Start fail with WorkingDirectoryNotSet.
                        System.IO.Directory.CreateDirectory(InternalWorkingDirectory);
                    }

                    return InternalWorkingDirectory;
                }
                catch (Exception ex)
                {
                    var rc = 0;
                    HandleException(ex, ref rc);
                    // Empty is returned on failure. HandleException has already sent the cause to
                    // the native trace and stored it in ExceptionMessage.
                    return "";
                }
            }
            set
            {
                // Clearing the cache forces the next read to validate and create the new path.
                InternalWorkingDirectory = "";
                _WorkingDirectory = value;
            }
        }

        private int _VersionSourceRecord61;
        public int VersionSourceRecord61 { get { return _VersionSourceRecord61; } set { _VersionSourceRecord61 = value; } }
        
        private int _VersionDestRecord61;
        public int VersionDestRecord61 { get { return _VersionDestRecord61; } set { _VersionDestRecord61 = value; } }

        private X9Record68Format _VersionSourceRecord68;
        public X9Record68Format VersionSourceRecord68 { get { return _VersionSourceRecord68; } set { _VersionSourceRecord68 = value; } }

        private X9Record68Format _VersionDestRecord68;
        public X9Record68Format VersionDestRecord68 { get { return _VersionDestRecord68; } set { _VersionDestRecord68 = value; } }

        private string _Account;
        public string AccountNumber { get { return _Account; } set { _Account = value; } }

        private string _DestinationFile;
        public string DestinationFile { get { return _DestinationFile; } set { _DestinationFile = value; } }

        private string _PickFile;
        public string PickFile { get { return _PickFile; } set { _PickFile = value; } }

        private string _ReportFile;
        public string ReportFile { get { return _ReportFile; } set { _ReportFile = value; } }

        private int _RepairThreshold;
        public int RepairThreshold { get { return _RepairThreshold; } set { _RepairThreshold = value; } }

        private bool _RepairImages;
        public bool RepairImages { get { return _RepairImages; } set { _RepairImages = value; } }

        private int _MaxImageSize;
        public int MaxImageSize { get { return _MaxImageSize; } set { _MaxImageSize = value; } }
        public int MaxBundleItems
        {
            get { return _MaxBundleItems; }
            set { _MaxBundleItems = value; }
        }
        private string _AuxillaryFile;
        public string AuxillaryFile { get { return _AuxillaryFile; } set { _AuxillaryFile = value; } }

        private string _CashLetterID;
        public string CashLetterID { get { return _CashLetterID; } set { _CashLetterID = value; } }

        private string _CreatorDate;
        public string CreatorDate { get { return _CreatorDate; } set { _CreatorDate = value; } }

        private string _CreatorRouting;
        public string CreatorRouting { get { return _CreatorRouting; } set { _CreatorRouting = value; } }

        private string _SequenceNumber;
        public string SequenceNumber { get { return _SequenceNumber; } set { _SequenceNumber = value; } }

        private string _DestinationRouting;
        public string DestinationRouting { get { return _DestinationRouting; } set { _DestinationRouting = value; } }

        private string _LogFile;
        public string LogFile { 
            get {
                // With no explicit LogFile, the log goes to Ax9Lib.log inside WorkingDirectory.
                // LogToFile keeps only the file name, so an explicit path's folder is never used.
                string ans = "Ax9Lib.log";
                try
                {
                    // An explicit LogFile is returned exactly as given, path and all. Only the
                    // default is combined with WorkingDirectory.
                    if (!String.IsNullOrEmpty(_LogFile))
                        return _LogFile;
                    // Example: WorkingDirectory "out" gives "out\Ax9Lib.log". Start passes this
                    // full path to EnableTrace, while LogToFile keeps only "Ax9Lib.log" and places
                    // it in WorkingDirectory.
                    return System.IO.Path.Combine(WorkingDirectory, ans);
                }
                catch (Exception ex)
                {
                    int rc = 0;
                    HandleException(ex, ref rc);
                    // On failure the bare file name is returned. LogToFile puts it inside
                    // WorkingDirectory anyway.
                    return ans;
                }
            } 
            set { _LogFile = value; } 
        }

        private bool _FederalFormat;
        public bool FederalFormat { get { return _FederalFormat; } set { _FederalFormat = value; } }

        private string _AnalysisFile;
        public string AnalysisFile { get { return _AnalysisFile; } set { _AnalysisFile = value; } }

        private X9ProgressStatus _ProgressStatus;
        /// <summary>
        /// DefaultProgressCallback returns this on every tick. Setting Stop between ticks cancels
        /// the run at the next callback, whether or not the dialog is shown.
        /// </summary>
        public X9ProgressStatus ProgressStatus { get { return _ProgressStatus; } set { _ProgressStatus = value; } }

        private bool _EnableLogging;
        public bool EnableLogging { get { return _EnableLogging; } set { _EnableLogging = value; } }

        private bool _EnableVerboseLogging;
        /// <summary>
        /// Start passes this to EnableTrace on every call. LogMessage also checks it before
        /// tracing.
        /// </summary>
        public bool EnableVerboseLogging { get { return _EnableVerboseLogging; } set { _EnableVerboseLogging = value; } }

        private string _SourcePickFile;
        public string SourcePickFile { get { return _SourcePickFile; } set { _SourcePickFile = value; } }

        private X9ProgressDelegate _ProgressCallback;
        public X9ProgressDelegate ProgressCallback { get { return _ProgressCallback; } set { _ProgressCallback = value; } }

        private bool _ShowProgressDialog;
        public bool ShowProgressDialog { get { return _ShowProgressDialog; } set { _ShowProgressDialog = value; } }

        private string _ResultInfo;
        public string ResultInfo { get { return _ResultInfo; } set { _ResultInfo = value; } }

        /// <summary>
        /// Set by Start and read by Finish to compute LastProcessTime.
        /// </summary>
        private DateTime StartDateTime { get; set; }
        /// <summary>
        /// Holds the last flag given to EnableTrace.
        /// </summary>
        private bool ActiveTraceFlag { get; set; }
        /// <summary>
        /// Holds the latest exception text. Start clears it, HandleException sets it, and
        /// GetMessage appends it to ExceptionError messages.
        /// </summary>
        private string ExceptionMessage { get; set; }
        private bool KeepExtensionForLog { get; set; }

        private TimeSpan _LastProcessTime;
        public TimeSpan LastProcessTime { get { return _LastProcessTime; } set { _LastProcessTime = value; } }

        private string _LastMessage;
        /// <summary>
        /// Written by Finish from GetMessage, or from the license query when the result is
        /// LicenseRequired. The public setter lets a caller overwrite it between calls.
        /// </summary>
        public string LastMessage { get { return _LastMessage; } set { _LastMessage = value; } }

        private X9Result _LastResult;
        /// <summary>
        /// Updated by Start, Finish and HandleException. Methods that skip Finish, such as
        /// GetVersion and GetLicenseEx, leave it unchanged unless an exception gets classified.
        /// </summary>
        public X9Result LastResult { get { return _LastResult; } set { _LastResult = value; } }

        private bool _UpdateCreditImage;
        public bool UpdateCreditImage { get { return _UpdateCreditImage; } set { _UpdateCreditImage = value; } }

        private bool _Add26ForCredit;
        public bool Add26ForCredit { get { return _Add26ForCredit; } set { _Add26ForCredit = value; } }

        private bool _Add28ForCredit;
        public bool Add28ForCredit { get { return _Add28ForCredit; } set { _Add28ForCredit = value; } }

        private X9TotalingScheme _CreditItemTotalScheme;
        public X9TotalingScheme CreditItemTotalScheme { get { return _CreditItemTotalScheme; } set { _CreditItemTotalScheme = value; } }

        private X9TotalingScheme _CreditImageTotalScheme;
        public X9TotalingScheme CreditImageTotalScheme { get { return _CreditImageTotalScheme; } set { _CreditImageTotalScheme = value; } }

        private X9TotalingScheme _CreditAmountTotalScheme;
        public X9TotalingScheme CreditAmountTotalScheme { get { return _CreditAmountTotalScheme; } set { _CreditAmountTotalScheme = value; } }

        private string _DepositorDate;
        public string DepositorDate { get { return _DepositorDate; } set { _DepositorDate = value; } }

        private string _DepositorName;
        public string DepositorName { get { return _DepositorName; } set { _DepositorName = value; } }

        private string _DepositorRouting;
        public string DepositorRouting { get { return _DepositorRouting; } set { _DepositorRouting = value; } }

        private int _XAccountNumber;
        public int XAccountNumber { get { return _XAccountNumber; } set { _XAccountNumber = value; } }

        private int _YAccountNumber;
        public int YAccountNumber { get { return _YAccountNumber; } set { _YAccountNumber = value; } }

        private int _XDepositorName;
        public int XDepositorName { get { return _XDepositorName; } set { _XDepositorName = value; } }

        private int _YDepositorName;
        public int YDepositorName { get { return _YDepositorName; } set { _YDepositorName = value; } }

        private int _XDepositorDate;
        public int XDepositorDate { get { return _XDepositorDate; } set { _XDepositorDate = value; } }

        private int _YDepositorDate;
        public int YDepositorDate { get { return _YDepositorDate; } set { _YDepositorDate = value; } }

        private int _XDepositorRouting;
        public int XDepositorRouting { get { return _XDepositorRouting; } set { _XDepositorRouting = value; } }

        private int _YDepositorRouting;
        public int YDepositorRouting { get { return _YDepositorRouting; } set { _YDepositorRouting = value; } }

        private int _XAmount;
        public int XAmount { get { return _XAmount; } set { _XAmount = value; } }

        private int _YAmount;
        public int YAmount { get { return _YAmount; } set { _YAmount = value; } }

        private int _XItemCount;
        public int XItemCount { get { return _XItemCount; } set { _XItemCount = value; } }

        private int _YItemCount;
        public int YItemCount { get { return _YItemCount; } set { _YItemCount = value; } }

        /// <summary>
        /// These endorsement settings are private. Only SetEndorseDimensions and SetEndorseOptions
        /// set them, and Endorse937 and BadCharCorrection read them when building their endorsement
        /// block.
        /// </summary>
        private double EndorseTextBoxWidth { get; set; }

        private double EndorseTextBoxHeight { get; set; }

        private double EndorseRightOffset { get; set; }

        private double EndorseBottomOffset { get;  set; }

        /// <summary>
        /// Until SetEndorseOptions runs, EndorseType holds the enum's zero value, and EndorseFont
        /// and EndorseOptions are null, because the constructor does not set them.
        /// </summary>
        private X9EndorseType EndorseType { get; set; }

        private string EndorseFont { get; set; }

        private string EndorseOptions { get; set; }


    #endregion

        /// <summary>
        /// Builds returns for the items listed in auxFileName, using the given creator routing,
        /// date and sequence.
        /// </summary>
        public X9Result WriteReturn(string fileName, string auxFileName, string creatorRouting, string creatorDate, string sequence)
        {
            // Starting at Success means a throw before any assignment is classified by
            // HandleException as ExceptionError or a more specific code.
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                result = Start(out param);
                // On this early path Finish runs here, and the return skips the Finish after the
                // catch, so Finish runs exactly once per call.
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                // These arguments replace, for this call only, the values Start copied from
                // AuxillaryFile, CreatorRouting and CreatorDate. The properties themselves keep
                // their values.
                param.szAuxFileName = auxFileName;
                param.szCreatorRouting = creatorRouting;
                param.szCreatorDate = creatorDate;
                // The sequence argument is converted to a fixed-width byte array in the same way
                // Start converts SequenceNumber, and replaces it.
                param.arSequence = axConvert.StrToByteArray(sequence, Global.MaxSequence);
                // Default conversions are passed, because this method takes no encoding or
                // byte-order arguments.
                var conversions = new X9Conversions();
                // Logging runs after every field is set, so the log shows exactly what the engine
                // receives.
                LogX9Parameters(fileName, param);
                LogX9Conversions(fileName, conversions);
                // The engine's int status is cast straight to X9Result, so whatever code it
                // returns becomes the method's result.
                result = (X9Result)oNative.ax9ReturnList(fileName, ref param, ref conversions);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            // Runs after both the success path and the exception path, so LastResult and
            // LastMessage describe this call when it returns.
            Finish(fileName, ref result);
            return result;
        }

        public X9Result Append937(string fileName, string auxFileName, int cashLetter, int bundle, int item)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                result = Start(out param);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                // The item address is passed unchecked. Unlike WriteReturnItem, no
                // ValidateItemInput call rejects zero or negative values here.
                param.nCashLetter = cashLetter;
                param.nBundle = bundle;
                param.nItem = item;
                param.szAuxFileName = auxFileName;
                LogX9Parameters(fileName, param);
                // Only the first block is passed, so record 68 and depositor settings in
                // X9Parameters2 do not reach this call.
                result = (X9Result)oNative.ax9Append937(fileName, ref param);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        /// <summary>
        /// Rejects a destination format given without a matching source format. Test and balance
        /// only read the file, so only the source version applies.
        /// </summary>
        private X9Result ValidateOnlyNeedSource(X9Parameters param, X9Parameters2 param2)
        {
            X9Result result = X9Result.Success;
            // A destination version above 1 while the source is at most 1 means the caller set the
            // wrong property. The message for this code names the property to use.
            if (result == X9Result.Success && param.nVersion61Dest > 1 && param.nVersion61Sour <= 1)
                result = X9Result.UseSource61InsteadOfDest61;
            // Example: a Version68Dest that casts to 3 with a Version68Sour of 0 gives
            // UseSource68InsteadOfDest68. The record 61 check runs first, so when both are wrong
            // only the record 61 code is reported.
            if (result == X9Result.Success && (int)param2.Version68Dest > 1 && (int)param2.Version68Sour <= 1)
                result = X9Result.UseSource68InsteadOfDest68;
            return result;
        }

        public X9Result TestBalance(string fileName)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                X9Parameters2 param2;
                // Both blocks are built because the native test takes both.
                result = Start(out param, out param2);
                if (result == X9Result.Success)
                    result = ValidateOnlyNeedSource(param, param2);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                LogX9Parameters(fileName, param, param2);
                result = (X9Result)oNative.ax9TestBalanceFile(fileName, ref param, ref param2);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result Balance(string fileName)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                X9Parameters2 param2;
                result = Start(out param, out param2);
                if (result == X9Result.Success)
                    result = ValidateOnlyNeedSource(param, param2);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                LogX9Parameters(fileName, param, param2);
                // Same checks and logging as TestBalance. Only the native call differs.
                result = (X9Result)oNative.ax9BalanceFile(fileName, ref param, ref param2);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        /// <summary>
        /// Returns the engine's text report in data, along with the length the engine reports in
        /// nDataLength. The other overloads use this same buffer convention.
        /// </summary>
        public X9Result TestPrintReady(string fileName, out string data, out int dataLength)
        {
            X9Result result = X9Result.Success;
            data = "";
            dataLength = 0;
            try
            {
                X9Parameters param;
                X9Parameters2 param2;
                StringBuilder sb;
                // The text-buffer overload is used, so the engine has 3072 characters of room in
                // szData for its report.
                result = Start(out param, out param2, out sb);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                LogX9Parameters(fileName, param, param2);
                result = (X9Result)oNative.ax9PrintReady(fileName, ref param, ref param2);
                // szData is read after the call whatever the result, so callers should check the
                // returned code before trusting data.
                data = param.szData.ToString();
                // This is the length the engine left in nDataLength after the call. If the engine
                // leaves the field unchanged, it is the 3072 capacity Start set.
                dataLength = param.nDataLength;
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        /// <summary>
        /// A lighter form of the license query that reads only the engine array. The expiration
        /// wording depends on entry 23, and the bits cover all 32 entries.
        /// </summary>
        public X9Result GetLicenseInfo(out string sExpDate, out int nAx9LicenseBits)
        {
            sExpDate = "";
            nAx9LicenseBits = 0;
            // No Start or Finish here, so LastResult and LastMessage keep the previous call's
            // values unless an exception gets classified.
            X9Result result = X9Result.Success;
            try
            {
                int freeBit = 0;
                int expDate = 0;
                int[] licData;
                result = (X9Result)oNative.ax9GetLicenseInfo(ref expDate, out licData);
                // Same guard as the private GetLicenseInfo: a success with no array is reported as
                // LicenseRequired.
                if (result == X9Result.Success && licData == null)
                    result = X9Result.LicenseRequired;
                if (result == X9Result.Success)
                {
                    freeBit = licData[23];
                    nAx9LicenseBits = GetBits(ref licData);
                    sExpDate = GetExpirationDesc(expDate, freeBit);
                }
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            return result;
        }

        /// <summary>
        /// Wraps the combined license query. spare1 and spare2 are always returned as 0.
        /// </summary>
        public X9Result GetLicenseEx(out string expirationDate, out int x9TQ, out int amplib, out int ampLicenseBits, out int spare1, out int spare2)
        {
            expirationDate = "";
            x9TQ = 0;
            ampLicenseBits = 0;
            amplib = 0;
            spare1 = 0;
            spare2 = 0;
            X9Result result = X9Result.Success;
            try
            {
                LicenseInfo info;
                // The combined query ends in Success unless it caught an exception, because it
                // replaces the engine result with the amplib one and resets an amplib failure to
                // Success.
                result = GetLicenseInfo(out info);
                if (result == X9Result.Success)
                {
                    // Only four of the collected values are returned. The speed entries, x9180 and
                    // ax9libBits stay inside info.
                    expirationDate = info.expirationDate;
                    x9TQ = info.x9TQ;
                    ampLicenseBits = info.amplibBits;
                    amplib = info.amplib;
                }
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            return result;
        }

        /// <summary>
        /// Tries the engine's message table first. If that fails or throws, it falls back to
        /// built-in texts for the wrapper-only codes. The returned code is the message lookup's own
        /// status, not the result passed in.
        /// </summary>
        public X9Result GetMessage(X9Result result, out string message)
        {
            message = "";
            X9Result rc = X9Result.Success;
            // LastResult is captured before the lookup, because the lookup itself must not decide
            // whether the exception text gets appended.
            X9Result lastResult = LastResult;
            // A fresh block, not one built by Start, so a message lookup never resets LastResult,
            // pushes the working directory or touches tracing.
            var param = new X9Parameters();
            StringBuilder sb;
            axString.InitStr(Global.MaxData, ref param.szData, out sb);
            param.nDataLength = Global.MaxData;
            // No progress callback for a message lookup, so the dialog is never touched.
            param.callback = null;
            try
            {
                // The code goes to the engine as a plain int, and the engine writes the matching
                // text into the 3072-character szData.
                rc = (X9Result)oNative.ax9MessageText((int)result, ref param);
            }
            catch
            {
                rc = X9Result.ExceptionError;
            }
            if (rc == X9Result.Success)
                message = param.szData;
            if (rc != X9Result.Success)
            {
                // Example: WorkingDirectoryNotSet with a failed lookup gives "WorkingDirectory
                // property is not set". Any code without a case here gives "Unknown".
                switch (result)
                {
                    case X9Result.NotImplemented:
                        message = "Not Implemented";
                        break;
                    case X9Result.ExceptionError:
                        message = "Internal Error";
                        break;
                    case X9Result.InputDataTooLong:
                        message = "Length of input data is too big";
                        break;
                    case X9Result.ReturnReasonTooLong:
                        message = "Length of return reason can be larger than 1";
                        break;
                    case X9Result.ReturnReasonInvalid:
                        message = "Return reason must be 1 char";
                        break;
                    case X9Result.WorkingDirectoryNotSet:
                        message = "WorkingDirectory property is not set";
                        break;
                    case X9Result.AuxillaryFileNotSet:
                        message = "AuxillaryFile property is not set";
                        break;
                    case X9Result.MissingAx9LibDLL:
                        message = "Cannot find Ax9Lib.dll or Ax9Lib64.dll in path";
                        break;
                    case X9Result.UseSource61InsteadOfDest61:
                        message = "Use VersionSourceRecord61 instead of VersionDestRecord61";
                        break;
                    case X9Result.UseSource68InsteadOfDest68:
                        message = "Use VersionSourceRecord68 instead of VersionDestRecord68";
                        break;
                    default:
                        message = "Unknown";
                        break;
                }
            }
            // The .NET exception text is appended only when the result being described is also the
            // latest one. Otherwise an unrelated old exception would leak into the message.
            if (result == X9Result.ExceptionError && lastResult == X9Result.ExceptionError)
                message = message + ". " + ExceptionMessage;
            // Finish ignores this status and uses only the text. Direct callers can use it to tell
            // whether the engine or the fallback supplied the message.
            return rc;
        }

        /// <summary>
        /// Reads the engine license array directly. Here entry 19, and not entry 23, decides the
        /// expiration wording.
        /// </summary>
        public X9Result GetLicense(out string expirationDate, out int x937, out int speed3, out int speed4, out int speed5)
        {
            expirationDate = "";
            x937 = 0;
            speed3 = 0;
            speed4 = 0;
            speed5 = 0;
            X9Result result = X9Result.Success;
            try
            {
                int[] licData;
                int expDate = 0;
                result = (X9Result)oNative.ax9GetLicenseInfo(ref expDate, out licData);
                if (result == X9Result.Success)
                {
                    // Entry 19 is returned as x937 and selects the expiration wording. Entries 4
                    // to 6 come back as the engine gave them, without the amplib merge that
                    // GetLicenseEx's query applies.
                    x937 = licData[19];
                    speed3 = licData[4];
                    speed4 = licData[5];
                    speed5 = licData[6];
                    expirationDate = GetExpirationDesc(expDate, x937);
                }
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            return result;
        }

        /// <summary>
        /// A fixed conversion with the format version forced to 15. Repair, image limits, bundle
        /// limits and image conversion are all switched off, so the output differs from the input
        /// only in format.
        /// </summary>
        public X9Result ConvertToUCD(string fileName)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                X9Parameters2 param2;
                StringBuilder sb;
                result = Start(out param, out param2, out sb);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                // Destination 15 is the value ConvertFromUCD uses as its source, so the two calls
                // form a pair.
                param.nVersion61Dest = 15;
                param.bNonABAtoCredit = false;
                param.nRepairThreshold = 0;
                param.nMaxImageSize = 0;
                param.nMaxBundleItems = 0;
                param.bRepairImages = false;
                param.bConvertImages = false;
                var conversions = new X9Conversions();
                // The conversions are fixed here: Intel TIFF order, Motorola record order and
                // EBCDIC text are sent no matter what the input file holds.
                conversions.convertTiffToByte = X9ByteOrder.Intel;
                conversions.convertToByte = X9ByteOrder.Motorola;
                conversions.convertToChar = X9CharType.Ebcdic;
                LogX9Parameters(fileName, param, param2);
                LogX9Conversions(fileName, conversions);
                result = (X9Result)oNative.ax9Read937Write937(fileName, ref param, ref param2, ref conversions);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        /// <summary>
        /// The reverse of ConvertToUCD: the source is forced to version 15 and the destination to
        /// 1. Image conversion is left as Start set it.
        /// </summary>
        public X9Result ConvertFromUCD(string fileName)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                X9Parameters2 param2;
                StringBuilder sb;
                result = Start(out param, out param2, out sb);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                // Source 15 matches ConvertToUCD's destination. Destination 1 is also fixed,
                // whatever VersionDestRecord61 holds.
                param.nVersion61Sour = 15;
                param.nVersion61Dest = 1;
                param.bNonABAtoCredit = false;
                param.nRepairThreshold = 0;
                param.nMaxImageSize = 0;
                param.nMaxBundleItems = 0;
                // The same fixed conversions as ConvertToUCD.
                var conversions = new X9Conversions();
                conversions.convertTiffToByte = X9ByteOrder.Intel;
                conversions.convertToByte = X9ByteOrder.Motorola;
                conversions.convertToChar = X9CharType.Ebcdic;
                LogX9Parameters(fileName, param, param2);
                LogX9Conversions(fileName, conversions);
                result = (X9Result)oNative.ax9Read937Write937(fileName, ref param, ref param2, ref conversions);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        /// <summary>
        /// Returns one item, addressed by cash letter, bundle and item. The return code travels in
        /// szData and must be exactly one character.
        /// </summary>
        public X9Result WriteReturnItem(string fileName, string creatorRouting, string creatorDate, string returnCode, int cashLetter, int bundle, int item, string sequence)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                StringBuilder sb;
                // The return code seeds szData through the input overload. A null or empty code
                // leaves the buffer blank, and ValidateReturnReason below then rejects it.
                result = Start(returnCode, out param, out sb);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                // The checks run after Start, so a missing working directory is reported before a
                // bad return code or item position.
                result = ValidateReturnReason(fileName, returnCode);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                // Example: cashLetter 1, bundle 0 and item 3 stop here with ItemNotFound, and the
                // engine is never called.
                result = ValidateItemInput(fileName, cashLetter, bundle, item);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                StringBuilder auxSb;
                // Clears the auxiliary name to an empty 304-character buffer, which overwrites
                // AuxillaryFile. The engine can then write a name back into this field.
                axString.InitStr(Global.MaxPath, ref param.szAuxFileName, out auxSb);
                // Only the single return-code character in szData is meaningful to the engine.
                param.nDataLength = 1;
                param.szCreatorRouting = creatorRouting;
                param.szCreatorDate = creatorDate;
                param.nCashLetter = cashLetter;
                param.nBundle = bundle;
                param.nItem = item;
                param.arSequence = axConvert.StrToByteArray(sequence, Global.MaxSequence);
                var conversions = new X9Conversions();
                LogX9Parameters(fileName, param);
                LogX9Conversions(fileName, conversions);
                // Only the first block and default conversions go to the engine for a single-item
                // return.
                result = (X9Result)oNative.ax9ReturnItem(fileName, ref param, ref conversions);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        /// <summary>
        /// Writes CSV with TIFF output left at its default. ConvertToCsvSit differs only by forcing
        /// single-image TIFF.
        /// </summary>
        public X9Result ConvertToCsvBlob(string fileName)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                X9Parameters2 param2;
                // No text buffer is allocated, so szData stays the empty string Start set.
                result = Start(out param, out param2);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                LogX9Parameters(fileName, param, param2);
                result = (X9Result)oNative.ax9Read937WriteCsv(fileName, ref param, ref param2);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result ConvertToNsfBlob(string fileName)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                // Only the first block is built, so record 68 and depositor settings do not reach
                // this conversion.
                result = Start(out param);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                LogX9Parameters(fileName, param);
                result = (X9Result)oNative.ax9Read937WriteNsfBlob(fileName, ref param);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result ConvertFrom937(string fileName, X9CharType srcEncoding, X9ByteOrder srcByteOrder, X9ByteOrder tifByteOrder, bool convertImages, bool nonABAtoCredit)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                X9Parameters2 param2;
                StringBuilder sb;
                result = Start(out param, out param2, out sb);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                // Both flags come from the arguments and replace this call's defaults.
                // bNonABAtoCredit had been set to false by Start.
                param.bConvertImages = convertImages;
                param.bNonABAtoCredit = nonABAtoCredit;
                var conversions = new X9Conversions();
                // srcEncoding goes to convertToChar, srcByteOrder to convertToByte and
                // tifByteOrder to convertTiffToByte. ConvertFromCsv and the Merge and Limit
                // methods use the same mapping.
                conversions.convertTiffToByte = tifByteOrder;
                conversions.convertToByte = srcByteOrder;
                conversions.convertToChar = srcEncoding;
                LogX9Parameters(fileName, param, param2);
                LogX9Conversions(fileName, conversions);
                result = (X9Result)oNative.ax9Read937Write937(fileName, ref param, ref param2, ref conversions);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result ConvertTo180(string fileName, bool nonABAtoCredit)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                StringBuilder sb;
                // The buffer overload gives the engine 3072 characters of room in szData, though
                // nothing here reads it back after the call.
                result = Start(out param, out sb);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                param.bNonABAtoCredit = nonABAtoCredit;
                LogX9Parameters(fileName, param);
                result = (X9Result)oNative.ax9Read937Write180(fileName, ref param);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result ConvertFromCsv(string fileName, X9CharType srcEncoding, X9ByteOrder srcByteOrder, X9ByteOrder tifByteOrder)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                X9Parameters2 param2;
                result = Start(out param, out param2);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                // CSV input keeps its extension in the per-input log name. This must be set after
                // Start, because Start resets it to false.
                KeepExtensionForLog = true;
                var conversions = new X9Conversions();
                conversions.convertTiffToByte = tifByteOrder;
                conversions.convertToByte = srcByteOrder;
                conversions.convertToChar = srcEncoding;
                LogX9Parameters(fileName, param, param2);
                LogX9Conversions(fileName, conversions);
                result = (X9Result)oNative.ax9ReadCsvWrite937(fileName, ref param, ref param2, ref conversions);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result ConvertToCsvSit(string fileName)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                X9Parameters2 param2;
                result = Start(out param, out param2);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                param.eTiffOutput = X9TiffType.SingleImageTiff;
                LogX9Parameters(fileName, param, param2);
                result = (X9Result)oNative.ax9Read937WriteCsv(fileName, ref param, ref param2);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result Split(string fileName)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                StringBuilder sb;
                // Split, SplitCashLetter and Merge all allocate the text buffer, and none of them
                // reads szData after the call.
                result = Start(out param, out sb);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                LogX9Parameters(fileName, param);
                result = (X9Result)oNative.ax9SplitBundle(fileName, ref param);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result SplitCashLetter(string fileName)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                StringBuilder sb;
                result = Start(out param, out sb);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                LogX9Parameters(fileName, param);
                result = (X9Result)oNative.ax9SplitCashLetter(fileName, ref param);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result Merge(string fileName)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                StringBuilder sb;
                result = Start(out param, out sb);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                LogX9Parameters(fileName, param);
                result = (X9Result)oNative.ax9Merge(fileName, ref param);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        /// <summary>
        /// Copies the items listed in auxFileName out of fileName.
        /// </summary>
        public X9Result ListCopy(string fileName, string auxFileName)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                result = Start(out param);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                // An empty auxFileName is sent as it is. Only MicrCorrection rejects an empty
                // auxiliary name before calling the engine.
                param.szAuxFileName = auxFileName;
                LogX9Parameters(fileName, param);
                result = (X9Result)oNative.ax9CopyList(fileName, ref param);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result ItemCopy(string fileName, string auxFileName, int cashLetter, int bundle, int item)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                result = Start(out param);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                // This plain assignment is replaced a few lines below by the buffered copy of the
                // same name.
                param.szAuxFileName = auxFileName;
                param.nCashLetter = cashLetter;
                param.nBundle = bundle;
                param.nItem = item;
                StringBuilder sb;
                // The auxiliary name goes to the engine in a 304-character buffer, which the
                // engine may fill with the name of the file it writes.
                axString.InitStr(auxFileName, Global.MaxPath, ref param.szAuxFileName, out sb);
                LogX9Parameters(fileName, param);
                result = (X9Result)oNative.ax9CopyItem(fileName, ref param);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result ListDelete(string fileName, string auxFileName)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                result = Start(out param);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                param.szAuxFileName = auxFileName;
                LogX9Parameters(fileName, param);
                result = (X9Result)oNative.ax9DeleteList(fileName, ref param);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result ItemDelete(string fileName, string auxFileName, int cashLetter, int bundle, int item)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                result = Start(out param);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                param.szAuxFileName = auxFileName;
                param.nCashLetter = cashLetter;
                param.nBundle = bundle;
                param.nItem = item;
                StringBuilder sb;
                // As in ItemCopy, the name is placed in a writable 304-character buffer, so the
                // engine can return a file name through it.
                axString.InitStr(auxFileName, Global.MaxPath, ref param.szAuxFileName, out sb);
                LogX9Parameters(fileName, param);
                result = (X9Result)oNative.ax9DeleteItem(fileName, ref param);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result AppendCsv(string fileName, string auxFileName, int cashLetter, int bundle, int item)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                result = Start(out param);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                // Unlike ItemCopy and ItemDelete, the name goes as a plain string with no writable
                // buffer, and the item address is not validated.
                param.szAuxFileName = auxFileName;
                param.nCashLetter = cashLetter;
                param.nBundle = bundle;
                param.nItem = item;
                LogX9Parameters(fileName, param);
                result = (X9Result)oNative.ax9AppendCsv(fileName, ref param);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result PrependCsv(string fileName, string auxFileName, int cashLetter, int bundle, int item)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                result = Start(out param);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                // Mirrors AppendCsv. The same fields are set, and only the native call differs.
                param.szAuxFileName = auxFileName;
                param.nCashLetter = cashLetter;
                param.nBundle = bundle;
                param.nItem = item;
                LogX9Parameters(fileName, param);
                result = (X9Result)oNative.ax9PrependCsv(fileName, ref param);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result Prepend937(string fileName, string auxFileName, int cashLetter, int bundle, int item)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                result = Start(out param);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                // Mirrors Append937 with the prepending native call. The item address again goes
                // unchecked.
                param.szAuxFileName = auxFileName;
                param.nCashLetter = cashLetter;
                param.nBundle = bundle;
                param.nItem = item;
                LogX9Parameters(fileName, param);
                result = (X9Result)oNative.ax9Prepend937(fileName, ref param);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        /// <summary>
        /// Reads one field at a given occurrence. data receives whatever the engine wrote into the
        /// 3072-character buffer.
        /// </summary>
        public X9Result GetField(string fileName, int cashLetter, int bundle, int item, int record, int field, int occurrence, out string data)
        {
            X9Result result = X9Result.Success;
            data = "";
            try
            {
                X9Parameters param;
                StringBuilder sb;
                // The buffer overload gives the engine room for the field text, which is copied to
                // data after the call.
                result = Start(out param, out sb);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                param.nCashLetter = cashLetter;
                param.nBundle = bundle;
                param.nItem = item;
                param.nRecord = record;
                param.nField = field;
                param.nOccurrence = occurrence;
                LogX9Parameters(fileName, param);
                result = (X9Result)oNative.ax9GetField(fileName, ref param);
                // data is read whatever the engine returned, so a failure code can come back
                // together with leftover buffer content.
                data = param.szData.ToString();
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result SetField(string fileName, int cashLetter, int bundle, int item, int record, int field, int occurrence, string data)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                StringBuilder sb;
                // data seeds szData. Example: an empty data leaves the buffer blank, and the
                // length line below then sends 0.
                result = Start(data, out param, out sb);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                // The engine is told the real input length, not the buffer size, so it copies
                // exactly data.Length characters. A null data has already thrown inside Start and
                // is reported as ExceptionError.
                param.nDataLength = data.Length;
                param.nCashLetter = cashLetter;
                param.nBundle = bundle;
                param.nItem = item;
                param.nRecord = record;
                param.nField = field;
                param.nOccurrence = occurrence;
                LogX9Parameters(fileName, param);
                result = (X9Result)oNative.ax9SetField(fileName, ref param);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result SelectList937(string fileName, string auxFileName)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                result = Start(out param);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                param.szAuxFileName = auxFileName;
                LogX9Parameters(fileName, param);
                result = (X9Result)oNative.ax9SelectList937(fileName, ref param);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result SelectItem937(string fileName, int cashLetter, int bundle, int item)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                result = Start(out param);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                param.nCashLetter = cashLetter;
                param.nBundle = bundle;
                param.nItem = item;
                StringBuilder sb;
                // No AuxFileName argument here. An empty 304-character buffer is supplied, and the
                // engine may fill it.
                axString.InitStr(Global.MaxPath, ref param.szAuxFileName, out sb);
                LogX9Parameters(fileName, param);
                result = (X9Result)oNative.ax9SelectItem937(fileName, ref param);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result SelectItemCsv(string fileName, int cashLetter, int bundle, int item)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                result = Start(out param);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                param.nCashLetter = cashLetter;
                param.nBundle = bundle;
                param.nItem = item;
                StringBuilder sb;
                axString.InitStr(Global.MaxPath, ref param.szAuxFileName, out sb);
                LogX9Parameters(fileName, param);
                result = (X9Result)oNative.ax9SelectItemCsv(fileName, ref param);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result SelectListCsv(string fileName, string auxFileName)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                result = Start(out param);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                param.szAuxFileName = auxFileName;
                LogX9Parameters(fileName, param);
                result = (X9Result)oNative.ax9SelectListCsv(fileName, ref param);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result Sort(string fileName, int fileSetIndex)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                result = Start(out param);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                // fileSetIndex goes to nFileSet with no range check here.
                param.nFileSet = fileSetIndex;
                LogX9Parameters(fileName, param);
                result = (X9Result)oNative.ax9Sort(fileName, ref param);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        /// <summary>
        /// Checks fileName against the history file histName and returns the report text.
        /// TestAddDup also adds to the history.
        /// </summary>
        public X9Result TestDup(string fileName, string histName, out string data)
        {
            X9Result result = X9Result.Success;
            data = "";
            try
            {
                X9Parameters param;
                StringBuilder sb;
                // The buffer receives the engine's duplicate report, which is copied to data after
                // the call.
                result = Start(out param, out sb);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                LogX9Parameters(fileName, param);
                // histName travels as a separate native argument, not inside the parameter block.
                result = (X9Result)oNative.ax9DupFileTest(fileName, histName, ref param);
                data = param.szData.ToString();
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result TestAddDup(string fileName, string histName, out string data)
        {
            X9Result result = X9Result.Success;
            data = "";
            try
            {
                X9Parameters param;
                StringBuilder sb;
                result = Start(out param, out sb);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                LogX9Parameters(fileName, param);
                // Same setup as TestDup. Only the native call differs, and it also adds to the
                // history.
                result = (X9Result)oNative.ax9DupFileTestAdd(fileName, histName, ref param);
                data = param.szData.ToString();
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        /// <summary>
        /// The second parameter block is built even when Start failed. This is harmless, because
        /// the failure path returns before it is used.
        /// </summary>
        public X9Result CutterSort(string fileName, int nUp)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                result = Start(out param);
                X9Parameters2 param2;
                StartParam2(out param2);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                // nUp is the only field this method sets itself. Everything else comes from the
                // properties through Start and StartParam2.
                param.nUp = nUp;
                LogX9Parameters(fileName, param, param2);
                result = (X9Result)oNative.ax9CutterSortEx(fileName, ref param, ref param2);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result ConvertToNsfSit(string fileName)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                StringBuilder sb;
                // Same shape as ConvertToNsfBlob, but with the 3072-character text buffer
                // allocated.
                result = Start(out param, out sb);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                LogX9Parameters(fileName, param);
                result = (X9Result)oNative.ax9Read937WriteNsfSit(fileName, ref param);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result ConvertToNsfMit(string fileName)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                StringBuilder sb;
                result = Start(out param, out sb);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                LogX9Parameters(fileName, param);
                result = (X9Result)oNative.ax9Read937WriteNsfMit(fileName, ref param);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        /// <summary>
        /// Reading NSF forces Intel byte order for TIFF images. Only the character and record byte
        /// order come from the caller.
        /// </summary>
        public X9Result ConvertFromNsf(string fileName, string destinationRouting, string creatorRouting, string sequence, bool fed, X9CharType srcEncoding, X9ByteOrder srcByteOrder)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                result = Start(out param);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                // These arguments replace, for this call, the DestinationRouting, CreatorRouting,
                // SequenceNumber and FederalFormat values that Start copied.
                param.szDestinationRouting = destinationRouting;
                param.szCreatorRouting = creatorRouting;
                param.arSequence = axConvert.StrToByteArray(sequence, Global.MaxSequence);
                param.bFed = fed;
                var conversions = new X9Conversions();
                conversions.convertTiffToByte = X9ByteOrder.Intel;
                conversions.convertToByte = srcByteOrder;
                conversions.convertToChar = srcEncoding;
                LogX9Parameters(fileName, param);
                LogX9Conversions(fileName, conversions);
                result = (X9Result)oNative.ax9ReadNsfSitWrite937(fileName, ref param, ref conversions);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        /// <summary>
        /// A data-driven field write. The native account argument is always passed as an empty
        /// string.
        /// </summary>
        public X9Result Template(string fileName, string destinationRouting, string creatorRouting, int cashLetter, int bundle, int item, int record, int field, string data, int fileSetIndex)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                X9Parameters2 param2;
                StringBuilder sb;
                // data seeds szData, as in SetField, and both parameter blocks are built.
                result = Start(data, out param, out param2, out sb);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                // Like SetField, the length tells the engine how many characters of szData are
                // real.
                param.nDataLength = data.Length;
                param.szDestinationRouting = destinationRouting;
                param.szCreatorRouting = creatorRouting;
                param.nCashLetter = cashLetter;
                param.nBundle = bundle;
                param.nItem = item;
                param.nRecord = record;
                param.nField = field;
                param.nFileSet = fileSetIndex;
                var conversions = new X9Conversions();
                LogX9Parameters(fileName, param, param2);
                LogX9Conversions(fileName, conversions);
                string account = "";
                result = (X9Result)oNative.ax9TemplateEx(fileName, account, ref param, ref param2, ref conversions);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result SetAllFields(string fileName, int record, int field, string data)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                StringBuilder sb;
                result = Start(data, out param, out sb);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                // No cash letter, bundle or item is set, so those fields keep the values Start
                // left. Example: data "ABC" sends nDataLength 3.
                param.nDataLength = data.Length;
                param.nRecord = record;
                param.nField = field;
                LogX9Parameters(fileName, param);
                result = (X9Result)oNative.ax9SetAll(fileName, ref param);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result FindPick(string fileName, string auxFileName, int record, int field, int occurrence)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                result = Start(out param);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                param.szAuxFileName = auxFileName;
                param.nRecord = record;
                param.nField = field;
                param.nOccurrence = occurrence;
                LogX9Parameters(fileName, param);
                result = (X9Result)oNative.ax9FindPick(fileName, ref param);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result WriteReturnFindList(string fileName, string auxFileName, string creatorRouting, string creatorDate, string sequence, int record, int field, int occurrence)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                result = Start(out param);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                param.szAuxFileName = auxFileName;
                param.szCreatorRouting = creatorRouting;
                param.szCreatorDate = creatorDate;
                // The same fields as WriteReturn, plus the record, field and occurrence sent
                // below.
                param.arSequence = axConvert.StrToByteArray(sequence, Global.MaxSequence);
                param.nRecord = record;
                param.nField = field;
                param.nOccurrence = occurrence;
                var conversions = new X9Conversions();
                LogX9Parameters(fileName, param);
                LogX9Conversions(fileName, conversions);
                result = (X9Result)oNative.ax9ReturnFindList(fileName, ref param, ref conversions);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result TestExchangeReady(string fileName, out string data, out int dataLength)
        {
            X9Result result = X9Result.Success;
            data = "";
            dataLength = 0;
            try
            {
                X9Parameters param;
                X9Parameters2 param2;
                StringBuilder sb;
                // Same buffer convention as TestPrintReady. The report and its length are read
                // back after the call.
                result = Start(out param, out param2, out sb);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                LogX9Parameters(fileName, param, param2);
                result = (X9Result)oNative.ax9ExchangeReady(fileName, ref param, ref param2);
                data = param.szData.ToString();
                dataLength = param.nDataLength;
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        /// <summary>
        /// processes is passed straight through to the engine, with no range check here.
        /// </summary>
        public X9Result Verify937ToNsfBlob(string fileName, X9VerifyMode mode, int processes)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                result = Start(out param);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                LogX9Parameters(fileName, param);
                // mode is passed as its int value, and processes goes through unchanged.
                result = (X9Result)oNative.ax9Verify937WriteNsfBlob(fileName, (int)mode, processes, ref param);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result MergeCashLetters(string fileName, X9CharType srcEncoding, X9ByteOrder srcByteOrder, X9ByteOrder tifByteOrder, bool convertImages, bool nonABAtoCredit)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                X9Parameters2 param2;
                StringBuilder sb;
                result = Start(out param, out param2, out sb);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                // Same settings and conversions as ConvertFrom937. Only the native call differs.
                param.bConvertImages = convertImages;
                param.bNonABAtoCredit = nonABAtoCredit;
                var conversions = new X9Conversions();
                conversions.convertToChar = srcEncoding;
                conversions.convertToByte = srcByteOrder;
                conversions.convertTiffToByte = tifByteOrder;
                LogX9Parameters(fileName, param, param2);
                LogX9Conversions(fileName, conversions);
                result = (X9Result)oNative.ax9Read937Write937MergeCL(fileName, ref param, ref param2, ref conversions);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result MergeBundles(string fileName, X9CharType srcEncoding, X9ByteOrder srcByteOrder, X9ByteOrder tifByteOrder, bool convertImages, bool nonABAtoCredit)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                X9Parameters2 param2;
                StringBuilder sb;
                result = Start(out param, out param2, out sb);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                // Identical setup to MergeCashLetters, with the bundle-level native call.
                param.bConvertImages = convertImages;
                param.bNonABAtoCredit = nonABAtoCredit;
                var conversions = new X9Conversions();
                conversions.convertToChar = srcEncoding;
                conversions.convertToByte = srcByteOrder;
                conversions.convertTiffToByte = tifByteOrder;
                LogX9Parameters(fileName, param, param2);
                LogX9Conversions(fileName, conversions);
                result = (X9Result)oNative.ax9Read937Write937MergeBU(fileName, ref param, ref param2, ref conversions);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result LimitBundles(string fileName, X9CharType srcEncoding, X9ByteOrder srcByteOrder, X9ByteOrder tifByteOrder, bool convertImages, bool nonABAtoCredit)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                StringBuilder sb;
                // Only the first block is built here. MaxBundleItems reaches the engine through
                // nMaxBundleItems, which Start set.
                result = Start(out param, out sb);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                param.bConvertImages = convertImages;
                param.bNonABAtoCredit = nonABAtoCredit;
                var conversions = new X9Conversions();
                conversions.convertToChar = srcEncoding;
                conversions.convertToByte = srcByteOrder;
                conversions.convertTiffToByte = tifByteOrder;
                LogX9Parameters(fileName, param);
                LogX9Conversions(fileName, conversions);
                result = (X9Result)oNative.ax9Read937Write937LimitBU(fileName, ref param, ref conversions);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        /// <summary>
        /// Both MergeFiles overloads make the same native call. In the longer one, srcEncoding and
        /// srcByteOrder are accepted but never passed on.
        /// </summary>
        public X9Result MergeFiles(string fileName, X9CharType srcEncoding, X9ByteOrder srcByteOrder, bool convertImages, bool nonABAtoCredit)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                StringBuilder sb;
                // The buffer overload is used, but szData is not read after the call.
                result = Start(out param, out sb);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                param.bConvertImages = convertImages;
                param.bNonABAtoCredit = nonABAtoCredit;
                LogX9Parameters(fileName, param);
                result = (X9Result)oNative.ax9MergeFiles(fileName, ref param);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result MergeFiles(string fileName, bool convertImages, bool nonABAtoCredit)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                StringBuilder sb;
                result = Start(out param, out sb);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                param.bConvertImages = convertImages;
                param.bNonABAtoCredit = nonABAtoCredit;
                LogX9Parameters(fileName, param);
                result = (X9Result)oNative.ax9MergeFiles(fileName, ref param);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        /// <summary>
        /// Like ConvertFrom937, but it also passes inputData in szData and returns the engine's
        /// text and length afterwards.
        /// </summary>
        public X9Result ConvertFrom937Ex(string fileName, X9CharType srcEncoding, X9ByteOrder srcByteOrder, X9ByteOrder tifByteOrder, bool convertImages, bool nonABAtoCredit, string inputData, out string outputData, out int outputDataLength)
        {
            X9Result result = X9Result.Success;
            outputData = "";
            outputDataLength = 0;
            try
            {
                X9Parameters param;
                X9Parameters2 param2;
                StringBuilder sb;
                // inputData seeds szData. An empty value leaves the buffer blank, and nDataLength
                // stays at the 3072 capacity.
                result = Start(inputData, out param, out param2, out sb);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                param.bConvertImages = convertImages;
                param.bNonABAtoCredit = nonABAtoCredit;
                var conversions = new X9Conversions();
                conversions.convertToChar = srcEncoding;
                conversions.convertToByte = srcByteOrder;
                conversions.convertTiffToByte = tifByteOrder;
                LogX9Parameters(fileName, param, param2);
                LogX9Conversions(fileName, conversions);
                result = (X9Result)oNative.ax9Read937Write937(fileName, ref param, ref param2, ref conversions);
                // outputData and its length are read whatever the engine returned, so callers
                // should check the result first.
                outputData = param.szData;
                outputDataLength = param.nDataLength;
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        /// <summary>
        /// Arms the dialog and clears any earlier cancellation. The window handle, hst and title
        /// are not used; the form decides its own placement and text.
        /// </summary>
        public X9Result StartProgressDialog(IntPtr hWnd, int hst, string strTitle)
        {
            ProgressStatus = X9ProgressStatus.Go;
            // Without this reset, the callback would see the old cancelled flag on its next tick
            // and set Stop again.
            formProgress.cancelled = false;
            ShowProgressDialog = true;
            return X9Result.Success;
        }

        /// <summary>
        /// Stops further dialog updates. The form itself is hidden by Finish at the end of each
        /// operation.
        /// </summary>
        public X9Result StopProgressDialog()
        {
            ShowProgressDialog = false;
            return X9Result.Success;
        }

        public X9Result SortBofd(string fileName, int fileSetIndex, string auxFileName)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                result = Start(out param);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                param.szAuxFileName = auxFileName;
                param.nFileSet = fileSetIndex;
                LogX9Parameters(fileName, param);
                result = (X9Result)oNative.ax9SortBofd(fileName, ref param);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result SortBofdAccount(string fileName, int fileSetIndex, string auxFileName)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                result = Start(out param);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                param.szAuxFileName = auxFileName;
                param.nFileSet = fileSetIndex;
                LogX9Parameters(fileName, param);
                result = (X9Result)oNative.ax9SortBofdAccount(fileName, ref param);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result GetVersion(out string strVersion, out int major1, out int major2, out int minor1, out int minor2)
        {
            strVersion = "";
            major1 = 0;
            major2 = 0;
            minor1 = 0;
            minor2 = 0;
            X9Result result = X9Result.Success;
            try
            {
                // The string and numbers are passed by ref and filled by the engine. They start
                // empty and zero.
                result = (X9Result)oNative.ax9GetFileVersion(ref strVersion, ref major1, ref major2, ref minor1, ref minor2);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            // No Start or Finish, so LastResult changes only if an exception gets classified.
            return result;
        }

        public X9Result GetCOMVersion(out string strVersion, out int major1, out int major2, out int minor1, out int minor2)
        {
            // Returns exactly what GetVersion returns, the engine's file version.
            return GetVersion(out strVersion, out major1, out major2, out minor1, out minor2);
        }

        public X9Result GetAmpLibVersion(out string strVersion, out int major1, out int major2, out int minor1, out int minor2)
        {
            strVersion = "";
            major1 = 0;
            major2 = 0;
            minor1 = 0;
            minor2 = 0;
            X9Result result = X9Result.Success;
            try
            {
                result = (X9Result)oNative.ax9GetAmplibFileVersionInfo(ref strVersion, ref major1, ref major2, ref minor1, ref minor2);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            return result;
        }

        public X9Result CreateNotCorrectableList(string fileName)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                StringBuilder sb;
                result = Start(out param, out sb);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                LogX9Parameters(fileName, param);
                result = (X9Result)oNative.ax9NotCorrectablePickList(fileName, ref param);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result CreateNotCorrectableListEx(string fileName, X9CorrectType correctType)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                StringBuilder sb;
                result = Start(out param, out sb);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                LogX9Parameters(fileName, param);
                // correctType is passed to the engine as its int value.
                result = (X9Result)oNative.ax9NotCorrectablePickListEx(fileName, ref param, (int)correctType);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result ConvertToSOP(string fileName)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                result = Start(out param);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                LogX9Parameters(fileName, param);
                // Only the first block is passed, with no text buffer.
                result = (X9Result)oNative.ax9Read937WriteSOP(fileName, ref param);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        /// <summary>
        /// Runs the exchange-readiness test with a fixed set of thresholds. The report comes back
        /// through szData and nDataLength.
        /// </summary>
        public X9Result TestDebug(string fileName, out string textResult, out int length)
        {
            textResult = "";
            length = 0;
            X9Result result = X9Result.Success;
            try
            {
                int usageMask = 0x01000000;
                int usageMaskIqa = 0;
                int pickCount = 0;
                int testMask = usageMask;
                int irdMicrMatchOnly = 0;
                X9Parameters param;
                X9Parameters2 param2;
                StringBuilder sb;
                result = Start(out param, out param2, out sb);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                // The thresholds are literals, not properties, so callers cannot change them. Only
                // AnalysisFile comes from the instance.
                var exchange = new X9ExchangeParameters();
                exchange.dblMinWidth = 4.2;
                exchange.dblMinHeight = 2.28;
                exchange.dblMaxWidth = 9.4;
                exchange.dblMaxHeight = 4.52;
                exchange.nFrontCompressedMinSize = 414;
                exchange.nFrontCompressedMaxSize = 130000;
                exchange.nBackCompressedMinSize = 414;
                exchange.nBackCompressedMaxSize = 130000;
                exchange.dblFrontMinDark = 21.0;
                exchange.dblFrontMaxDark = 39.0;
                exchange.dblBackMinDark = 0.0;
                exchange.dblBackMaxDark = 39.0;
                exchange.dblFrontBackDiffMaxWidth = 0.5;
                exchange.dblFrontBackDiffMaxHeight = 0.6;
                exchange.nRouteMinConfidence = 94;
                exchange.nAmountMinConfidence = 0;
                exchange.nAccountMinConfidence = 94;
                exchange.nCheckMinConfidence = 94;
                exchange.eShouldBeByte = X9ByteOrder.Intel;
                exchange.eShouldBeChar = X9CharType.Ebcdic;
                exchange.dblFrontCornerUpperLeft = 1.0;
                exchange.dblFrontCornerLowerLeft = 1.0;
                exchange.dblFrontCornerUpperRight = 1.0;
                exchange.dblFrontCornerLowerRight = 1.0;
                exchange.dblBackCornerUpperLeft = 1.0;
                exchange.dblBackCornerLowerLeft = 1.0;
                exchange.dblBackCornerUpperRight = 1.0;
                exchange.dblBackCornerLowerRight = 1.0;
                exchange.dblFrontSkew = 10.0;
                exchange.dblBackSkew = 10.0;
                exchange.nFrontSpotSizeWidth = 3;
                exchange.nFrontSpotSizeHeight = 3;
                exchange.nFrontSpotsPerInch = 500;
                exchange.nBackSpotSizeWidth = 3;
                exchange.nBackSpotSizeHeight = 3;
                exchange.nBackSpotsPerInch = 500;
                // Reading Length throws when AnalysisFile is null. The catch then reports
                // ExceptionError. Assign an empty string, not null, to disable it.
                if (AnalysisFile.Length > 0)
                    exchange.szAnalysisFileName = AnalysisFile;
                // testMask still holds the first mask here. 0x01000000 & 0x00400000 is 0, so the
                // check below leaves nTestDecompression at 0.
                exchange.nUsageMask = testMask;
                exchange.nUsageMaskIqa = usageMaskIqa;
                exchange.nTestDecompression = 0;
                // Decompression is tested when the mask contains the ax9ExchangeNotDecomp bit.
                if ((testMask & ax9ExchangeNotDecomp) > 0)
                    exchange.nTestDecompression = 1;
                exchange.nPickCount = pickCount;
                irdMicrMatchOnly = 0;
                exchange.nIrdMicrMatchOnly = irdMicrMatchOnly;
                // The mask and decompression flag are reassigned here. These later values are the
                // ones the engine receives, not the ones computed above.
                usageMask = 0x01400000;
                // 0x01400000 contains the 0x00400000 bit, which matches the direct setting of
                // nTestDecompression to 1 on the next line.
                exchange.nUsageMask = usageMask;
                exchange.nTestDecompression = 1;
                exchange.nMinMicrConfidence = 0;
                exchange.nTestAllItems = 0;
                exchange.nTestMicrUpSideDown = 0;
                LogX9Parameters(fileName, param, param2);
                result = (X9Result)oNative.ax9ExchangeReadyEx(fileName, ref param, ref param2, ref exchange);
                // The report text and length are read back as in TestPrintReady, whatever the
                // result.
                textResult = param.szData;
                length = param.nDataLength;
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        /// <summary>
        /// This native call uses its own convention: 1 means success and 0 means failure. Any other
        /// value is passed through as an X9Result. Finish is not called, so LastResult is left
        /// unchanged.
        /// </summary>
        public X9Result SecurityEnableAppsFile(string fileName, int product, string userDefName, ulong p1, ulong p2)
        {
            X9Result result = X9Result.Success;
            try
            {
                // p1 and p2 pass through unchanged as 64-bit values. No Start runs, so the working
                // directory is neither checked nor pushed.
                int rc = oNative.ax9SecurityEnableAppsFile(fileName, product, userDefName, p1, p2);
                if (rc == 1)
                    result = X9Result.Success;
                else if (rc == 0)
                    result = X9Result.Error;
                else
                    result = (X9Result)rc;
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            return result;
        }

        public X9Result ConvertFromMal(string fileName)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                result = Start(out param);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                // Fixed settings: no non-ABA credit, no image conversion and single-image TIFF,
                // whatever the properties hold.
                param.bNonABAtoCredit = false;
                param.bConvertImages = false;
                param.eTiffOutput = X9TiffType.SingleImageTiff;
                LogX9Parameters(fileName, param);
                result = (X9Result)oNative.ax9ReadMalWrite937(fileName, ref param);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result ConvertToMal(string fileName)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                result = Start(out param);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                // Same fixed settings as ConvertFromMal, for the opposite direction.
                param.bNonABAtoCredit = false;
                param.bConvertImages = false;
                param.eTiffOutput = X9TiffType.SingleImageTiff;
                LogX9Parameters(fileName, param);
                result = (X9Result)oNative.ax9Read937WriteMal(fileName, ref param);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        /// <summary>
        /// Item positions are 1-based. Zero or negative values are reported as ItemNotFound,
        /// without calling the engine.
        /// </summary>
        private X9Result ValidateItemInput(string fileName, int cashLetter, int bundle, int item)
        {
            X9Result result = X9Result.Success;
            try
            {
                if (cashLetter <= 0 || bundle <= 0 || item <= 0)
                {
                    LogToFileAsError(fileName, "CashLetter, bundle and item must be greater than 0");
                    return X9Result.ItemNotFound;
                }
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            return result;
        }

        /// <summary>
        /// A return code longer than one character and an empty one get different codes, so the
        /// message says which rule failed. A null code throws and is reported as ExceptionError.
        /// </summary>
        private X9Result ValidateReturnReason(string fileName, string returnCode)
        {
            X9Result result = X9Result.Success;
            try
            {
                // Example: "AB" has length 2 and gives ReturnReasonTooLong. An empty string has
                // length 0 and gives ReturnReasonInvalid.
                if (returnCode.Length > 1)
                {
                    LogToFileAsError(fileName, "Return reason, {0}, is invalid. Length, {1}, is larger than {2}.", returnCode, returnCode.Length, 1);
                    return X9Result.ReturnReasonTooLong;
                }
                if (returnCode.Length != 1)
                {
                    LogToFileAsError(fileName, "Return reason {0} is invalid. Must be {1} char", returnCode, 1);
                    return X9Result.ReturnReasonInvalid;
                }
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            return result;
        }

        private X9Result ValidateInputData(string data, int expectedLen, string filename)
        {
            X9Result result = X9Result.Success;
            try
            {
                if (data.Length > expectedLen)
                {
                    LogToFileAsError(null, "Length of input data is larger than {0}. Length:{1} Data:{2}", expectedLen, data.Length, data);
                    return X9Result.InputDataTooLong;
                }
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            return result;
        }

        /// <summary>
        /// Returns every item matching the pick criteria with a one-character code. As with
        /// WriteReturnItem, the code travels in szData.
        /// </summary>
        public X9Result WriteReturnAll(string fileName, string auxFileName, string creatorRouting, string creatorDate, string sequence, string returnCode, int occurrence)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                StringBuilder sb;
                result = Start(returnCode, out param, out sb);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                result = ValidateReturnReason(fileName, returnCode);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                // Only the single character checked above counts, so the engine is told the data
                // is one character long.
                param.nDataLength = 1;
                param.szAuxFileName = auxFileName;
                param.szCreatorRouting = creatorRouting;
                param.szCreatorDate = creatorDate;
                param.arSequence = axConvert.StrToByteArray(sequence, Global.MaxSequence);
                param.nOccurrence = occurrence;
                var conversions = new X9Conversions();
                LogX9Parameters(fileName, param);
                LogX9Conversions(fileName, conversions);
                result = (X9Result)oNative.ax9Return(fileName, ref param, ref conversions);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        /// <summary>
        /// Stored for later Endorse937 and BadCharCorrection calls. Nothing is sent to the engine
        /// until then.
        /// </summary>
        public X9Result SetEndorseDimensions(double dblEndorseTextBoxWidth, double dblEndorseTextBoxHeight, double dblEndorseRightOffset, double dblEndorseBottomOffset)
        {
            X9Result result = X9Result.Success;
            try
            {
                EndorseTextBoxWidth = dblEndorseTextBoxWidth;
                EndorseTextBoxHeight = dblEndorseTextBoxHeight;
                EndorseRightOffset = dblEndorseRightOffset;
                EndorseBottomOffset = dblEndorseBottomOffset;
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            return result;
        }

        public X9Result SetEndorseOptions(X9EndorseType endorseType, string endorseFont, string endorseDrawingOptions)
        {
            X9Result result = X9Result.Success;
            try
            {
                EndorseType = endorseType;
                EndorseFont = endorseFont;
                EndorseOptions = endorseDrawingOptions;
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            return result;
        }

        public X9Result Endorse937(string fileName, string bankRouting, string bankName, string depositorAccountNumber, string depositorName)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                X9Parameters2 param2;
                StringBuilder sb;
                result = Start(out param, out param2, out sb);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                var conversions = new X9Conversions();
                // Bank and depositor text come from the arguments. Box size, offsets, font,
                // options and type come from the last SetEndorse calls, or from their zero and
                // null defaults.
                var endorse = new X9EndorseParameters();
                endorse.szBankRouting = bankRouting;
                endorse.szBankName = bankName;
                endorse.szDepositorAccountNumber = depositorAccountNumber;
                endorse.szDepositorName = depositorName;
                endorse.dBottomOffset = EndorseBottomOffset;
                endorse.dRightOffset = EndorseRightOffset;
                endorse.dTextBoxHeight = EndorseTextBoxHeight;
                endorse.dTextBoxWidth = EndorseTextBoxWidth;
                endorse.szFont = EndorseFont;
                endorse.szOptions = EndorseOptions;
                endorse.eEndorseType = EndorseType;
                LogX9Parameters(fileName, param, param2);
                LogX9Conversions(fileName, conversions);
                // The endorsement block goes to the engine together with both parameter blocks and
                // default conversions.
                result = (X9Result)oNative.ax9Read937Endorse(fileName, ref param, ref param2, ref endorse, ref conversions);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        /// <summary>
        /// nFileSet is forced to 0 regardless of earlier settings. SourcePickFile is copied only
        /// when it is non-empty. Without the amount, duplicates match on the remaining fields.
        /// </summary>
        public X9Result SortDetectDups(string fileName, bool disableAmount, int startItem, out int duplicateCount)
        {
            duplicateCount = 0;
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                result = Start(out param);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                param.nFileSet = 0;
                var extra = new X9ParametersExtra();
                // When SourcePickFile is empty, the field keeps the value of a freshly created
                // extra block.
                CopyIfExists(SourcePickFile, ref extra.szPickFileTwo);
                // Both branches log the same way and pass the same arguments. They differ only in
                // the native call.
                if (disableAmount)
                {
                    LogX9Parameters(fileName, param);
                    LogX9ParametersExtra(fileName, extra);
                    // duplicateCount is filled by the engine through ref. startItem is passed
                    // unchanged.
                    result = (X9Result)oNative.ax9SortDupsWithoutAmount(fileName, ref param, ref duplicateCount, startItem, ref extra);
                }
                else
                {
                    LogX9Parameters(fileName, param);
                    LogX9ParametersExtra(fileName, extra);
                    result = (X9Result)oNative.ax9SortDups(fileName, ref param, ref duplicateCount, startItem, ref extra);
                }
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result SortMicrFields(string fileName, X9SortOrder routeSortOrder, X9SortOrder accountSortOrder, X9SortOrder checkSortOrder, X9SortOrder amountSortOrder, X9SortOrder specialSortOrder, string putData)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                StringBuilder sb;
                // Without putData no data buffer is allocated. With it, the text is passed to the
                // engine in szData.
                if (string.IsNullOrEmpty(putData))
                    result = Start(out param);
                else
                    result = Start(putData, out param, out sb);
                // With putData, nDataLength stays at the 3072 capacity set by Start, not putData's
                // length as in SetField.
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                // Each sort order is passed as its int value in a separate block beside the
                // parameters.
                var sortOrder = new X9MicrSortOrder();
                sortOrder.nSortOrderRoute = (int)routeSortOrder;
                sortOrder.nSortOrderAccount = (int)accountSortOrder;
                sortOrder.nSortOrderCheck = (int)checkSortOrder;
                sortOrder.nSortOrderAmount = (int)amountSortOrder;
                sortOrder.nSortOrderSpecial = (int)specialSortOrder;
                LogX9Parameters(fileName, param);
                result = (X9Result)oNative.ax9SortMicr(fileName, ref param, ref sortOrder);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result GetHeaderInFile(string fileName, out string immedDestRouting, out string immedOrigRouting, out string immedDestName, out string immedOrigName, out string fileCreationDate, out string fileCreationTime, out string fileIDModifier)
        {
            immedDestRouting = "";
            immedOrigRouting = "";
            immedDestName = "";
            immedOrigName = "";
            fileCreationDate = "";
            fileCreationTime = "";
            fileIDModifier = "";
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                result = Start(out param);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                // The engine fills headerResult, but its value is not returned to the caller.
                string headerResult = "";
                LogX9Parameters(fileName, param);
                // Every header value is filled through ref. Each starts empty, so a failed call
                // returns empty strings.
                result = (X9Result)oNative.ax9HeaderInFile(ref param, fileName, ref headerResult, ref immedDestRouting, ref immedOrigRouting, ref immedDestName, ref immedOrigName, ref fileCreationDate, ref fileCreationTime, ref fileIDModifier);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result GetItemsInFile(string fileName, out int items, out int cashLetters, out int records, out long amount)
        {
            items = 0;
            cashLetters = 0;
            records = 0;
            amount = 0L;
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                result = Start(out param);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                LogX9Parameters(fileName, param);
                // amount is a long, so totals above the int range still fit. The counts and amount
                // start at zero.
                result = (X9Result)oNative.ax9ItemsInFile(ref param, fileName, ref items, ref cashLetters, ref records, ref amount);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result GroupAccount(string fileName, int fileSetIndex, string auxFileName)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                result = Start(out param);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                param.szAuxFileName = auxFileName;
                param.nFileSet = fileSetIndex;
                LogX9Parameters(fileName, param);
                result = (X9Result)oNative.ax9GroupAccount(fileName, ref param);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result SortPayor(string fileName, int fileSetIndex, string auxFileName)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                StringBuilder sb;
                // Uses the buffer overload, unlike SortBofd and GroupAccount, which take the same
                // arguments without one.
                result = Start(out param, out sb);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                param.szAuxFileName = auxFileName;
                param.nFileSet = fileSetIndex;
                LogX9Parameters(fileName, param);
                result = (X9Result)oNative.ax9SortPayor(fileName, ref param);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        /// <summary>
        /// Same behaviour as StartProgressDialog. The extra arguments are ignored.
        /// </summary>
        public X9Result StartProgressDialogEx(IntPtr hWnd, int hst, string strTitle)
        {
            ProgressStatus = X9ProgressStatus.Go;
            formProgress.cancelled = false;
            ShowProgressDialog = true;
            return X9Result.Success;
        }

        public X9Result StopProgressDialogEx()
        {
            ShowProgressDialog = false;
            return X9Result.Success;
        }

        /// <summary>
        /// Only re-enables the dialog. The displayed counts come from the engine's callback, not
        /// from these arguments.
        /// </summary>
        public X9Result UpdateProgressDialog(IntPtr hWnd, int hst, int nTotalItems, int nCurrentItem, int nTotalStages, int nCurrentStage, string strStageDescription)
        {
            ShowProgressDialog = true;
            return X9Result.Success;
        }

        public X9Result EnableTrace(string traceFile, bool traceEnableFlag)
        {
            X9Result result = X9Result.Success;
            try
            {
                // The flag is stored before the native call, so it reflects the request even when
                // the call fails.
                ActiveTraceFlag = traceEnableFlag;
                // traceFile is passed as given. From Start it is the full LogFile path, while
                // LogToFile uses only the file name.
                result = (X9Result)oNative.x9TraceEnable(traceEnableFlag, traceFile);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            // Finish runs here too, so tracing can overwrite LastResult and LastMessage. Start
            // calls this at the end, and its result then replaces the earlier success state.
            Finish(null, ref result);
            return result;
        }

        public X9Result OutputTraceMessage(string traceMessage)
        {
            // So it traces only when EnableVerboseLogging is on, and it also runs Finish.
            return LogMessage(traceMessage);
        }

        public X9Result ParseAccount(string formatData, string inAuxOnUs, string inOnUs, out string outAuxOnUs, out string outOnUs, out string outAccount, out string outNotAccount, out int accountType)
        {
            // The on-us strings start as the inputs and are passed by ref, so the engine receives
            // them and may rewrite them.
            outAuxOnUs = inAuxOnUs;
            outOnUs = inOnUs;
            outAccount = "";
            outNotAccount = "";
            accountType = 0;
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                StringBuilder sb;
                // formatData seeds szData. When Start reports WorkingDirectoryNotSet, the block
                // keeps its fresh values apart from this buffer.
                result = Start(formatData, out param, out sb);
                // Account parsing needs no file, so a missing working directory is ignored here.
                if (result == X9Result.WorkingDirectoryNotSet)
                    result = X9Result.Success;
                if (result != X9Result.Success)
                {
                    Finish(null, ref result);
                    return result;
                }
                // A fixed position of 1/1/1 is supplied, so the engine has a valid item address.
                param.nCashLetter = 1;
                param.nBundle = 1;
                param.nItem = 1;
                // An empty name keeps the parameter dump in the shared log only.
                LogX9Parameters("", param);
                // Logged with a null file name, so the input and output lines go only to the
                // shared log.
                LogToFile(null, "Input: {0} {1} {2} {3}", outAuxOnUs, outOnUs, outAccount, outNotAccount);
                result = (X9Result)oNative.ax9AccountParse(ref param, ref outOnUs, ref outAuxOnUs, ref outAccount, ref outNotAccount, ref accountType);
                LogToFile(null, "Output: {0} {1} {2} {3}", outAuxOnUs, outOnUs, outAccount, outNotAccount);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(null, ref result);
            return result;
        }

        /// <summary>
        /// Detects the file's encoding and byte orders. On success the detected source version is
        /// also stored in VersionSourceRecord61, which changes later operations.
        /// </summary>
        public X9Result GetFileType(string fileName, out X9CharType encoding, out X9ByteOrder byteOrder, out X9ByteOrder tifByteOrder)
        {
            // These Unknown values are what callers receive on any failure.
            encoding = X9CharType.Unknown;
            byteOrder = X9ByteOrder.Unknown;
            tifByteOrder = X9ByteOrder.Unknown;
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                result = Start(out param);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                // Default conversions go in, and the engine writes the detected values back
                // through ref.
                var conversions = new X9Conversions();
                LogX9Parameters(fileName, param);
                LogX9Conversions(fileName, conversions);
                result = (X9Result)oNative.ax9TypeTest(fileName, ref param, ref conversions);
                if (result == X9Result.Success)
                {
                    encoding = conversions.convertToChar;
                    byteOrder = conversions.convertToByte;
                    tifByteOrder = conversions.convertTiffToByte;
                    VersionSourceRecord61 = param.nVersion61Sour;
                }
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result GetLicenseAvailability(LicProductCode productCode, out LicAvailability availability, out string info)
        {
            availability = LicAvailability.Available;
            info = "";
            X9Result result = X9Result.Success;
            try
            {
                // The bare Start resets per-call state and pushes the working directory but checks
                // nothing, so an empty WorkingDirectory does not stop this query.
                result = Start();
                if (result != X9Result.Success)
                {
                    Finish(null, ref result);
                    return result;
                }
                // The product code enum goes to the engine as its int value.
                result = (X9Result)oNative.ax9GetLicenseAvailability((int)productCode, ref availability, ref info);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(null, ref result);
            return result;
        }

        /// <summary>
        /// Messages go to the native trace only when verbose logging is on. Otherwise this returns
        /// Success without tracing.
        /// </summary>
        public X9Result LogMessage(string message)
        {
            X9Result result = X9Result.Success;
            try
            {
                if (EnableVerboseLogging)
                    result = (X9Result)oNative.x9TraceMessage(message);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            // Finish runs although no Start did, so this call's outcome overwrites LastResult and
            // LastMessage, and LastProcessTime measures from the last Start.
            Finish(null, ref result);
            return result;
        }

        public X9Result LogErrorMessage(string message)
        {
            X9Result result = X9Result.Success;
            try
            {
                // Unlike LogMessage, this traces whatever EnableVerboseLogging holds.
                result = (X9Result)oNative.x9TraceError(message);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(null, ref result);
            return result;
        }

        public X9Result MicrParse(string source, string char_translator, out string auxOnus, out string epc, out string route, out string onus, out string amount)
        {
            auxOnus = "";
            epc = "";
            route = "";
            onus = "";
            amount = "";
            X9Result result = X9Result.Success;
            try
            {
                // An empty translator falls back to the default character map shown.
                if (string.IsNullOrEmpty(char_translator))
                    char_translator = "0123456789ABCD *n";
                // The bare Start is used, as in GetLicenseAvailability, so parsing does not need a
                // working directory.
                result = Start();
                if (result != X9Result.Success)
                {
                    Finish(null, ref result);
                    return result;
                }
                // The five outputs start empty and are filled by the engine through ref.
                result = (X9Result)oNative.ax9MicrParse(source, char_translator, ref auxOnus, ref epc, ref route, ref onus, ref amount);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(null, ref result);
            return result;
        }

        public X9Result WriteReturnToForward(string fileName, string auxFileName, string creatorRouting, string creatorDate, string sequence)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                result = Start(out param);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                param.szAuxFileName = auxFileName;
                param.szCreatorRouting = creatorRouting;
                param.szCreatorDate = creatorDate;
                param.arSequence = axConvert.StrToByteArray(sequence, Global.MaxSequence);
                var conversions = new X9Conversions();
                LogX9Parameters(fileName, param);
                LogX9Conversions(fileName, conversions);
                // Same fields as WriteReturn, with the forward-list native call.
                result = (X9Result)oNative.ax9ReturnToForwardList(fileName, ref param, ref conversions);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result WriteReturnToForwardFindList(string fileName, string auxFileName, string creatorRouting, string creatorDate, string sequence, int record, int field, int occurrence)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                result = Start(out param);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                param.szAuxFileName = auxFileName;
                param.szCreatorRouting = creatorRouting;
                param.szCreatorDate = creatorDate;
                param.arSequence = axConvert.StrToByteArray(sequence, Global.MaxSequence);
                param.nRecord = record;
                param.nField = field;
                param.nOccurrence = occurrence;
                var conversions = new X9Conversions();
                LogX9Parameters(fileName, param);
                LogX9Conversions(fileName, conversions);
                // Same fields as WriteReturnFindList, with the forward-find native call.
                result = (X9Result)oNative.ax9ReturnToForwardFindList(fileName, ref param, ref conversions);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result WriteReturnToForwardAll(string fileName, string auxFileName, string creatorRouting, string creatorDate, string sequence, string returnCode, int occurrence)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                StringBuilder sb;
                result = Start(returnCode, out param, out sb);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                result = ValidateReturnReason(fileName, returnCode);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                // As in WriteReturnAll, the engine is told that one character of szData counts.
                param.nDataLength = 1;
                param.szAuxFileName = auxFileName;
                param.szCreatorRouting = creatorRouting;
                param.szCreatorDate = creatorDate;
                param.arSequence = axConvert.StrToByteArray(sequence, Global.MaxSequence);
                param.nOccurrence = occurrence;
                var conversions = new X9Conversions();
                LogX9Parameters(fileName, param);
                LogX9Conversions(fileName, conversions);
                result = (X9Result)oNative.ax9ReturnToForward(fileName, ref param, ref conversions);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result WriteReturnToForwardItem(string fileName, string creatorRouting, string creatorDate, string returnCode, int cashLetter, int bundle, int item, string sequence)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                StringBuilder sb;
                result = Start(returnCode, out param, out sb);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                result = ValidateReturnReason(fileName, returnCode);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                result = ValidateItemInput(fileName, cashLetter, bundle, item);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                StringBuilder auxSb;
                // The same empty 304-character writable buffer as in WriteReturnItem.
                axString.InitStr(Global.MaxPath, ref param.szAuxFileName, out auxSb);
                param.nDataLength = 1;
                param.szCreatorRouting = creatorRouting;
                param.szCreatorDate = creatorDate;
                param.nCashLetter = cashLetter;
                param.nBundle = bundle;
                param.nItem = item;
                param.arSequence = axConvert.StrToByteArray(sequence, Global.MaxSequence);
                var conversions = new X9Conversions();
                LogX9Parameters(fileName, param);
                LogX9Conversions(fileName, conversions);
                result = (X9Result)oNative.ax9ReturnToForwardItem(fileName, ref param, ref conversions);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        /// <summary>
        /// Unsupported sort keys are replaced with defaults instead of rejected. Records other than
        /// 25 and 31 become 25; fields other than 3, 4, 7 and 8 become 8.
        /// </summary>
        public X9Result SortItems(string fileName, int record, int field)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                result = Start(out param);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                // When no destination was set, the output defaults to the input's name inside
                // WorkingDirectory.
                SetFileDefaults(ref param, fileName, false, "");
                param.nRecord = record;
                if (param.nRecord != 25 && param.nRecord != 31)
                    param.nRecord = 25;
                param.nField = field;
                if (param.nField != 8 && param.nField != 3 && param.nField != 7 && param.nField != 4)
                    param.nField = 8;
                // This sort runs without progress reporting, so neither the dialog nor
                // ProgressCallback is used.
                param.callback = null;
                LogX9Parameters(fileName, param);
                result = (X9Result)oNative.ax9SortItems(fileName, ref param);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        /// <summary>
        /// hToc is a native handle. It must be released with UnLoadTOC, and it is valid for
        /// GetFieldTOC until then.
        /// </summary>
        public X9Result LoadTOC(string fileName, out int tocCount, out UIntPtr hToc)
        {
            X9Result result = X9Result.Success;
            hToc = UIntPtr.Zero;
            tocCount = 0;
            try
            {
                X9Parameters param;
                StringBuilder sb;
                result = Start(out param, out sb);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                LogX9Parameters(fileName, param);
                // tocCount and hToc are filled by the engine and stay zero when Start fails.
                result = (X9Result)oNative.ax9LoadTOC(fileName, ref param, ref tocCount, ref hToc);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        /// <summary>
        /// Start still runs, so a missing working directory fails the release before the handle
        /// reaches the engine.
        /// </summary>
        public X9Result UnLoadTOC(UIntPtr hToc)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                StringBuilder sb;
                result = Start(out param, out sb);
                if (result != X9Result.Success)
                {
                    Finish(null, ref result);
                    return result;
                }
                // Only the handle is passed, with no parameter block.
                result = (X9Result)oNative.ax9UnLoadTOC(hToc);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(null, ref result);
            return result;
        }

        public X9Result GetFieldTOC(int tocCount, UIntPtr pToc, string fileName, int cashLetter, int bundle, int item, int record, int field, int occurrence, out string data)
        {
            X9Result result = X9Result.Success;
            data = "";
            try
            {
                X9Parameters param;
                StringBuilder sb;
                result = Start(out param, out sb);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                param.nCashLetter = cashLetter;
                param.nBundle = bundle;
                param.nItem = item;
                param.nRecord = record;
                param.nField = field;
                param.nOccurrence = occurrence;
                LogX9Parameters(fileName, param);
                // pToc is expected to be a handle from LoadTOC and tocCount its count. Neither is
                // checked here.
                result = (X9Result)oNative.ax9GetFieldTOC(fileName, ref param, tocCount, pToc);
                data = param.szData.ToString();
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        public X9Result BadCharCorrection(string fileName)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                X9Parameters2 param2;
                StringBuilder sb;
                result = Start(out param, out param2, out sb);
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                var conversions = new X9Conversions();
                // The endorsement layout from SetEndorseDimensions and SetEndorseOptions goes in,
                // with no bank or depositor text.
                var endorse = new X9EndorseParameters();
                endorse.dBottomOffset = EndorseBottomOffset;
                endorse.dRightOffset = EndorseRightOffset;
                endorse.dTextBoxHeight = EndorseTextBoxHeight;
                endorse.dTextBoxWidth = EndorseTextBoxWidth;
                endorse.szFont = EndorseFont;
                endorse.szOptions = EndorseOptions;
                endorse.eEndorseType = EndorseType;
                LogX9Parameters(fileName, param, param2);
                LogX9Conversions(fileName, conversions);
                result = (X9Result)oNative.ax9BadCharCorrection(fileName, ref param, ref param2, ref endorse, ref conversions);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        /// <summary>
        /// Each read builds a new Images bound to this instance, so no Images state carries over
        /// between calls.
        /// </summary>
        private Images Images => new Images(this);

        /// <summary>
        /// The result is logged against DestinationFile because there is no single input file.
        /// </summary>
        public X9Result ConvertFromImages(string folder, bool recursive)
        {
            X9Result result = X9Result.Success;
            try
            {
                // No Start runs in this method, so it does not reset the per-call state itself.
                result = Images.ConvertFromImages(folder, recursive);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(DestinationFile, ref result);
            return result;
        }

        public X9Result UsersAvailable(LicProductCode productCode, out bool concurrentEnvironment, out int available)
        {
            X9Result result = X9Result.Success;
            concurrentEnvironment = false;
            available = 0;
            try
            {
                // No Start runs, yet Finish below still overwrites LastResult and LastMessage.
                result = (X9Result)oNative.ax9RoamingUsersAvailable((int)productCode, ref concurrentEnvironment, ref available);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(null, ref result);
            return result;
        }

        public X9Result UsersAvailable(out bool concurrentEnvironment, out int available)
        {
            // Defaults the product to Ax9Lib.
            return UsersAvailable(LicProductCode.Ax9Lib, out concurrentEnvironment, out available);
        }

        public X9Result MicrCorrection(string fileName, string auxFileName)
        {
            X9Result result = X9Result.Success;
            try
            {
                X9Parameters param;
                X9Parameters2 param2;
                StringBuilder sb;
                result = Start(out param, out param2, out sb);
                // Correction needs an auxiliary file. This is checked only after Start has
                // succeeded, so a missing working directory is reported first.
                if (result == X9Result.Success && string.IsNullOrEmpty(auxFileName))
                    result = X9Result.AuxillaryFileNotSet;
                if (result != X9Result.Success)
                {
                    Finish(fileName, ref result);
                    return result;
                }
                // Both versions are reduced to their base format before the engine sees them. A
                // base of 5 is then sent as 6.
                param.nVersion61Dest = oNative.x9BaseFormat(param.nVersion61Dest);
                param.nVersion61Sour = oNative.x9BaseFormat(param.nVersion61Sour);
                if (param.nVersion61Dest == 5)
                    param.nVersion61Dest = 6;
                if (param.nVersion61Sour == 5)
                    param.nVersion61Sour = 6;
                var conversions = new X9Conversions();
                // bCorrectMicr is set only on this call's block. StartParam2 does not set it.
                param2.bCorrectMicr = true;
                param.szAuxFileName = auxFileName;
                LogX9Parameters(fileName, param, param2);
                LogX9Conversions(fileName, conversions);
                result = (X9Result)oNative.ax9Read937Write937(fileName, ref param, ref param2, ref conversions);
            }
            catch (Exception ex)
            {
                HandleException(ex, ref result);
            }
            Finish(fileName, ref result);
            return result;
        }

        /// <summary>
        /// Returns the first frame whose name avoids the helper words, which normally is the public
        /// operation. Any caller whose name contains Start, Finish, Parameter or Log is skipped, so
        /// LogMessage lines name its caller. An empty string means no frame qualified.
        /// </summary>
        internal string GetMethodName()
        {
            string methodName = "";
            // Frame 0 is GetMethodName itself, and the name filter skips it.
            var stackTrace = new StackTrace();
            foreach (StackFrame frame in stackTrace.GetFrames())
            {
                // Example: Balance calls LogX9Parameters, which calls GetMethodName. The first
                // frame is skipped by name and the next by "Log", so the result is Balance.
                string name = frame.GetMethod().Name;
                // Matching is case-sensitive, so a name containing a lowercase "start" or "log" is
                // kept.
                if (!name.Contains("Start") && !name.Contains("Finish") && !name.Contains("Parameter") && !name.Contains("GetMethodName") && !name.Contains("Log"))
                {
                    methodName = name;
                    break;
                }
            }
            return methodName;
        }
    }
}
