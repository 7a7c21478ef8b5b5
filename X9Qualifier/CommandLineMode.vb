''' <summary>
''' Runs the qualifier as a command-line tool. It reads switches and positional words from the
''' process arguments, loads the INI through the settings store, copies those settings into the
''' public cl_ fields, and turns them into thresholds, a test-bit mask and encoding choices on the
''' library object. It then runs the one function named by the first positional word.
''' F_TransferIniSettingsToCLM must run right after the settings load, because every later fallback
''' and flag reads the cl_ fields. With no function word the run sets GUI mode in the shared globals
''' and returns; otherwise it logs a result line and ends the process with Environment.Exit, passing
''' the library's code, 5000, or 4000 plus a delete count from cleanageddata.
''' </summary>
Class CommandLineMode
    ''' <summary>
    ''' Library object that receives every threshold, path and switch and performs the chosen
    ''' function; it is the object the caller passed to the constructor.
    ''' </summary>
    Dim x9qobj As MelsaRia.X9Lib.IX9qLib
    ''' <summary>
    ''' Shared globals: takes log messages, the working directory from -r or -w and the GUI-mode
    ''' flag, and supplies the default-settings value checked before a function runs.
    ''' </summary>
    Dim VBG As X9Qualifier.vbax9globals
    ''' <summary>
    ''' Settings store: loads the INI, holds its values as s_ fields, and receives the alternate INI
    ''' path from -i and, in GUI fallback, a -w working directory.
    ''' </summary>
    Dim FIO As X9Qualifier.VBAX9FileIO

    ''' <summary>
    ''' Test selectors. Each is a distinct power of two, so any set of them can be added into one
    ''' mask that goes to the library as ConvertOptions and to TestExchangeReadyEx.
    ''' </summary>
    Public Const TTP_COMPRESSION As Integer = 1
    Public Const TTP_RESOLUTION As Integer = 2
    Public Const TTP_DIMENSION As Integer = 4
    Public Const TTP_IMAGEMISSING As Integer = 8
    Public Const TTP_X937FORMAT As Integer = 16
    Public Const TTP_DATATYPE As Integer = 32
    Public Const TTP_MISSMATCH As Integer = 64
    Public Const TTP_SUBFILE As Integer = 128
    Public Const TTP_COMPRESSIONG4 As Integer = 256    ' debug bad tiff flag
    Public Const TTP_MULTISTRIP As Integer = 512       ' debug bad tiff flag
    Public Const TTP_RESOLUTION200 As Integer = 1024
    Public Const TTP_FILL As Integer = 2048
    Public Const TTP_ENDIAN As Integer = 4096
    Public Const TTP_BW As Integer = 16384
    Public Const TTP_TAGSMISSING As Integer = 32768
    Public Const TTP_ORIENTATION As Integer = 65536
    Public Const TTP_COMPRESSEDSIZE As Integer = 131072
    Public Const TTP_TIFFOPTIONS As Integer = 262144
    Public Const TTP_NOTTIFF As Integer = 524288
    Public Const TTP_NOTEOFB As Integer = 1048576
    Public Const TTP_PHOTOINTERP As Integer = 2097152
    Public Const TTP_DECOMPRESSION As Integer = 4194304
    Public Const TTP_DECOMPSUCCESS As Integer = 8388608
    Public Const TTP_MICRMISMATCH As Integer = 16777216
    Public Const TTP_PRINTREADYTEST As Integer = 33554432
    Public Const TTP_EXCHANGENOTBALANCED As Integer = 67108864
    Public Const TTP_DARKNESS As Integer = &H8000000
    Public Const TTP_FILETYPE As Integer = &H10000000
    Public Const TTP_PRIVATETAGS As Integer = &H20000000

    ''' <summary>
    ''' Image-quality selectors kept in a separate mask, encodeflag. &amp;H100, &amp;H200 and
    ''' &amp;H400 equal TTP_COMPRESSIONG4, TTP_MULTISTRIP and TTP_RESOLUTION200, so adding them to
    ''' the main mask would switch those tests on instead.
    ''' </summary>
    Public Const TTP_IQAIMAGESKEW As Integer = &H100
    Public Const TTP_IQASPOTNOISE As Integer = &H200
    Public Const TTP_IQATURNEDCORNERS As Integer = &H400

    ''' <summary>
    ''' Path and file-name settings copied from the INI by F_TransferIniSettingsToCLM; command-line
    ''' arguments can replace the file name, working directory, results directory and destination
    ''' for one run.
    ''' </summary>
    Public cl_T_SourceDir As String
    Public cl_T_ResultsDir As String
    Public cl_T_FileName As String
    Public cl_T_AuxFileName As String
    Public cl_T_DestinationFileName As String
    Public cl_T_DestinationConvertToUCD As String
    Public cl_T_SourceConvertToUCD As String
    Public cl_T_ReportFileName As String
    Public cl_T_PickFileName As String
    Public cl_T_AnalysisFileName As String

    ''' <summary>
    ''' Encoding and byte-order choices stored as text and compared against fixed words such as
    ''' EBCDIC, ASCII, Intel and Motorola when the run starts.
    ''' </summary>
    Public cl_C_ByteOrder As String
    Public cl_C_OpTypeByteOrder As String
    Public cl_C_TIFFByteOrder As String
    Public cl_B_ConvertImages As Boolean
    Public cl_T_CashLetter As String
    Public cl_T_Bundle As String
    Public cl_T_Item As String
    Public cl_T_Field As String
    Public cl_T_Occurrence As String

    ''' <summary>
    ''' SetInputData is handed to the library unchanged as an argument of CorrectFile.
    ''' </summary>
    Public cl_T_SetInputData As String
    Public cl_T_ReturnCodeData As String
    Public cl_T_DestinationRouting As String
    Public cl_T_CreatorRouting As String
    Public cl_T_CreatorDate As String
    Public cl_T_FileSetIndex As String
    Public cl_T_Sequence As String
    Public cl_T_nUp As String

    ''' <summary>
    ''' Federal format is stored as text; only the exact text False turns it off at the library.
    ''' </summary>
    Public cl_C_FederalFormat As String
    Public cl_C_Encoding As String
    Public cl_C_OpTypeEncoding As String

    ''' <summary>
    ''' Record 61 and 68 versions are text parsed as integers when the run starts; text that is not
    ''' a number falls back to version 1.
    ''' </summary>
    Public cl_T_Record As String
    Public cl_T_SourceRec61Version As String
    Public cl_T_DestRec61Version As String
    Public cl_T_SourceRec68Version As String
    Public cl_T_DestRec68Version As String
    Public cl_T_AccountNumber As String
    Public cl_T_CashLetterID As String
    Public cl_B_ConvertNonABAtoCredit As Boolean

    ''' <summary>
    ''' Cores, repair and bundle settings are text, parsed with fallbacks when the run starts; the
    ''' Boolean switches are set from Yes/No INI text.
    ''' </summary>
    Public cl_T_Cores As String
    Public cl_B_RepairImages As Boolean
    Public cl_B_TIFFCorrectRepairImages As Boolean
    Public cl_B_TIFFCorrectSingleFile As Boolean
    Public cl_T_RepairMaxImageSize As String
    Public cl_T_RepairThreshold As String
    Public cl_T_BundleLimit As String

    ''' <summary>
    ''' Quality thresholds kept as text. Each is parsed into a local with its own fallback, then
    ''' passed to the library through grouped Set calls before any function runs.
    ''' </summary>
    Public cl_T_DimMinWidth As String
    Public cl_T_DimMaxWidth As String
    Public cl_T_DimMinHeight As String
    Public cl_T_DimMaxHeight As String
    Public cl_T_PCDimMinWidth As String
    Public cl_T_PCDimMaxWidth As String
    Public cl_T_PCDimMinHeight As String
    Public cl_T_PCDimMaxHeight As String
    Public cl_T_DimMaxHeightDelta As String
    Public cl_T_DimMaxWidthDelta As String
    Public cl_T_CompMinFrontSize As String
    Public cl_T_CompMaxFrontSize As String
    Public cl_T_CompMinBackSize As String
    Public cl_T_CompMaxBackSize As String
    Public cl_T_DarkMinFront As String
    Public cl_T_DarkMaxFront As String
    Public cl_T_DarkMinBack As String
    Public cl_T_DarkMaxBack As String
    Public cl_T_ConfMinAuxOnUs As String
    Public cl_T_ConfMinRoute As String
    Public cl_T_ConfMinOnUs As String
    Public cl_T_ConfMinAmount As String
    Public cl_T_MinMicrConfidence As String
    Public cl_T_MinRCCThreshold As String
    Public cl_T_nDepositSlipAsPCSize As String
    ''' <summary>
    ''' These start as empty text, which would fail to parse and give the fallback, but
    ''' F_TransferIniSettingsToCLM overwrites them from the INI before they are read.
    ''' </summary>
    Public cl_T_FrontSkew As String = ""
    Public cl_T_BackSkew As String = ""
    Public cl_T_FTCUpperLeft As String = ""
    Public cl_T_FTCLowerLeft As String = ""
    Public cl_T_FTCUpperRight As String = ""
    Public cl_T_FTCLowerRight As String = ""
    Public cl_T_BTCUpperLeft As String = ""
    Public cl_T_BTCLowerLeft As String = ""
    Public cl_T_BTCUpperRight As String = ""
    Public cl_T_BTCLowerRight As String = ""
    Public cl_T_FrontSpotWidth As String = ""
    Public cl_T_FrontSpotHeight As String = ""
    Public cl_T_FrontSpotDensity As String = ""
    Public cl_T_BackSpotWidth As String = ""
    Public cl_T_BackSpotHeight As String = ""
    Public cl_T_BackSpotDensity As String = ""
    ''' <summary>
    ''' Feature switches, False until the INI transfer sets them from Yes/No text.
    ''' </summary>
    Public cl_B_DepositSlipAsPCSize As Boolean = False
    Public cl_B_TestAllItems As Boolean = False
    Public cl_B_TestMicrUpsideDown As Boolean = False

    ''' <summary>
    ''' Most of these add their TTP_ bit to the test mask when true; the IRD MICR switch sets a
    ''' library property instead, and the spot-noise, skew and corner switches go to the separate
    ''' image-quality mask.
    ''' </summary>
    Public cl_B_OpValidEOFB As Boolean
    Public cl_B_OpCompG4 As Boolean
    Public cl_B_OpCompSize As Boolean
    Public cl_B_OpDimensions As Boolean
    Public cl_B_OpDecompression As Boolean
    Public cl_B_OpDarkness As Boolean
    Public cl_B_OpSpotNoise As Boolean
    Public cl_B_OpImageSkew As Boolean
    Public cl_B_OpCorners As Boolean
    Public cl_B_OpMICRMismatch As Boolean
    Public cl_B_OpIRDMicrMismatch As Boolean
    Public cl_B_OpResolution As Boolean
    Public cl_B_OpBW As Boolean
    Public cl_B_OpMissingImage As Boolean
    Public cl_B_OpNotTIFF As Boolean
    Public cl_B_OpWrongDataType As Boolean
    Public cl_B_OpDataMismatch As Boolean
    Public cl_B_OpOrientation As Boolean
    Public cl_B_OpMultipleStrips As Boolean
    Public cl_B_OpX937Format As Boolean
    Public cl_B_OpRes200dpi As Boolean
    Public cl_B_OpFillOrder As Boolean
    Public cl_B_OpPhotoInterp As Boolean
    Public cl_B_OpEndianDir As Boolean
    Public cl_B_OpMissingTags As Boolean
    Public cl_B_OPTIFFOptions As Boolean
    Public cl_B_OpSubFile As Boolean
    Public cl_B_OpPrivateTags As Boolean
    Public cl_B_OpPrintReady As Boolean
    Public cl_B_OpBalance As Boolean
    Public cl_B_OpType As Boolean
    Public cl_B_OpBadChars As Boolean

    ''' <summary>
    ''' Corrector and analyzer settings copied from the INI; the command-line TIFF functions take
    ''' their source and destination from the arguments instead.
    ''' </summary>
    Public cl_T_TIFFCorrectorSource As String = ""
    Public cl_T_TIFFCorrectorDest As String = ""
    Public cl_C_AnalyzerICLFormat As String = ""
    Public cl_CB_OpenAnalysis As Boolean

    ''' <summary>
    ''' Only keeps the three shared objects; nothing is read or parsed until F_RunCommandLineMode
    ''' runs.
    ''' </summary>
    Public Sub New(ByRef x9qObject As MelsaRia.X9Lib.IX9Lib, ByRef ax9globals As vbax9globals, ByRef vbax9fileIO As VBAX9FileIO)
        Me.x9qobj = x9qObject
        Me.VBG = ax9globals
        Me.FIO = vbax9fileIO
    End Sub

    ''' <summary>
    ''' Parses arguments, applies settings, runs one library function and ends the process. It
    ''' returns normally only when no function word was given, after setting GUI mode.
    ''' </summary>
    Public Sub F_RunCommandLineMode()

        Dim pdfargcount As Integer
        Dim icommandcount As Integer
        Dim accessfunction As String
        Dim maxarg As Integer

        Dim resultscd As String = ""
        Dim InputWorkingDirectory As String = ""
        Dim InputFilePath As String = ""
        Dim InputAuxFilePath As String
        Dim InputDestinationFilePath As String = ""

        Dim secondaryfunction As Integer
        Dim secondaryreport As String = ""
        Dim secondarycount As Integer

        Dim secondaryreportlength As Integer

        Dim outputfile As String
        Dim logfilepath As String
        Dim inputAnalysisFilePath As String = ""
        Dim inputpickfilepath As String = ""
        Dim inputreportpath As String = ""

        Dim testflags As Integer
        Dim encodeflag As Integer

        Dim nUp As Integer

        Dim filenametest As Boolean
        Dim encode As Integer
        Dim bytesex As Integer
        Dim opTypeEncode As Integer
        Dim opTypeBytesex As Integer
        Dim federalformat As Integer
        Dim intconvertimgs As Integer

        Dim tiffbytesex As Boolean

        Dim arg As String

        Dim filestubpathandname As String
        Dim datestamp As String = ""
        Dim timestamp As String = ""

        Dim defDimMinWidth As Double
        Dim defDimMaxWidth As Double
        Dim defDimMinHeight As Double
        Dim defDimMaxHeight As Double
        Dim defPCDimMinWidth As Double
        Dim defPCDimMaxWidth As Double
        Dim defPCDimMinHeight As Double
        Dim defPCDimMaxHeight As Double
        Dim defDimMaxHeightDelta As Double
        Dim defDimMaxWidthDelta As Double
        Dim defCompMinFrontSize As Integer
        Dim defCompMaxFrontSize As Integer
        Dim defCompMinBackSize As Integer
        Dim defCompMaxBackSize As Integer
        Dim defDarkMinFront As Double
        Dim defDarkMaxFront As Double
        Dim defDarkMinBack As Double
        Dim defDarkMaxBack As Double
        Dim defConfMinAuxOnUs As Double
        Dim defConfMinRoute As Double
        Dim defConfMinOnUs As Double
        Dim defConfMinAmount As Double

        Dim defMinMicrConfidence As Double
        Dim defMinRCCThreshold As Double

        Dim deffSkew As Double
        Dim defbSkew As Double
        Dim ulcornerCAngle As Double
        Dim llcornerCAngle As Double
        Dim urcornerCAngle As Double
        Dim lrcornerCAngle As Double
        Dim ulcornerCBAngle As Double
        Dim llcornerCBAngle As Double
        Dim urcornerCBAngle As Double
        Dim lrcornerCBAngle As Double
        Dim intFrontSpotWidth As Integer
        Dim intFrontSpotHeight As Integer
        Dim intFrontSpotDensity As Integer
        Dim intBackSpotWidth As Integer
        Dim intBackSpotHeight As Integer
        Dim intBackSpotDensity As Integer

        Dim convoption As Integer
        Dim repaircount As Integer

        Dim versionmajor As Integer
        Dim versionminor As Integer
        Dim versionsub As Integer
        Dim versionbuild As Integer

        Dim sourcelogfilepath As String
        Dim TIFFCorrectDest As String
        Dim actionsource As String
        Dim actiondest As String
        Dim actionsourcepath As String
        Dim dimCheckDisabled As Boolean
        Dim convresultsdir As Boolean
        Dim convworkingdir As Boolean
        Dim deletecountr As Integer
        Dim deletecountrf As Integer

        ' Index 0 holds the program path, so both loops over the arguments start at 1.
        Dim arglist1 As Array = System.Environment.GetCommandLineArgs()


        accessfunction = ""
        actionsource = ""
        outputfile = arglist1.GetValue(1)
        InputAuxFilePath = ""
        repaircount = 0
        nUp = 0
        convresultsdir = False
        convworkingdir = False
        dimCheckDisabled = False
        Dim value As Boolean = False

        ' maxarg is the last valid index; a switch reads its value from the next index only when
        ' that index is within range.
        maxarg = arglist1.GetLength(0) - 1
        For pdfargcount = 1 To maxarg

            arg = arglist1.GetValue(pdfargcount)
            ' A word starting with - is a switch chosen by its second character: -i, -w and -r
            ' take the next word as their value, while -d takes none.
            If arg.Chars(0) = "-" Then

                ' -i points both the settings store and the globals at an alternate INI before the
                ' settings load below.
                If arg.Chars(1) = "i" AndAlso pdfargcount + 1 <= maxarg Then
                    Me.FIO.s_AlternateINI = CStr(arglist1.GetValue(pdfargcount + 1))
                    Me.VBG.g_AlternateINI = Me.FIO.s_AlternateINI
                    value = True
                End If
                ' -w replaces the INI working directory for this run and marks that it came from
                ' the command line.
                If arg.Chars(1) = "w" AndAlso pdfargcount + 1 <= maxarg Then
                    InputWorkingDirectory = CStr(arglist1.GetValue(pdfargcount + 1))
                    convworkingdir = True
                End If
                ' -r replaces the INI results directory for this run and marks that it came from
                ' the command line.
                If arg.Chars(1) = "r" AndAlso pdfargcount + 1 <= maxarg Then
                    resultscd = CStr(arglist1.GetValue(pdfargcount + 1))
                    convresultsdir = True
                End If
                ' -d takes no value; its only effect is letting the INI destination fill an
                ' omitted destination.
                If arg.Chars(1) = "d" Then
                    dimCheckDisabled = True
                End If
            ElseIf value = False And convworkingdir = False And convresultsdir = False And dimCheckDisabled = False Then
                If accessfunction = "" Then
                    accessfunction = arg
                Else
                    If InputFilePath = "" Then
                        InputFilePath = arg
                    Else
                        If InputDestinationFilePath = "" Then
                            InputDestinationFilePath = arg
                        End If
                    End If
                End If
            End If
        Next pdfargcount
        ' Settings must load before the transfer below. If loading fails the process stops with
        ' code 5000 before this method logs anything.
        filenametest = Me.FIO.F_LoadSettings()

        If filenametest = False Then
            Call System.Environment.Exit(5000)
        End If
        ' Copies the loaded settings into the cl_ fields, which every fallback, flag and default
        ' path below reads.
        Call Me.F_TransferIniSettingsToCLM()
        ' An input file given on the command line wins over the INI file name.
        If InputFilePath = "" Then
            InputFilePath = Me.cl_T_FileName
        End If
        ' The INI destination is used only when -d was given; without it an omitted destination
        ' stays empty.
        If dimCheckDisabled = True And InputDestinationFilePath = "" Then
            InputDestinationFilePath = Me.cl_T_DestinationFileName
        End If

        ' Both -r and -w write the shared working directory, and the -w block runs second, so when
        ' both switches are given the -w value ends up in the globals.
        If convresultsdir = False Then
            resultscd = Me.cl_T_ResultsDir
        Else
            If resultscd <> "" Then
                Me.VBG.g_ax9workingDir = resultscd
            End If
        End If

        ' Without -w the INI working directory is used. A -w with empty text leaves the globals
        ' unchanged and the local directory empty, which the default below may then fill.
        If convworkingdir = False Then
            InputWorkingDirectory = Me.cl_T_SourceDir
        Else
            If InputWorkingDirectory <> "" Then
                Me.VBG.g_ax9workingDir = InputWorkingDirectory
            End If
        End If
        ' Record versions: text that is not a number falls back to version 1 for each of the four
        ' values.
        Try
            Me.x9qobj.VersionSourceRecord61 = Integer.Parse(Me.cl_T_SourceRec61Version)
        Catch ex As FormatException
            Me.x9qobj.VersionSourceRecord61 = 1
        End Try
        Try
            Me.x9qobj.VersionDestRecord61 = Integer.Parse(Me.cl_T_DestRec61Version)
        Catch ex As FormatException
            Me.x9qobj.VersionDestRecord61 = 1
        End Try
        Try
            Me.x9qobj.VersionSourceRecord68 = CType(Integer.Parse(Me.cl_T_SourceRec68Version), MelsaRia.X9Lib.X9Record68Format)
        Catch ex As FormatException
            Me.x9qobj.VersionSourceRecord68 = CType(1, MelsaRia.X9Lib.X9Record68Format)
        End Try
        Try
            Me.x9qobj.VersionDestRecord68 = CType(Integer.Parse(Me.cl_T_DestRec68Version), MelsaRia.X9Lib.X9Record68Format)
        Catch ex As FormatException
            Me.x9qobj.VersionDestRecord68 = CType(1, MelsaRia.X9Lib.X9Record68Format)
        End Try

        ' Each Try below parses one INI value; text that is not a number, empty text included,
        ' gives the hard-coded fallback beside it. Only FormatException is caught in this group.
        Try
            ' This size is set again further down, with a bare Catch and a fallback of 140000, and
            ' that later value is the one the library keeps.
            Me.x9qobj.MaxImageSize = Convert.ToInt32(Me.cl_T_RepairMaxImageSize)
        Catch ex As FormatException
            Me.x9qobj.MaxImageSize = 130000
        End Try
        Try
            defDimMinWidth = Convert.ToDouble(Me.cl_T_DimMinWidth)
        Catch ex As FormatException
            defDimMinWidth = 4.2
        End Try
        Try
            defDimMaxWidth = Convert.ToDouble(Me.cl_T_DimMaxWidth)
        Catch ex As FormatException
            defDimMaxWidth = 9.4
        End Try
        Try
            defDimMinHeight = Convert.ToDouble(Me.cl_T_DimMinHeight)
        Catch ex As FormatException
            defDimMinHeight = 2.28
        End Try
        Try
            defDimMaxHeight = Convert.ToDouble(Me.cl_T_DimMaxHeight)
        Catch ex As FormatException
            defDimMaxHeight = 4.52
        End Try
        Try
            defPCDimMinWidth = Convert.ToDouble(Me.cl_T_PCDimMinWidth)
        Catch ex As FormatException
            defPCDimMinWidth = 4.2
        End Try
        Try
            defPCDimMaxWidth = Convert.ToDouble(Me.cl_T_PCDimMaxWidth)
        Catch ex As FormatException
            defPCDimMaxWidth = 6.25
        End Try
        Try
            defPCDimMinHeight = Convert.ToDouble(Me.cl_T_PCDimMinHeight)
        Catch ex As FormatException
            defPCDimMinHeight = 2.28
        End Try
        Try
            defPCDimMaxHeight = Convert.ToDouble(Me.cl_T_PCDimMaxHeight)
        Catch ex As FormatException
            defPCDimMaxHeight = 4.52
        End Try
        Try
            defDimMaxHeightDelta = Convert.ToDouble(Me.cl_T_DimMaxHeightDelta)
        Catch ex As FormatException
            defDimMaxHeightDelta = 0.6
        End Try
        Try
            defDimMaxWidthDelta = Convert.ToDouble(Me.cl_T_DimMaxWidthDelta)
        Catch ex As FormatException
            defDimMaxWidthDelta = 0.5
        End Try
        Try
            defCompMinFrontSize = Convert.ToInt32(Me.cl_T_CompMinFrontSize)
        Catch ex As FormatException
            defCompMinFrontSize = 414
        End Try
        Try
            defCompMaxFrontSize = Convert.ToInt32(Me.cl_T_CompMaxFrontSize)
        Catch ex As FormatException
            defCompMaxFrontSize = 140000
        End Try
        Try
            defCompMinBackSize = Convert.ToInt32(Me.cl_T_CompMinBackSize)
        Catch ex As FormatException
            defCompMinBackSize = 414
        End Try
        Try
            defCompMaxBackSize = Convert.ToInt32(Me.cl_T_CompMaxBackSize)
        Catch ex As FormatException
            defCompMaxBackSize = 100000
        End Try
        Try
            ' A nonzero number here turns deposit-slip sizing on at the library, but that property
            ' and intconvertimgs are both reassigned later from the Yes/No flags.
            intconvertimgs = Convert.ToInt32(Me.cl_T_nDepositSlipAsPCSize)
        Catch ex As FormatException
            intconvertimgs = 0
        End Try
        Try
            defDarkMinFront = Convert.ToDouble(Me.cl_T_DarkMinFront)
        Catch ex As FormatException
            defDarkMinFront = 2.1
        End Try
        Try
            defDarkMaxFront = Convert.ToDouble(Me.cl_T_DarkMaxFront)
        Catch ex As FormatException
            defDarkMaxFront = 39
        End Try
        Try
            defDarkMinBack = Convert.ToDouble(Me.cl_T_DarkMinBack)
        Catch ex As FormatException
            defDarkMinBack = 0
        End Try
        Try
            defDarkMaxBack = Convert.ToDouble(Me.cl_T_DarkMaxBack)
        Catch ex As FormatException
            defDarkMaxBack = 39
        End Try
        Try
            defConfMinAuxOnUs = Convert.ToDouble(Me.cl_T_ConfMinAuxOnUs)
        Catch ex As FormatException
            defConfMinAuxOnUs = 94
        End Try
        Try
            defConfMinRoute = Convert.ToDouble(Me.cl_T_ConfMinRoute)
        Catch ex As FormatException
            defConfMinRoute = 94
        End Try
        Try
            defConfMinOnUs = Convert.ToDouble(Me.cl_T_ConfMinOnUs)
        Catch ex As FormatException
            defConfMinOnUs = 94
        End Try
        Try
            defConfMinAmount = Convert.ToDouble(Me.cl_T_ConfMinAmount)
        Catch ex As FormatException
            defConfMinAmount = 0
        End Try
        Try
            defMinMicrConfidence = Convert.ToDouble(Me.cl_T_MinMicrConfidence)
        Catch ex As FormatException
            defMinMicrConfidence = 80
        End Try
        Try
            defMinRCCThreshold = Convert.ToDouble(Me.cl_T_MinRCCThreshold)
        Catch ex As FormatException
            defMinRCCThreshold = 100
        End Try

        ' Parameters for the skew, corner and spot tests; the fallbacks are 10 for each skew, 1.0
        ' for each corner angle, and 3 by 3 spots with density 100 on both sides.
        Try
            deffSkew = Convert.ToDouble(Me.cl_T_FrontSkew)
        Catch ex As FormatException
            deffSkew = 10
        End Try
        Try
            defbSkew = Convert.ToDouble(Me.cl_T_BackSkew)
        Catch ex As FormatException
            defbSkew = 10
        End Try
        Try
            ulcornerCAngle = Convert.ToDouble(Me.cl_T_FTCUpperLeft)
        Catch ex As FormatException
            ulcornerCAngle = 1.0
        End Try
        Try
            llcornerCAngle = Convert.ToDouble(Me.cl_T_FTCLowerLeft)
        Catch ex As FormatException
            llcornerCAngle = 1.0
        End Try
        Try
            urcornerCAngle = Convert.ToDouble(Me.cl_T_FTCUpperRight)
        Catch ex As FormatException
            urcornerCAngle = 1.0
        End Try
        Try
            lrcornerCAngle = Convert.ToDouble(Me.cl_T_FTCLowerRight)
        Catch ex As FormatException
            lrcornerCAngle = 1.0
        End Try
        Try
            ulcornerCBAngle = Convert.ToDouble(Me.cl_T_BTCUpperLeft)
        Catch ex As FormatException
            ulcornerCBAngle = 1.0
        End Try
        Try
            llcornerCBAngle = Convert.ToDouble(Me.cl_T_BTCLowerLeft)
        Catch ex As FormatException
            llcornerCBAngle = 1.0
        End Try
        Try
            urcornerCBAngle = Convert.ToDouble(Me.cl_T_BTCUpperRight)
        Catch ex As FormatException
            urcornerCBAngle = 1.0
        End Try
        Try
            lrcornerCBAngle = Convert.ToDouble(Me.cl_T_BTCLowerRight)
        Catch ex As FormatException
            lrcornerCBAngle = 1.0
        End Try
        Try
            intFrontSpotWidth = Convert.ToInt32(Me.cl_T_FrontSpotWidth)
        Catch ex As FormatException
            intFrontSpotWidth = 3
        End Try
        Try
            intFrontSpotHeight = Convert.ToInt32(Me.cl_T_FrontSpotHeight)
        Catch ex As FormatException
            intFrontSpotHeight = 3
        End Try
        Try
            intFrontSpotDensity = Convert.ToInt32(Me.cl_T_FrontSpotDensity)
        Catch ex As FormatException
            intFrontSpotDensity = 100
        End Try
        Try
            intBackSpotWidth = Convert.ToInt32(Me.cl_T_BackSpotWidth)
        Catch ex As FormatException
            intBackSpotWidth = 3
        End Try
        Try
            intBackSpotHeight = Convert.ToInt32(Me.cl_T_BackSpotHeight)
        Catch ex As FormatException
            intBackSpotHeight = 3
        End Try
        Try
            intBackSpotDensity = Convert.ToInt32(Me.cl_T_BackSpotDensity)
        Catch ex As FormatException
            intBackSpotDensity = 100
        End Try
        ' Thresholds go to the library before any function runs, so every function sees them. The
        ' dimension call takes both minimums before both maximums, which differs from the order of
        ' the fields.
        Me.x9qobj.SetQACompressionSizeParams(defCompMinFrontSize, defCompMaxFrontSize, defCompMinBackSize, defCompMaxBackSize)
        Me.x9qobj.SetQAConfidenceParams(defConfMinAuxOnUs, defConfMinRoute, defConfMinOnUs, defConfMinAmount)
        Me.x9qobj.SetQADarknessParams(defDarkMinFront, defDarkMaxFront, defDarkMinBack, defDarkMaxBack)
        Me.x9qobj.SetQADimensionParams(defDimMinWidth, defDimMinHeight, defDimMaxWidth, defDimMaxHeight, defDimMaxHeightDelta, defDimMaxWidthDelta)
        Me.x9qobj.SetQAPCDimensionParams(defPCDimMinWidth, defPCDimMinHeight, defPCDimMaxWidth, defPCDimMaxHeight)
        ' CInt rounds to the nearest whole number with halves going to the even neighbour, so a
        ' confidence of 80.5 becomes 80.
        Me.x9qobj.MinMicrConfidence = CInt(defMinMicrConfidence)
        Me.x9qobj.DepositSlipAsPCSize = If((intconvertimgs <> 0), True, False)

        ' The first four angles are for the front image and the last four for the back.
        Me.x9qobj.SetQACornerParams(ulcornerCAngle, llcornerCAngle, urcornerCAngle, lrcornerCAngle, ulcornerCBAngle, llcornerCBAngle, urcornerCBAngle, lrcornerCBAngle)
        Me.x9qobj.SetQASkewParams(deffSkew, defbSkew)
        Me.x9qobj.SetQASpotParams(intFrontSpotWidth, intFrontSpotHeight, intFrontSpotDensity, intBackSpotWidth, intBackSpotHeight, intBackSpotDensity)

        ' Defaults apply only when no results directory came from either the command line or the
        ' INI and a source file is given. For input C:\in\a.x937 with no working directory either,
        ' the working directory becomes C:\in\Images and results go to C:\in.
        If resultscd.Length() = 0 AndAlso InputFilePath.Length() > 0 Then
            If InputWorkingDirectory.Length() = 0 Then
                InputWorkingDirectory = IO.Path.GetDirectoryName(InputFilePath) & "\Images"
            End If
            resultscd = IO.Path.GetDirectoryName(InputFilePath)
        End If

        ' Side files are named from the working directory plus the full input file name, extension
        ' kept: C:\in\a.x937 with working directory C:\in\Images gives C:\in\Images\a.x937.lst,
        ' .xml and .ana.
        Me.x9qobj.WorkingDirectory = InputWorkingDirectory
        Me.x9qobj.DestinationFile = InputDestinationFilePath
        arg = IO.Path.GetFileName(InputFilePath)
        inputpickfilepath = InputWorkingDirectory & "\" & arg & ".lst"
        Me.x9qobj.PickFile = inputpickfilepath
        inputreportpath = InputWorkingDirectory & "\" & arg & ".xml"
        Me.x9qobj.ReportFile = inputreportpath

        inputAnalysisFilePath = InputWorkingDirectory & "\" & arg & ".ana"
        Me.x9qobj.AnalysisFile = inputAnalysisFilePath

        ' The auxiliary file is cleared for every function; CorrectMICR passes its own auxiliary
        ' path as an argument instead.
        Me.x9qobj.AuxillaryFile = ""

        ' The log entry starts with the local date and time in the current culture's short and
        ' long formats inside brackets, then every argument, each preceded by a space.
        datestamp = Today.ToShortDateString
        timestamp = TimeOfDay.ToLongTimeString
        filestubpathandname = "[" & datestamp & " " & timestamp & "]  "


        For pdfargcount = 1 To maxarg
            filestubpathandname = filestubpathandname + " " + arglist1.GetValue(pdfargcount)
        Next pdfargcount

        Me.VBG.logMessage(filestubpathandname)
        ' No function word means GUI mode. A non-empty -w directory is saved into both the cl_
        ' field and the settings store, and the method returns without ending the process.
        If accessfunction = "" Then
            filestubpathandname = "No command line function detected - transferring to GUI operation."
            Me.VBG.logMessage(filestubpathandname)
            If convworkingdir = True Then
                If InputWorkingDirectory <> "" Then
                    Me.cl_T_SourceDir = InputWorkingDirectory
                    Me.FIO.s_WorkingDirectory = InputWorkingDirectory
                End If
            End If
            ' The flag in the shared globals is the only signal left for the caller; no exit code
            ' is set on this path.
            Me.VBG.g_GUIMode = 1
            Return
        End If
        ' When the globals report a positive default-settings value, command-line mode stops with
        ' code 5000 and no result line is logged.
        If Me.VBG.g_defaultSettings > 0 Then
            Call System.Environment.Exit(5000)
        End If

        icommandcount = 0
        secondaryfunction = 0
        deletecountr = 0
        deletecountrf = 0

        ' Only the exact text EBCDIC selects character type 1; anything else, empty text included,
        ' selects 2.
        If Me.cl_C_Encoding = "EBCDIC" Then
            encode = CType(1, MelsaRia.X9Lib.X9CharType)
        Else
            encode = CType(2, MelsaRia.X9Lib.X9CharType)
        End If

        ' Only the exact text Intel selects byte order 1; any other text selects 2.
        If Me.cl_C_ByteOrder = "Intel" Then
            bytesex = CType(1, MelsaRia.X9Lib.X9ByteOrder)
        Else
            bytesex = CType(2, MelsaRia.X9Lib.X9ByteOrder)
        End If

        ' The operation-type encoding and byte order have a third outcome: text matching neither
        ' word maps to 0.
        If Me.cl_C_OpTypeEncoding = "EBCDIC" Then
            opTypeEncode = CType(1, MelsaRia.X9Lib.X9CharType)
        ElseIf Me.cl_C_OpTypeEncoding = "ASCII" Then
            opTypeEncode = CType(2, MelsaRia.X9Lib.X9CharType)
        Else
            opTypeEncode = CType(0, MelsaRia.X9Lib.X9CharType)
        End If
        If Me.cl_C_OpTypeByteOrder = "Intel" Then
            opTypeBytesex = CType(1, MelsaRia.X9Lib.X9ByteOrder)
        ElseIf Me.cl_C_OpTypeByteOrder = "Motorola" Then
            opTypeBytesex = CType(2, MelsaRia.X9Lib.X9ByteOrder)
        Else
            opTypeBytesex = CType(0, MelsaRia.X9Lib.X9ByteOrder)
        End If

        ' Both operation-type values go to the library together, byte order first.
        Me.x9qobj.SetQATypeParams(opTypeBytesex, opTypeEncode)
        ' The TIFF byte order is kept as a Boolean and converted only when CorrectFile calls the
        ' library.
        If Me.cl_C_TIFFByteOrder = "Intel" Then
            tiffbytesex = True
        Else
            tiffbytesex = False
        End If

        ' Any text other than exactly False, including empty text or No, turns the federal format
        ' on.
        If Me.cl_C_FederalFormat = "False" Then
            federalformat = 0
        Else
            federalformat = 1
        End If
        Me.x9qobj.FederalFormat = CBool(federalformat)

        ' This replaces the value parsed from the deposit-slip setting; from here intconvertimgs
        ' is the image-conversion switch passed to CorrectFile.
        If Me.cl_B_ConvertImages = True Then
            intconvertimgs = 1
        Else
            intconvertimgs = 0
        End If

        If Me.cl_B_RepairImages = True Then
            Me.x9qobj.RepairImages = True
        Else
            Me.x9qobj.RepairImages = False
        End If

        ' The bare Catch gives 1 for any parse failure, overflow included.
        Try
            nUp = Convert.ToInt32(Me.cl_T_nUp)
        Catch
            nUp = 1
        End Try

        testflags = 0
        secondarycount = 0
        ' The loop counters are reused as scratch values, which works because both argument loops
        ' have finished. Unlike the first parse of this size, any failure here falls back to
        ' 140000.
        Try
            maxarg = Convert.ToInt32(Me.cl_T_RepairMaxImageSize)
        Catch
            maxarg = 140000
        End Try
        Me.x9qobj.MaxImageSize = maxarg
        ' The repair threshold falls back to 6 and the bundle item limit, set just below, to 5.
        Try
            pdfargcount = Convert.ToInt32(Me.cl_T_RepairThreshold)
        Catch
            pdfargcount = 6
        End Try
        Me.x9qobj.RepairThreshold = pdfargcount
        Try
            icommandcount = Convert.ToInt32(Me.cl_T_BundleLimit)
        Catch
            icommandcount = 5
        End Try
        Me.x9qobj.MaxBundleItems = icommandcount

        ' These three library switches follow the Yes/No INI flags; this deposit-slip assignment
        ' replaces the one made from the numeric setting above.
        If Me.cl_B_DepositSlipAsPCSize Then
            Me.x9qobj.DepositSlipAsPCSize = True
        Else
            Me.x9qobj.DepositSlipAsPCSize = False
        End If

        If Me.cl_B_TestAllItems Then
            Me.x9qobj.EnableTestAllItems = True
        Else
            Me.x9qobj.EnableTestAllItems = False
        End If

        If Me.cl_B_TestMicrUpsideDown Then
            Me.x9qobj.EnableTestMicrUpsideDown = True
        Else
            Me.x9qobj.EnableTestMicrUpsideDown = False
        End If

        ' Each enabled test adds its bit with +. Because every constant is a distinct power of two
        ' and each is added at most once, + gives the same result as Or: dimensions (4) plus
        ' resolution (2) gives 6.
        If Me.cl_B_OpValidEOFB Then
            testflags = testflags + TTP_NOTEOFB
        End If
        If Me.cl_B_OpCompG4 Then
            testflags = testflags + TTP_COMPRESSIONG4
        End If
        If Me.cl_B_OpCompSize Then
            testflags = testflags + TTP_COMPRESSEDSIZE
        End If
        If Me.cl_B_OpDimensions Then
            testflags = testflags + TTP_DIMENSION
        End If
        If Me.cl_B_OpDecompression Then
            testflags = testflags + TTP_DECOMPRESSION
        End If
        If Me.cl_B_OpDarkness Then
            testflags = testflags + TTP_DARKNESS
        End If
        If Me.cl_B_OpMICRMismatch Then
            testflags = testflags + TTP_MICRMISMATCH
        End If
        ' IRD MICR matching is a library property rather than a mask bit, and the confidence check
        ' further down can switch it off again.
        If Me.cl_B_OpIRDMicrMismatch Then
            Me.x9qobj.EnableIRDMicrMatch = True
        Else
            Me.x9qobj.EnableIRDMicrMatch = False
        End If
        If Me.cl_B_OpResolution Then
            testflags = testflags + TTP_RESOLUTION
        End If
        If Me.cl_B_OpBW Then
            testflags = testflags + TTP_BW
        End If
        If Me.cl_B_OpMissingImage Then
            testflags = testflags + TTP_IMAGEMISSING
        End If
        If Me.cl_B_OpNotTIFF Then
            testflags = testflags + TTP_NOTTIFF
        End If
        If Me.cl_B_OpWrongDataType Then
            testflags = testflags + TTP_DATATYPE
        End If
        If Me.cl_B_OpDataMismatch Then
            testflags = testflags + TTP_MISSMATCH
        End If
        If Me.cl_B_OpOrientation Then
            testflags = testflags + TTP_ORIENTATION
        End If
        If Me.cl_B_OpMultipleStrips Then
            testflags = testflags + TTP_MULTISTRIP
        End If
        If Me.cl_B_OpX937Format Then
            testflags = testflags + TTP_X937FORMAT
        End If
        If Me.cl_B_OpRes200dpi Then
            testflags = testflags + TTP_RESOLUTION200
        End If
        If Me.cl_B_OpFillOrder Then
            testflags = testflags + TTP_FILL
        End If
        If Me.cl_B_OpPhotoInterp Then
            testflags = testflags + TTP_PHOTOINTERP
        End If
        If Me.cl_B_OpEndianDir Then
            testflags = testflags + TTP_ENDIAN
        End If
        If Me.cl_B_OpMissingTags Then
            testflags = testflags + TTP_TAGSMISSING
        End If
        If Me.cl_B_OPTIFFOptions Then
            testflags = testflags + TTP_TIFFOPTIONS
        End If
        If Me.cl_B_OpSubFile Then
            testflags = testflags + TTP_SUBFILE
        End If
        If Me.cl_B_OpPrivateTags Then
            testflags = testflags + TTP_PRIVATETAGS
        End If
        If Me.cl_B_OpPrintReady Then
            testflags = testflags + TTP_PRINTREADYTEST
        End If
        If Me.cl_B_OpBalance Then
            testflags = testflags + TTP_EXCHANGENOTBALANCED
        End If
        If Me.cl_B_OpType Then
            testflags = testflags + TTP_FILETYPE
        End If
        ' encodeflag starts at 0 as an Integer local, so it ends as the sum of the chosen
        ' image-quality bits, at most &H700.
        If Me.cl_B_OpSpotNoise Then
            encodeflag = encodeflag + TTP_IQASPOTNOISE
        End If
        If Me.cl_B_OpImageSkew Then
            encodeflag = encodeflag + TTP_IQAIMAGESKEW
        End If
        If Me.cl_B_OpCorners Then
            encodeflag = encodeflag + TTP_IQATURNEDCORNERS
        End If

        ' Only the main mask is stored on the library here; TestFile also passes both masks as
        ' arguments.
        Me.x9qobj.ConvertOptions = testflags

        ' With MICR confidence 0 and an RCC threshold above 50, IRD MICR matching is turned off
        ' whatever the INI switch says, and the threshold is passed on. With the fallbacks the
        ' confidence is 80, so this does not fire; a configured confidence of 0 with the fallback
        ' threshold of 100 would.
        If (defMinMicrConfidence = 0) And (defMinRCCThreshold > 50) Then
            Me.x9qobj.EnableIRDMicrMatch = False
            Me.x9qobj.NotOriginallyPaperThreshold = CInt(defMinRCCThreshold)
        End If


        ' Result rule inside the Select: 0 means success. A failing branch builds a detailed
        ' message and negates the code, so the block after the Try can tell it from a positive
        ' code, which gets only a generic message. actionsource starts as the success text for
        ' branches that leave it alone.
        Try
            actionsource = "Completed successfully."
            Select Case accessfunction
                Case "CorrectFile" 'This is for the CorrectFile Function for VB
                    ' Passes the chosen encoding, byte orders, the image-conversion switch and
                    ' SetInputData; the report text and its length come back through
                    ' secondaryreport and secondaryreportlength.
                    secondaryfunction = Me.x9qobj.ConvertFrom937Ex(InputFilePath, CType(encode, MelsaRia.X9Lib.X9CharType), CType(bytesex, MelsaRia.X9Lib.X9ByteOrder), CType(CInt(tiffbytesex), MelsaRia.X9Lib.X9ByteOrder), CBool(intconvertimgs), CBool(convoption), Me.cl_T_SetInputData, secondaryreport, secondaryreportlength)
                    ' CBool of the code is False only for 0, so every nonzero return takes the
                    ' failure branch.
                    If CBool(secondaryfunction) = False Then
                        actionsource = "Pass - "
                        actionsource = actionsource & "CorrectFile Report" & vbCrLf
                        actionsource = actionsource & secondaryreport
                    Else
                        actionsource = String.Format("Fail - Returned with error = {0}", secondaryfunction)
                        actionsource = actionsource & "CorrectFile Report" & vbCrLf
                        actionsource = actionsource & secondaryreport
                        secondaryfunction = -secondaryfunction
                    End If


                    ' The log copy runs after both outcomes and overwrites an older copy; a failed
                    ' copy is only logged and does not change the exit code.
                    actiondest = resultscd
                    actionsourcepath = InputWorkingDirectory
                    arg = IO.Path.GetFileName(InputFilePath)
                    ' The library's working log drops the extension (a.log); the copy in the
                    ' results directory keeps it (a.x937.log).
                    sourcelogfilepath = actionsourcepath & "\" & System.IO.Path.GetFileNameWithoutExtension(arg) & ".log"
                    logfilepath = actiondest & "\" & System.IO.Path.GetFileName(arg) & ".log"
                    Try
                        System.IO.File.Copy(sourcelogfilepath, logfilepath, True)
                    Catch ex As Exception
                        arg = "There was a problem copying the log file to the results directory " & vbCrLf
                        Me.VBG.logMessage(arg)
                        arg = "Source: " & sourcelogfilepath & " Destination: " & logfilepath & vbCrLf
                        Me.VBG.logMessage(arg)
                    End Try
                Case "CorrectBadCharacters" 'This is for the CorrectBadCharacters Function for VB

                    ' This call runs with the destination path set on the library during setup,
                    ' while TestBadCharacters clears it first. No report text is requested, so
                    ' secondaryreport is still empty here.
                    secondaryfunction = Me.x9qobj.BadCharCorrection(InputFilePath)
                    If CBool(secondaryfunction) = False Then
                        actionsource = "Pass - "
                        actionsource = actionsource & "CorrectBadCharacters Report" & vbCrLf
                        actionsource = actionsource & secondaryreport
                    Else
                        actionsource = String.Format("Fail - Returned with error = {0}", secondaryfunction)
                        actionsource = actionsource & "CorrectBadCharacters Report" & vbCrLf
                        actionsource = actionsource & secondaryreport
                        secondaryfunction = -secondaryfunction
                    End If

                Case "TIFFCorrect" '***This is different.

                    ' An empty destination or "*" means the input file name inside the results
                    ' directory. For example, C:\out and a.x937 give C:\out\a.x937.
                    If InputDestinationFilePath = "" Or InputDestinationFilePath = "*" Then
                        TIFFCorrectDest = resultscd & "\" & System.IO.Path.GetFileName(InputFilePath)
                    Else
                        TIFFCorrectDest = InputDestinationFilePath
                    End If

                    ' Both TIFF functions pass 1 as the last argument, and neither copies a log to
                    ' the results directory.
                    secondaryfunction = Me.x9qobj.TIFFCorrect(InputFilePath, TIFFCorrectDest, 1)

                    If CBool(secondaryfunction) = False Then
                        actionsource = "Pass - "
                        actionsource = actionsource & "TIFFCorrect" & vbCrLf
                    Else
                        actionsource = String.Format("Fail - Returned with error = {0}", secondaryfunction)
                        actionsource = actionsource & "TIFFCorrect" & vbCrLf
                        secondaryfunction = -secondaryfunction
                    End If

                Case "TIFFImageCorrect" 'This is for the TIFFImageCorrect function 
                    ' Same destination rule as TIFFCorrect: empty or * puts the output in the
                    ' results directory under the input file name.
                    If InputDestinationFilePath = "" Or InputDestinationFilePath = "*" Then
                        TIFFCorrectDest = resultscd & "\" & System.IO.Path.GetFileName(InputFilePath)
                    Else
                        TIFFCorrectDest = InputDestinationFilePath
                    End If
                    secondaryfunction = Me.x9qobj.TIFFImageCorrect(InputFilePath, TIFFCorrectDest, 1)
                    If CBool(secondaryfunction) = False Then
                        actionsource = "Pass - "
                        actionsource = actionsource & "TIFFImageCorrect" & vbCrLf
                        actionsource = actionsource & secondaryreport
                    Else
                        actionsource = String.Format("Fail - Returned with error = {0}", secondaryfunction)
                        actionsource = actionsource & "TIFFImageCorrect" & vbCrLf
                        secondaryfunction = -secondaryfunction
                    End If

                Case "ConvertToUCD"
                    ' Only the input path is passed; after either outcome the log copy below uses
                    ' the same naming as CorrectFile.
                    secondaryfunction = Me.x9qobj.ConvertToUCD(InputFilePath)
                    If CBool(secondaryfunction) = False Then
                        actionsource = "Pass - "
                        actionsource = actionsource & "ConvertToUCD Report" & vbCrLf
                        actionsource = actionsource & secondaryreport
                    Else
                        actionsource = String.Format("Fail - Returned with error = {0}", secondaryfunction)
                        actionsource = actionsource & "ConvertToUCD Report" & vbCrLf
                        actionsource = actionsource & secondaryreport
                        secondaryfunction = -secondaryfunction
                    End If
                    actiondest = resultscd
                    actionsourcepath = InputWorkingDirectory
                    arg = IO.Path.GetFileName(InputFilePath)
                    sourcelogfilepath = actionsourcepath & "\" & System.IO.Path.GetFileNameWithoutExtension(arg) & ".log"
                    logfilepath = actiondest & "\" & System.IO.Path.GetFileName(arg) & ".log"
                    Try
                        System.IO.File.Copy(sourcelogfilepath, logfilepath, True)
                    Catch ex As Exception
                        arg = "There was a problem copying the log file to the results directory " & vbCrLf
                        Me.VBG.logMessage(arg)
                        arg = "Source: " & sourcelogfilepath & " Destination: " & logfilepath & vbCrLf
                        Me.VBG.logMessage(arg)
                    End Try
                Case "GetVersion"
                    ' On success the version text itself is logged and the exit code is 0. On
                    ' failure Exit Try leaves the code positive, so the generic error message is
                    ' logged and the code becomes the exit code.
                    secondaryfunction = Me.x9qobj.GetVersion(secondaryreport, versionmajor, versionminor, versionsub, versionbuild)
                    If CBool(secondaryfunction) = False Then
                        actionsource = secondaryreport
                    Else
                        Exit Try
                    End If


                Case "TestFile" 'This is for the TestFile function
                    ' Runs the tests chosen by both masks; secondarycount returns the number of
                    ' problems found and secondaryreport the report text.
                    secondaryfunction = Me.x9qobj.TestExchangeReadyEx(InputFilePath, repaircount, testflags, encodeflag, secondarycount, secondaryreport, secondaryreportlength)
                    If secondaryfunction = 0 Then
                        actionsource = "Pass - "
                        actionsource = actionsource & "TestFile Report" & vbCrLf
                        actionsource = actionsource & secondaryreport
                    ElseIf secondaryfunction = 132 Or secondaryfunction = 138 Or secondaryfunction = 150 Or secondaryfunction = 151 Then
                        'Testing for no errors
                        If secondarycount > 0 Then
                            ' Format with g writes the number plainly, such as 150.
                            actionsource = Format(secondaryfunction, "g")
                            actionsource = "Fail - Returned with error = " & actionsource & " and Problem Count = "
                            actionsource = actionsource & Format(secondarycount, "g")
                        Else
                            actionsource = "Pass - "
                            secondaryfunction = 0
                        End If
                        actionsource = actionsource & "TestFile Report" & vbCrLf
                        actionsource = actionsource & secondaryreport
                        If secondaryfunction > 0 Then
                            secondaryfunction = -secondaryfunction
                        End If
                    ElseIf secondaryfunction = 152 Then
                        If (testflags And TTP_EXCHANGENOTBALANCED) > 0 Then
                            If secondarycount = 0 Then
                                secondarycount = 1
                                actionsource = Format(secondaryfunction, "g")
                                actionsource = "Fail - file is not balanced."
                                actionsource = actionsource & Format(secondarycount, "g")
                                actionsource = actionsource & "TestFile Report" & vbCrLf
                                actionsource = actionsource & secondaryreport
                                secondaryfunction = -secondaryfunction
                            Else
                                actionsource = Format(secondaryfunction, "g")
                                actionsource = "Fail - Returned with error = " & actionsource & " and Problem Count = "
                                actionsource = actionsource & Format(secondarycount, "g")
                                actionsource = actionsource & "TestFile Report" & vbCrLf
                                actionsource = actionsource & secondaryreport
                                secondaryfunction = -secondaryfunction
                            End If
                        Else
                            actionsource = Format(secondaryfunction, "g")
                            actionsource = "Fail - Returned with error = " & actionsource & " and Problem Count = "
                            actionsource = actionsource & Format(secondarycount, "g")
                            actionsource = actionsource & "TestFile Report" & vbCrLf
                            actionsource = actionsource & secondaryreport
                            secondaryfunction = -secondaryfunction
                        End If
                    ElseIf secondaryfunction = 161 Then
                        ' 161 pairs with the file-type bit the same way 152 pairs with the balance
                        ' bit.
                        If (testflags And TTP_FILETYPE) > 0 Then
                            If secondarycount = 0 Then
                                secondarycount = 1
                                actionsource = Format(secondaryfunction, "g")
                                actionsource = "Fail - File is wrong type."
                                actionsource = actionsource & Format(secondarycount, "g")
                                actionsource = actionsource & "TestFile Report" & vbCrLf
                                actionsource = actionsource & secondaryreport
                                secondaryfunction = -secondaryfunction
                            Else
                                actionsource = Format(secondaryfunction, "g")
                                actionsource = "Fail - Returned with error = " & actionsource & " and Problem Count = "
                                actionsource = actionsource & Format(secondarycount, "g")
                                actionsource = actionsource & "TestFile Report" & vbCrLf
                                actionsource = actionsource & secondaryreport
                                secondaryfunction = -secondaryfunction
                            End If
                        Else
                            actionsource = Format(secondaryfunction, "g")
                            actionsource = "Fail - Returned with error = " & actionsource & " and Problem Count = "
                            actionsource = actionsource & Format(secondarycount, "g")
                            actionsource = actionsource & "TestFile Report" & vbCrLf
                            actionsource = actionsource & secondaryreport
                            secondaryfunction = -secondaryfunction
                        End If
                    ElseIf secondaryfunction = 156 Then
                        actionsource = Format(secondaryfunction, "g")
                        actionsource = "Fail - Null or bad characters detected - Error = " & actionsource
                        actionsource = actionsource & Format(secondarycount, "g")
                        actionsource = actionsource & "TestFile Report" & vbCrLf
                        actionsource = actionsource & secondaryreport
                        secondaryfunction = -secondaryfunction
                    ElseIf secondaryfunction = 24 Then
                        actionsource = Format(secondaryfunction, "g")
                        actionsource = "Fail - I/O or file format error = " & actionsource
                        actionsource = actionsource & Format(secondarycount, "g")
                        actionsource = actionsource & "TestFile Report" & vbCrLf
                        actionsource = actionsource & secondaryreport
                        secondaryfunction = -secondaryfunction
                    Else
                        actionsource = Format(secondaryfunction, "g")
                        actionsource = "Fail - Returned with error = " & actionsource & " and Problem Count = "
                        actionsource = actionsource & Format(secondarycount, "g")
                        actionsource = actionsource & "TestFile Report" & vbCrLf
                        actionsource = actionsource & secondaryreport
                        secondaryfunction = -secondaryfunction
                    End If
                    ' Same log-copy step as CorrectFile; a failed copy is only logged.
                    actiondest = resultscd
                    actionsourcepath = InputWorkingDirectory
                    arg = IO.Path.GetFileName(InputFilePath)
                    sourcelogfilepath = actionsourcepath & "\" & System.IO.Path.GetFileNameWithoutExtension(arg) & ".log"
                    logfilepath = actiondest & "\" & System.IO.Path.GetFileName(arg) & ".log"
                    Try
                        System.IO.File.Copy(sourcelogfilepath, logfilepath, True)
                    Catch ex As Exception
                        arg = "There was a problem copying the log file to the results directory " & vbCrLf
                        Me.VBG.logMessage(arg)
                        arg = "Source: " & sourcelogfilepath & " Destination: " & logfilepath & vbCrLf
                        Me.VBG.logMessage(arg)
                    End Try

                Case "TestBadCharacters" 'This is for the TestBadCharacters function

                    ' Clears the destination left by setup so this check runs with none, unlike
                    ' CorrectBadCharacters.
                    Me.x9qobj.DestinationFile = ""
                    secondaryfunction = Me.x9qobj.BadCharCorrection(InputFilePath)
                    ' Unlike TestFile, no code counts as a conditional pass here; anything but 0
                    ' fails.
                    If secondaryfunction = 0 Then
                        actionsource = "Pass - no bad characters found"
                        actionsource = actionsource & "TestBadCharacters Report" & vbCrLf
                        actionsource = actionsource & secondaryreport
                    ElseIf secondaryfunction = 156 Then
                        actionsource = Format(secondaryfunction, "g")
                        actionsource = "Fail - Null or bad characters detected - Error = " & actionsource
                        actionsource = actionsource & Format(secondarycount, "g")
                        actionsource = actionsource & "TestBadCharacters Report" & vbCrLf
                        actionsource = actionsource & secondaryreport
                        secondaryfunction = -secondaryfunction
                    ElseIf secondaryfunction = 24 Then
                        actionsource = Format(secondaryfunction, "g")
                        actionsource = "Fail - I/O or file format error = " & actionsource
                        actionsource = actionsource & Format(secondarycount, "g")
                        actionsource = actionsource & "TestBadCharacters Report" & vbCrLf
                        actionsource = actionsource & secondaryreport
                        secondaryfunction = -secondaryfunction
                    Else
                        actionsource = Format(secondaryfunction, "g")
                        actionsource = "Fail - Returned with error = " & actionsource & " and Problem Count = "
                        actionsource = actionsource & Format(secondarycount, "g")
                        actionsource = actionsource & "TestBadCharacters Report" & vbCrLf
                        actionsource = actionsource & secondaryreport
                        secondaryfunction = -secondaryfunction
                    End If
                    actiondest = resultscd
                    actionsourcepath = InputWorkingDirectory
                    arg = System.IO.Path.GetFileName(InputFilePath)
                    sourcelogfilepath = actionsourcepath & "\" & System.IO.Path.GetFileNameWithoutExtension(arg) & ".log"
                    logfilepath = actiondest & "\" & System.IO.Path.GetFileName(arg) & ".log"
                    Try
                        System.IO.File.Copy(sourcelogfilepath, logfilepath, True)
                    Catch ex As Exception
                        arg = "There was a problem copying the log file to the results directory " & vbCrLf
                        Me.VBG.logMessage(arg)
                        arg = "Source: " & sourcelogfilepath & " Destination: " & logfilepath & vbCrLf
                        Me.VBG.logMessage(arg)
                    End Try

                Case "CorrectMICR" 'This is for the CorrectMICR Function from VB
                    ' Runs a fixed test set, decompression plus MICR mismatch, 4194304 + 16777216
                    ' = 20971520, ignoring the INI test switches and the image-quality mask.
                    encodeflag = 0
                    testflags = 0
                    testflags = testflags + TTP_DECOMPRESSION
                    testflags = testflags + TTP_MICRMISMATCH
                    secondaryfunction = Me.x9qobj.TestExchangeReadyEx(InputFilePath, repaircount, testflags, encodeflag, secondarycount, secondaryreport, secondaryreportlength)
                    ' 0 and the four conditional codes let correction go ahead whatever the
                    ' problem count.
                    If secondaryfunction = 0 Or secondaryfunction = 132 Or secondaryfunction = 138 Or secondaryfunction = 150 Or secondaryfunction = 151 Then
                        ' The auxiliary copy is the pick file path plus .txt, such as
                        ' C:\in\Images\a.x937.lst.txt. Any old copy is deleted first because
                        ' CopyFile without an overwrite flag fails when the target exists.
                        InputAuxFilePath = x9qobj.PickFile & ".txt"
                        If IO.File.Exists(InputAuxFilePath) = True Then
                            Try
                                IO.File.Delete(InputAuxFilePath)
                            Catch
                                secondaryfunction = 24
                            End Try
                        End If
                        Try
                            My.Computer.FileSystem.CopyFile(x9qobj.PickFile, InputAuxFilePath)
                        Catch ex As Exception
                            secondaryfunction = 24
                        End Try

                        ' The destination is deleted first for the same reason; a failed delete
                        ' sets code 24.
                        If IO.File.Exists(InputDestinationFilePath) = True Then
                            Try
                                IO.File.Delete(InputDestinationFilePath)
                            Catch
                                secondaryfunction = 24
                            End Try
                        End If

                        Me.x9qobj.DestinationFile = InputDestinationFilePath
                        ' With no problems counted the input is copied unchanged to the
                        ' destination; otherwise MicrCorrection rewrites it using the auxiliary
                        ' pick list, and its return replaces the code.
                        If secondarycount = 0 Then
                            Try
                                My.Computer.FileSystem.CopyFile(InputFilePath, InputDestinationFilePath)
                            Catch ex As Exception
                                secondaryfunction = 24
                            End Try
                        Else
                            secondaryfunction = Me.x9qobj.MicrCorrection(InputFilePath, InputAuxFilePath)
                        End If

                        ' The code is left as returned, so the block after the Try decides the
                        ' logged message and the exit code from it.
                        If secondaryfunction = 0 Or secondaryfunction = 132 Or secondaryfunction = 138 Or secondaryfunction = 150 Or secondaryfunction = 151 Then
                            actionsource = "Pass - "
                            actionsource = actionsource & "CorrectMICR Report" & vbCrLf
                            actionsource = actionsource & secondaryreport
                        End If

                    ElseIf secondaryfunction = 24 Then
                        actionsource = Format(secondaryfunction, "g")
                        actionsource = "Fail - I/O or file format error = " & actionsource
                        actionsource = actionsource & Format(secondarycount, "g")
                        actionsource = actionsource & "CorrectMICR Report" & vbCrLf
                        actionsource = actionsource & secondaryreport
                        secondaryfunction = -secondaryfunction
                    Else
                        actionsource = Format(secondaryfunction, "g")
                        actionsource = "Fail - Returned with error = " & actionsource & " and Problem Count = "
                        actionsource = actionsource & Format(secondarycount, "g")
                        actionsource = actionsource & "CorrectMICR Report" & vbCrLf
                        actionsource = actionsource & secondaryreport
                        secondaryfunction = -secondaryfunction
                    End If
                    actiondest = resultscd
                    actionsourcepath = InputWorkingDirectory
                    arg = System.IO.Path.GetFileName(InputFilePath)
                    sourcelogfilepath = actionsourcepath & "\" & System.IO.Path.GetFileNameWithoutExtension(arg) & ".log"
                    logfilepath = actiondest & "\" & System.IO.Path.GetFileName(arg) & ".log"
                    Try
                        System.IO.File.Copy(sourcelogfilepath, logfilepath, True)
                    Catch ex As Exception
                        arg = "There was a problem copying the log file to the results directory " & vbCrLf
                        Me.VBG.logMessage(arg)
                        arg = "Source: " & sourcelogfilepath & " Destination: " & logfilepath & vbCrLf
                        Me.VBG.logMessage(arg)
                    End Try

                ' Removes aged items from the working directory and from the results directory, or
                ' from the destination's directory when a destination was given. The total is
                ' capped at 999 and shifted to 4001 through 4999, which the final block reads as a
                ' delete count: 12 files plus 3 folders give 4015 and the message Returned with
                ' delete count = 15. With nothing deleted the code stays 0 and the success text is
                ' logged.
                Case "Clean"
                    secondaryfunction = 0
                    deletecountr = cleanageddata(InputWorkingDirectory)
                    actiondest = resultscd
                    If InputDestinationFilePath.Length > 0 Then
                        actiondest = IO.Path.GetDirectoryName(InputDestinationFilePath)
                    End If
                    deletecountrf = cleanageddata(actiondest)
                    secondaryfunction = deletecountr + deletecountrf
                    If secondaryfunction > 999 Then
                        secondaryfunction = 999
                    End If
                    If secondaryfunction > 0 Then
                        secondaryfunction = secondaryfunction + 4000
                        Exit Try
                    End If

                Case "CleanWorking"
                    ' Same capping and shift as Clean, for the working directory only.
                    secondaryfunction = cleanageddata(InputWorkingDirectory)
                    If secondaryfunction > 999 Then
                        secondaryfunction = 999
                    End If
                    If secondaryfunction > 0 Then
                        secondaryfunction = secondaryfunction + 4000
                        Exit Try
                    End If

                Case "CleanResults"
                    ' Same choice of folder as the second half of Clean.
                    actiondest = resultscd
                    If InputDestinationFilePath.Length > 0 Then
                        actiondest = IO.Path.GetDirectoryName(InputDestinationFilePath)
                    End If
                    secondaryfunction = cleanageddata(actiondest)
                    If secondaryfunction > 999 Then
                        secondaryfunction = 999
                    End If
                    If secondaryfunction > 0 Then
                        secondaryfunction = secondaryfunction + 4000
                        Exit Try
                    End If

                ' An unknown function exits with 5000; being positive, it is given the generic
                ' error text after the Try.
                Case Else
                    actionsource = "Unknown X9Qualifier command line function."
                    secondaryfunction = 5000
                    Exit Try

            End Select
        Catch
            actionsource = "Exception error during X9Qualifier function: " & accessfunction
            MessageBox.Show(actionsource, "X9Qualifier Command Line Error")
            secondaryfunction = 5000
        End Try

        ' Final mapping: 4001 to 4999 become a delete-count message, other positive codes a
        ' generic error message that replaces any branch text, and negative codes are flipped back
        ' so the branch's detailed message is kept. The exit code is the resulting value, so 5000
        ' exits 5000 and -152 exits 152.
        If secondaryfunction > 4000 And secondaryfunction < 5000 Then
            actionsource = String.Format("Returned with delete count = {0}", secondaryfunction - 4000)
        ElseIf (secondaryfunction > 0) Then
            actionsource = String.Format("Returned with error = {0}", secondaryfunction)
        ElseIf (secondaryfunction < 0) Then
            secondaryfunction = -secondaryfunction
        End If
        Me.VBG.logMessage(actionsource)
        Call System.Environment.Exit(secondaryfunction)

    End Sub

    ''' <summary>
    ''' Copies the loaded settings from the settings store into the cl_ fields: text settings as
    ''' they are, Yes/No settings as Booleans. Fields not assigned here keep their earlier values.
    ''' It returns True on its only path.
    ''' </summary>
    Public Function F_TransferIniSettingsToCLM() As Boolean
        Me.cl_T_FileName = Me.FIO.s_FileName
        Me.cl_T_AuxFileName = Me.FIO.s_AuxFileName
        Me.cl_T_SourceDir = Me.FIO.s_WorkingDirectory
        Me.cl_T_ResultsDir = Me.FIO.s_ResultsDirectory
        Me.cl_T_DestinationFileName = Me.FIO.s_DestinationFile
        Me.cl_T_DestinationConvertToUCD = Me.FIO.s_DestinationConvertToUCD
        Me.cl_T_SourceConvertToUCD = Me.FIO.s_SourceConvertToUCD
        Me.cl_T_ReportFileName = Me.FIO.s_ReportFile
        Me.cl_T_PickFileName = Me.FIO.s_PickFile
        Me.cl_T_ReturnCodeData = Me.FIO.s_ReturnCodeData
        Me.cl_T_SourceRec61Version = Me.FIO.s_SourceRec61Version
        Me.cl_T_DestRec61Version = Me.FIO.s_DestRec61Version
        Me.cl_T_SourceRec68Version = Me.FIO.s_SourceRec68Version
        Me.cl_T_DestRec68Version = Me.FIO.s_DestRec68Version
        Me.cl_C_Encoding = Me.FIO.s_Encoding
        Me.cl_C_ByteOrder = Me.FIO.s_ByteOrder
        Me.cl_C_OpTypeEncoding = Me.FIO.s_OpTypeEncoding
        Me.cl_C_OpTypeByteOrder = Me.FIO.s_OpTypeByteOrder
        Me.cl_C_TIFFByteOrder = Me.FIO.s_TIFFByteOrder
        Me.cl_T_RepairMaxImageSize = Me.FIO.s_RepairMaxImageSize
        Me.cl_T_RepairThreshold = Me.FIO.s_RepairThreshold
        Me.cl_T_DimMinWidth = Me.FIO.s_DimMinWidth
        Me.cl_T_DimMaxWidth = Me.FIO.s_DimMaxWidth
        Me.cl_T_DimMinHeight = Me.FIO.s_DimMinHeight
        Me.cl_T_DimMaxHeight = Me.FIO.s_DimMaxHeight
        Me.cl_T_PCDimMinWidth = Me.FIO.s_PCDimMinWidth
        Me.cl_T_PCDimMaxWidth = Me.FIO.s_PCDimMaxWidth
        Me.cl_T_PCDimMinHeight = Me.FIO.s_PCDimMinHeight
        Me.cl_T_PCDimMaxHeight = Me.FIO.s_PCDimMaxHeight
        Me.cl_T_DimMaxHeightDelta = Me.FIO.s_DimMaxHeightDelta
        Me.cl_T_DimMaxWidthDelta = Me.FIO.s_DimMaxWidthDelta
        Me.cl_T_CompMinFrontSize = Me.FIO.s_CompMinFrontSize
        Me.cl_T_CompMaxFrontSize = Me.FIO.s_CompMaxFrontSize
        Me.cl_T_CompMinBackSize = Me.FIO.s_CompMinBackSize
        Me.cl_T_CompMaxBackSize = Me.FIO.s_CompMaxBackSize
        Me.cl_T_DarkMinFront = Me.FIO.s_DarkMinFront
        Me.cl_T_DarkMaxFront = Me.FIO.s_DarkMaxFront
        Me.cl_T_DarkMinBack = Me.FIO.s_DarkMinBack
        Me.cl_T_DarkMaxBack = Me.FIO.s_DarkMaxBack
        Me.cl_T_ConfMinAuxOnUs = Me.FIO.s_ConfMinAuxOnUs
        Me.cl_T_ConfMinRoute = Me.FIO.s_ConfMinRoute
        Me.cl_T_ConfMinOnUs = Me.FIO.s_ConfMinOnUs
        Me.cl_T_ConfMinAmount = Me.FIO.s_ConfMinAmount
        Me.cl_T_MinMicrConfidence = Me.FIO.s_MinMicrConfidence
        Me.cl_T_MinRCCThreshold = Me.FIO.s_MinRCCThreshold
        ' Skew, corner and spot values replace the empty text the fields were declared with.
        Me.cl_T_FrontSkew = Me.FIO.s_FrontSkew
        Me.cl_T_BackSkew = Me.FIO.s_BackSkew
        Me.cl_T_FTCUpperLeft = Me.FIO.s_FTCUpperLeft
        Me.cl_T_FTCLowerLeft = Me.FIO.s_FTCLowerLeft
        Me.cl_T_FTCUpperRight = Me.FIO.s_FTCUpperRight
        Me.cl_T_FTCLowerRight = Me.FIO.s_FTCLowerRight
        Me.cl_T_BTCUpperLeft = Me.FIO.s_BTCUpperLeft
        Me.cl_T_BTCLowerLeft = Me.FIO.s_BTCLowerLeft
        Me.cl_T_BTCUpperRight = Me.FIO.s_BTCUpperRight
        Me.cl_T_BTCLowerRight = Me.FIO.s_BTCLowerRight
        Me.cl_T_FrontSpotWidth = Me.FIO.s_FrontSpotWidth
        Me.cl_T_FrontSpotHeight = Me.FIO.s_FrontSpotHeight
        Me.cl_T_FrontSpotDensity = Me.FIO.s_FrontSpotDensity
        Me.cl_T_BackSpotWidth = Me.FIO.s_BackSpotWidth
        Me.cl_T_BackSpotHeight = Me.FIO.s_BackSpotHeight
        Me.cl_T_BackSpotDensity = Me.FIO.s_BackSpotDensity
        ' Only the text Yes sets a flag; any other value, empty included, clears it, so each call
        ' fully replaces the previous flag values.
        If Me.FIO.s_DepositSlipAsPCSize = "Yes" Then
            Me.cl_B_DepositSlipAsPCSize = True
        Else
            Me.cl_B_DepositSlipAsPCSize = False
        End If
        If Me.FIO.s_TestAllItems = "Yes" Then
            Me.cl_B_TestAllItems = True
        Else
            Me.cl_B_TestAllItems = False
        End If
        If Me.FIO.s_TestMicrUpsideDown = "Yes" Then
            Me.cl_B_TestMicrUpsideDown = True
        Else
            Me.cl_B_TestMicrUpsideDown = False
        End If
        If Me.FIO.s_OpValidEOFB = "Yes" Then
            Me.cl_B_OpValidEOFB = True
        Else
            Me.cl_B_OpValidEOFB = False
        End If
        If Me.FIO.s_OpCompG4 = "Yes" Then
            Me.cl_B_OpCompG4 = True
        Else
            Me.cl_B_OpCompG4 = False
        End If
        If Me.FIO.s_OpCompSize = "Yes" Then
            Me.cl_B_OpCompSize = True
        Else
            Me.cl_B_OpCompSize = False
        End If
        If Me.FIO.s_OpDimensions = "Yes" Then
            Me.cl_B_OpDimensions = True
        Else
            Me.cl_B_OpDimensions = False
        End If
        If Me.FIO.s_OpDecompression = "Yes" Then
            Me.cl_B_OpDecompression = True
        Else
            Me.cl_B_OpDecompression = False
        End If
        If Me.FIO.s_OpDarkness = "Yes" Then
            Me.cl_B_OpDarkness = True
        Else
            Me.cl_B_OpDarkness = False
        End If
        If Me.FIO.s_OpSpotNoise = "Yes" Then
            Me.cl_B_OpSpotNoise = True
        Else
            Me.cl_B_OpSpotNoise = False
        End If
        If Me.FIO.s_OpImageSkew = "Yes" Then
            Me.cl_B_OpImageSkew = True
        Else
            Me.cl_B_OpImageSkew = False
        End If
        If Me.FIO.s_OpCorners = "Yes" Then
            Me.cl_B_OpCorners = True
        Else
            Me.cl_B_OpCorners = False
        End If
        If Me.FIO.s_OpMICRMismatch = "Yes" Then
            Me.cl_B_OpMICRMismatch = True
        Else
            Me.cl_B_OpMICRMismatch = False
        End If
        If Me.FIO.s_OpIRDMicrMismatch = "Yes" Then
            Me.cl_B_OpIRDMicrMismatch = True
        Else
            Me.cl_B_OpIRDMicrMismatch = False
        End If
        If Me.FIO.s_OpResolution = "Yes" Then
            Me.cl_B_OpResolution = True
        Else
            Me.cl_B_OpResolution = False
        End If
        If Me.FIO.s_OpBW = "Yes" Then
            Me.cl_B_OpBW = True
        Else
            Me.cl_B_OpBW = False
        End If
        If Me.FIO.s_OpMissingImage = "Yes" Then
            Me.cl_B_OpMissingImage = True
        Else
            Me.cl_B_OpMissingImage = False
        End If
        If Me.FIO.s_OpNotTIFF = "Yes" Then
            Me.cl_B_OpNotTIFF = True
        Else
            Me.cl_B_OpNotTIFF = False
        End If
        If Me.FIO.s_OpWrongDataType = "Yes" Then
            Me.cl_B_OpWrongDataType = True
        Else
            Me.cl_B_OpWrongDataType = False
        End If
        If Me.FIO.s_OpDataMismatch = "Yes" Then
            Me.cl_B_OpDataMismatch = True
        Else
            Me.cl_B_OpDataMismatch = False
        End If
        If Me.FIO.s_OpOrientation = "Yes" Then
            Me.cl_B_OpOrientation = True
        Else
            Me.cl_B_OpOrientation = False
        End If
        If Me.FIO.s_OpMultipleStrips = "Yes" Then
            Me.cl_B_OpMultipleStrips = True
        Else
            Me.cl_B_OpMultipleStrips = False
        End If
        If Me.FIO.s_OpX937Format = "Yes" Then
            Me.cl_B_OpX937Format = True
        Else
            Me.cl_B_OpX937Format = False
        End If
        If Me.FIO.s_OpRes200dpi = "Yes" Then
            Me.cl_B_OpRes200dpi = True
        Else
            Me.cl_B_OpRes200dpi = False
        End If
        If Me.FIO.s_OpFillOrder = "Yes" Then
            Me.cl_B_OpFillOrder = True
        Else
            Me.cl_B_OpFillOrder = False
        End If
        If Me.FIO.s_OpPhotoInterp = "Yes" Then
            Me.cl_B_OpPhotoInterp = True
        Else
            Me.cl_B_OpPhotoInterp = False
        End If
        If Me.FIO.s_OpEndianDir = "Yes" Then
            Me.cl_B_OpEndianDir = True
        Else
            Me.cl_B_OpEndianDir = False
        End If
        If Me.FIO.s_OpMissingTags = "Yes" Then
            Me.cl_B_OpMissingTags = True
        Else
            Me.cl_B_OpMissingTags = False
        End If
        If Me.FIO.s_OPTIFFOptions = "Yes" Then
            Me.cl_B_OPTIFFOptions = True
        Else
            Me.cl_B_OPTIFFOptions = False
        End If
        If Me.FIO.s_OpSubFile = "Yes" Then
            Me.cl_B_OpSubFile = True
        Else
            Me.cl_B_OpSubFile = False
        End If
        If Me.FIO.s_OpPrivateTags = "Yes" Then
            Me.cl_B_OpPrivateTags = True
        Else
            Me.cl_B_OpPrivateTags = False
        End If
        If Me.FIO.s_OpPrintReady = "Yes" Then
            Me.cl_B_OpPrintReady = True
        Else
            Me.cl_B_OpPrintReady = False
        End If
        If Me.FIO.s_OpBalance = "Yes" Then
            Me.cl_B_OpBalance = True
        Else
            Me.cl_B_OpBalance = False
        End If
        If Me.FIO.s_OpType = "Yes" Then
            Me.cl_B_OpType = True
        Else
            Me.cl_B_OpType = False
        End If
        If Me.FIO.s_OpBadChars = "Yes" Then
            Me.cl_B_OpBadChars = True
        Else
            Me.cl_B_OpBadChars = False
        End If
        If Me.FIO.s_CB_OpenAnalysis = "Yes" Then
            Me.cl_CB_OpenAnalysis = True
        Else
            Me.cl_CB_OpenAnalysis = False
        End If
        ' Corrector and analyzer values are copied as text with no checks.
        Me.cl_T_TIFFCorrectorSource = Me.FIO.s_T_TIFFCorrectorSource
        Me.cl_T_TIFFCorrectorDest = Me.FIO.s_T_TIFFCorrectorDest
        Me.cl_C_AnalyzerICLFormat = Me.FIO.s_C_AnalyzerICLFormat
        If Me.FIO.s_ConvertImages = "Yes" Then
            Me.cl_B_ConvertImages = True
        Else
            Me.cl_B_ConvertImages = False
        End If
        If Me.FIO.s_RepairImages = "Yes" Then
            Me.cl_B_RepairImages = True
        Else
            Me.cl_B_RepairImages = False
        End If
        If Me.FIO.s_TIFFCorrectSingleFile = "Yes" Then
            Me.cl_B_TIFFCorrectSingleFile = True
        Else
            Me.cl_B_TIFFCorrectSingleFile = False
        End If
        If Me.FIO.s_TIFFCorrectRepairImages = "Yes" Then
            Me.cl_B_TIFFCorrectRepairImages = True
        Else
            Me.cl_B_TIFFCorrectRepairImages = False
        End If
        If Me.FIO.s_ConvertNonABAtoCredit = "Yes" Then
            Me.cl_B_ConvertNonABAtoCredit = True
        Else
            Me.cl_B_ConvertNonABAtoCredit = False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Deletes files and then folders under the given path, subfolders included, that are more than
    ''' seven whole days old, and returns how many were removed. A path that does not exist returns
    ''' 0.
    ''' </summary>
    Public Function cleanageddata(ByVal appdatapath As String) As Integer

        Dim deletecount As Integer = 0
        Dim dirdeletecount As Integer = 0

        ' Assigning the function name sets the value returned by the early Exit Function.
        cleanageddata = 0
        If Not IO.Directory.Exists(appdatapath) Then
            Exit Function
        End If

        ' The two patterns together cover names without a dot and names with one, searched through
        ' every subfolder.
        For Each file In My.Computer.FileSystem.GetFiles(appdatapath, FileIO.SearchOption.SearchAllSubDirectories, "*.", "*.*") 'This is the part that will delete the files
            ' Files are aged by FileDateTime, their last-modified time.
            Dim timeLapsed As TimeSpan = (Now() - FileDateTime(file))

            ' Days counts whole days only, so a file 7 days and 23 hours old is kept and one 8
            ' days old is deleted.
            If timeLapsed.Days > 7 Then
                ' A file that cannot be deleted is skipped and not counted.
                Try
                    System.IO.File.Delete(file)
                    deletecount += 1
                Catch ex As Exception

                End Try
            End If
        Next

        For Each dire In My.Computer.FileSystem.GetDirectories(appdatapath, FileIO.SearchOption.SearchAllSubDirectories, "*.", "*.*")
            ' Folders are aged by last access time rather than modification time; each is deleted
            ' with everything in it but counted once.
            Dim timeLapsed As TimeSpan = (Now() - IO.Directory.GetLastAccessTime(dire))
            If timeLapsed.Days > 7 Then
                ' A folder already removed along with its parent, or one that cannot be deleted,
                ' throws here and is skipped without being counted.
                Try
                    System.IO.Directory.Delete(dire, True)
                    dirdeletecount = dirdeletecount + 1
                Catch ex As Exception
                End Try
            End If
        Next
        ' Returns files plus folders removed; the callers cap this at 999.
        cleanageddata = deletecount + dirdeletecount
        Return cleanageddata
    End Function
End Class
