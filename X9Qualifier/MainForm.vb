' Declares the numeric vocabulary and state of a Windows Forms main window that the rest of the
' class works with. Single-bit test flags are Or-ed into Integer masks. Small sequential codes
' stand for format variants, operations and correction modes, and Integer fields for results,
' license bits and options all start at zero. Controls sit in Friend WithEvents fields so Handles
' clauses can bind their events, and dialogs are kept in fields so an assigned instance outlives a
' single call. Three Shared P/Invoke declarations reach a native library for a progress callback
' and uxtheme for window theming, while class-level counters and strings hold progress figures
' shared by the members of one form instance.
Imports System.Runtime.InteropServices

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each TTP_ value is a distinct power of two, so several tests fit in one Integer:
    ''' TTP_COMPRESSION Or TTP_DIMENSION gives &amp;H5, and (mask And TTP_DIMENSION) &lt;&gt; 0
    ''' checks one test without disturbing the others. A new flag needs an unused bit, because
    ''' reusing one makes two tests indistinguishable in the mask.
    ''' </summary>
    Public Const TTP_COMPRESSION As Integer = &H1
    Public Const TTP_RESOLUTION As Integer = &H2
    Public Const TTP_DIMENSION As Integer = &H4
    Public Const TTP_IMAGEMISSING As Integer = &H8
    Public Const TTP_X937FORMAT As Integer = &H10
    Public Const TTP_DATATYPE As Integer = &H20
    Public Const TTP_MISSMATCH As Integer = &H40
    Public Const TTP_SUBFILE As Integer = &H80
    Public Const TTP_COMPRESSIONG4 As Integer = &H100
    Public Const TTP_MULTISTRIP As Integer = &H200
    Public Const TTP_RESOLUTION200 As Integer = &H400
    Public Const TTP_FILL As Integer = &H800
    Public Const TTP_ENDIAN As Integer = &H1000
    ''' <summary>
    ''' TTP_BW jumps from &amp;H1000 to &amp;H4000, leaving &amp;H2000 unassigned in this set.
    ''' </summary>
    Public Const TTP_BW As Integer = &H4000
    ''' <summary>
    ''' Written without a type suffix, &amp;H8000 is the Integer 32768 and not a negative Short, so
    ''' it stays a positive single bit like its neighbours.
    ''' </summary>
    Public Const TTP_TAGSMISSING As Integer = &H8000
    Public Const TTP_ORIENTATION As Integer = &H10000
    Public Const TTP_COMPRESSEDSIZE As Integer = &H20000
    Public Const TTP_TIFFOPTIONS As Integer = &H40000
    Public Const TTP_NOTTIFF As Integer = &H80000
    Public Const TTP_NOTEOFB As Integer = &H100000
    Public Const TTP_PHOTOINTERP As Integer = &H200000
    Public Const TTP_DECOMPRESSION As Integer = &H400000
    Public Const TTP_DECOMPSUCCESS As Integer = &H800000
    Public Const TTP_MICRMISMATCH As Integer = &H1000000
    Public Const TTP_PRINTREADYTEST As Integer = &H2000000
    Public Const TTP_EXCHANGENOTBALANCED As Integer = &H4000000
    Public Const TTP_DARKNESS As Integer = &H8000000
    Public Const TTP_FILETYPE As Integer = &H10000000
    ''' <summary>
    ''' &amp;H20000000 is bit 29, the highest here; bits 30 and 31 are still free, though setting
    ''' bit 31 would make the Integer mask negative.
    ''' </summary>
    Public Const TTP_PRIVATETAGS As Integer = &H20000000
    'Image Quality Analysis UCD Tests
    Public Const TTP_IQAIMAGESKEW As Integer = &H100
    Public Const TTP_IQASPOTNOISE As Integer = &H200
    Public Const TTP_IQATURNEDCORNERS As Integer = &H400

    ''' <summary>
    ''' A separate five-bit set for AMP options, numbered from &amp;H1 independently of the TTP
    ''' bits; AMPLOWSPEEDENABLE Or AMPMICRMATCHENABLE is &amp;H11, and each option is tested with
    ''' And.
    ''' </summary>
    Public Const AMPLOWSPEEDENABLE As Integer = &H1
    Public Const AMPTESTREPORTCORRECTENABLE As Integer = &H2
    Public Const AMPIQATESTREPORTENABLE As Integer = &H4
    Public Const AMPIQATESTREPORTCORRECTENABLE As Integer = &H8
    Public Const AMPMICRMATCHENABLE As Integer = &H10
 
    ''' <summary>
    ''' Unlike the flags above, these are sequential codes compared for equality one at a time;
    ''' combining them with Or yields a different code (UCD187 Or UCDFRB is 3, which equals
    ''' UCDViewPointe). No code is 0, so an Integer left at its default matches none of them.
    ''' </summary>
    Public Const UCD187 As Integer = 1
    Public Const UCDFRB As Integer = 2
    Public Const UCDViewPointe As Integer = 3
    Public Const UCDEndpoint As Integer = 4
    Public Const UCDSVPCO As Integer = 5
    Public Const DSTU_X937_2003 As Integer = 6
    Public Const Wachovia_DSTU_X937with61 As Integer = 7
    Public Const Wachovia_DSTU_X937without61 As Integer = 8
    Public Const X9_100_180_2006 As Integer = 9
    Public Const Canadian_X9_100_180_2006 As Integer = 10
    Public Const Wells_Fargo_936 As Integer = 11

    ''' <summary>
    ''' Plain String fields start as Nothing until something assigns them.
    ''' </summary>
    Private g_strAppName As String
    Private g_strVersionNumber As String
    Private g_strEditionStyle As String

    ''' <summary>
    ''' g_DataDirty starts False and g_FileName starts as Nothing.
    ''' </summary>
    Private g_DataDirty As Boolean
    Private g_FileName As String
    ''' <summary>
    ''' Declared with no bounds, the array is Nothing until assigned or ReDim'd, so UBound or a For
    ''' Each over it before then throws.
    ''' </summary>
    Private g_strInputFilenames() As String

    ''' <summary>
    ''' These references start as Nothing, and any member call through one before it is assigned
    ''' throws NullReferenceException. x9qobj is typed by interface, so it can hold any object that
    ''' implements IX9qLib.
    ''' </summary>
    Private x9qobj As MelsaRia.X9Lib.IX9qLib
    Private VBG As vbax9globals
    Private FIO As VBAX9FileIO
    Private CLM As CommandLineMode
    Private XMLPDF As XMLtoPDF

    ''' <summary>
    ''' Starts at 0 like every Integer field here.
    ''' </summary>
    Private g_nSaveINIFlag As Integer

    ''' <summary>
    ''' The ACT_ values are distinct codes rather than bits. ACT_NONE is 0, which matches the
    ''' default of an Integer field, so a new form reads as having no operation under way until
    ''' another code is assigned.
    ''' </summary>
    Public Const ACT_NONE As Integer = 0
    Public Const ACT_QUALIFY As Integer = 1
    Public Const ACT_CORRECT As Integer = 2
    Public Const ACT_CONVERT As Integer = 3
    Public Const ACT_ANALYSIS As Integer = 4
    Public Const ACT_CORRECTMICR As Integer = 5
    ''' <summary>
    ''' g_nAbortApplication is an Integer rather than a Boolean and also starts at 0.
    ''' </summary>
    Private g_nActiveOperation As Integer
    Private g_nAbortApplication As Integer

    Private g_nActiveQualifierResult As Integer
    ''' <summary>
    ''' CORRECT_NONE is 0 as well, so a correction field that is never assigned compares equal to
    ''' it.
    ''' </summary>
    Public Const CORRECT_NONE As Integer = 0
    Public Const CORRECT_SUBSET As Integer = 1
    Public Const CORRECT_ALL As Integer = 2
    Public Const CORRECT_MICR As Integer = 3
    ''' <summary>
    ''' Each result is a separate Integer starting at 0, so one operation's result is kept apart
    ''' from another's.
    ''' </summary>
    Private g_nActiveCorrectorResult As Integer
    Private g_nActiveCorrectTIFFResult As Integer
    Private g_nActiveConversionResult As Integer
    Private g_nActiveAnalysisResult As Integer

    ''' <summary>
    ''' Source and destination use 1 and 2, so a value of 0 matches neither.
    ''' </summary>
    Public Const ACTIVE_ANALYSIS_SOURCE As Integer = 1
    Public Const ACTIVE_ANALYSIS_DEST As Integer = 2

    ''' <summary>
    ''' The counters start at 0 and the filename field starts as Nothing.
    ''' </summary>
    Private g_nLastNonConformingCount As Integer
    Private g_nCorrectorDeletedItemResult As Integer
    Private g_strCorrectorDeletedItemFilename As String
    ''' <summary>
    ''' The license values are ordinary mutable Integers, not constants, so their bit values come
    ''' from assignments at run time rather than from this declaration, and all read as 0 until
    ''' then.
    ''' </summary>
    Private g_nActiveLicenseFlag As Integer
    Private g_nAMPLibLicenseFlag As Integer
    Private g_nActiveHelpEnable As Integer
    Private E13BLicenseBit As Integer
    Private ServerLicenseBit As Integer
    Private Speed3LicenseBit As Integer
    Private Speed4LicenseBit As Integer
    Private Speed5LicenseBit As Integer
    Private ImageRepairLicenseBit As Integer
    Private MICRVerifyLicenseBit As Integer
    Private FieldParseLicenseBit As Integer

    Private AMPLibLicenseBit As Integer
    Private X9TIFFQualifierLicenseBit As Integer
    Private g_nAMPLicenseBits As Integer
    ''' <summary>
    ''' The availability strings are Nothing until assigned.
    ''' </summary>
    Private g_strAX9LibLicenseAvailability As String
    Private g_strAMPLibLicenseAvailability As String

    ''' <summary>
    ''' Each dialog field holds no dialog until one is created and assigned, and calling ShowDialog
    ''' through it before then throws.
    ''' </summary>
    Private g_ofdSelectSourceDialog As OpenFileDialog
    Private g_sfdSelectCorrectorDialog As SaveFileDialog
    Private g_sfdSelectCorrectorMicrDialog As SaveFileDialog
    ''' <summary>
    ''' Both names are String. The As clause applies to every name in the list.
    ''' </summary>
    Private g_strINIDirectory, g_strINIFilename As String
    Private g_SavePresetDialog As SaveFileDialog
    Private g_LoadPresetDialog As OpenFileDialog
    Private g_ofdTIFFCorrectSelectSource As OpenFileDialog
    Private g_sfdTIFFCorrectSelectDest As SaveFileDialog
    Private g_fbdTIFFCorrectSelectSourceDir As FolderBrowserDialog
    Private g_fbdTIFFCorrectSelectDestDir As FolderBrowserDialog
    ''' <summary>
    ''' These two are Public, unlike the surrounding Private fields, so code outside the class can
    ''' read or set them; both start at 0.
    ''' </summary>
    Public g_nTIFFCorrectDirEnable As Integer
    Public g_nUCDAnalysis_UseCommandLine As Integer

    ''' <summary>
    ''' Friend makes each control reachable from any code in the same assembly, and WithEvents lets
    ''' methods bind to it with a Handles clause. Assigning a new control to one of these fields
    ''' moves the Handles-bound handlers from the old object to the new one.
    ''' </summary>
    Friend WithEvents B_OpDecompression As System.Windows.Forms.CheckBox
    Friend WithEvents B_RepairImages As System.Windows.Forms.CheckBox
    Friend WithEvents T_MaxImageSize As System.Windows.Forms.TextBox
    Friend WithEvents T_RepairThresh As System.Windows.Forms.TextBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents B_OpMICRMismatch As System.Windows.Forms.CheckBox
    Friend WithEvents MenuPresetMICRMatch As System.Windows.Forms.MenuItem
    Friend WithEvents MenuPresetIQA As System.Windows.Forms.MenuItem
    Friend WithEvents B_OpImageDarkness As System.Windows.Forms.CheckBox
    Friend WithEvents ImageDarkness As System.Windows.Forms.GroupBox
    Friend WithEvents T_DarkMaxBack As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents T_DarkMinBack As System.Windows.Forms.TextBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents T_DarkMaxFront As System.Windows.Forms.TextBox
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents T_DarkMinFront As System.Windows.Forms.TextBox
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents MenuVAnalysis As System.Windows.Forms.MenuItem
    Friend WithEvents MenuViewAnalysis As System.Windows.Forms.MenuItem
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents B_OpBalance As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents B_OpType As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents B_OpPrintReady As System.Windows.Forms.CheckBox
    Friend WithEvents B_OpSubFile As System.Windows.Forms.CheckBox
    Friend WithEvents B_OPTIFFOptions As System.Windows.Forms.CheckBox
    Friend WithEvents B_OpMissingTags As System.Windows.Forms.CheckBox
    Friend WithEvents B_OpEndianDir As System.Windows.Forms.CheckBox
    Friend WithEvents B_OpRes200dpi As System.Windows.Forms.CheckBox
    Friend WithEvents B_OpNotTIFF As System.Windows.Forms.CheckBox
    Friend WithEvents B_OpMissingImage As System.Windows.Forms.CheckBox
    Friend WithEvents B_OpValidEOFB As System.Windows.Forms.CheckBox
    Friend WithEvents B_OpX937Format As System.Windows.Forms.CheckBox
    Friend WithEvents B_OpResolution As System.Windows.Forms.CheckBox
    Friend WithEvents B_OpCompG4 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents B_OpPhotoInterp As System.Windows.Forms.CheckBox
    Friend WithEvents B_OpOrientation As System.Windows.Forms.CheckBox
    Friend WithEvents B_OpMultipleStrips As System.Windows.Forms.CheckBox
    Friend WithEvents B_OpFillOrder As System.Windows.Forms.CheckBox
    Friend WithEvents TabMICR As System.Windows.Forms.TabPage
    Friend WithEvents MICRMatchConf As System.Windows.Forms.GroupBox
    Friend WithEvents T_ConfMinAmount As System.Windows.Forms.TextBox
    Friend WithEvents T_ConfMinOnUs As System.Windows.Forms.TextBox
    Friend WithEvents T_ConfMinRoute As System.Windows.Forms.TextBox
    Friend WithEvents T_ConfMinAuxOnUs As System.Windows.Forms.TextBox
    Friend WithEvents T_MMCMinAmount As System.Windows.Forms.Label
    Friend WithEvents T_MMCMinOnUs As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents FileCharacterType As System.Windows.Forms.GroupBox
    Friend WithEvents FileByteOrder As System.Windows.Forms.GroupBox
    Friend WithEvents FCT_EBCDIC As System.Windows.Forms.RadioButton
    Friend WithEvents FCT_ASCII As System.Windows.Forms.RadioButton
    Friend WithEvents FCT_Unspecified As System.Windows.Forms.RadioButton
    Friend WithEvents FBO_Motorola As System.Windows.Forms.RadioButton
    Friend WithEvents FBO_Intel As System.Windows.Forms.RadioButton
    Friend WithEvents FBO_Unspecified As System.Windows.Forms.RadioButton
    Friend WithEvents MenuPresetBalance As System.Windows.Forms.MenuItem
    Friend WithEvents MenuPresetIQAECCHO As System.Windows.Forms.MenuItem
    Friend WithEvents B_OpCorners As System.Windows.Forms.CheckBox
    Friend WithEvents B_OpImageSkew As System.Windows.Forms.CheckBox
    Friend WithEvents B_OpSpotNoise As System.Windows.Forms.CheckBox
    Friend WithEvents FrontTornCorner As System.Windows.Forms.GroupBox
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents T_FTCLowerLeft As System.Windows.Forms.TextBox
    Friend WithEvents T_FTCUpperLeft As System.Windows.Forms.TextBox
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents T_FTCLowerRight As System.Windows.Forms.TextBox
    Friend WithEvents T_FTCUpperRight As System.Windows.Forms.TextBox
    Friend WithEvents Label57 As System.Windows.Forms.Label
    Friend WithEvents GroupBox14 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox15 As System.Windows.Forms.GroupBox
    Friend WithEvents Label63 As System.Windows.Forms.Label
    Friend WithEvents Label62 As System.Windows.Forms.Label
    Friend WithEvents T_BackSkew As System.Windows.Forms.TextBox
    Friend WithEvents T_FrontSkew As System.Windows.Forms.TextBox
    Friend WithEvents T_SpotBackDensity As System.Windows.Forms.TextBox
    Friend WithEvents Label67 As System.Windows.Forms.Label
    Friend WithEvents Label68 As System.Windows.Forms.Label
    Friend WithEvents T_SpotBackHeight As System.Windows.Forms.TextBox
    Friend WithEvents T_SpotBackWidth As System.Windows.Forms.TextBox
    Friend WithEvents Label69 As System.Windows.Forms.Label
    Friend WithEvents T_SpotFrontDensity As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents T_DimMaxHeight As System.Windows.Forms.TextBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents T_DimMinHeight As System.Windows.Forms.TextBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents T_DimMaxWidth As System.Windows.Forms.TextBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents T_DimMinWidth As System.Windows.Forms.TextBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents B_DepositSlipAsPCSize As System.Windows.Forms.CheckBox
    Friend WithEvents Label92 As System.Windows.Forms.Label
    Friend WithEvents Label91 As System.Windows.Forms.Label
    Friend WithEvents Label93 As System.Windows.Forms.Label
    Friend WithEvents MenuPresetOldFRB As System.Windows.Forms.MenuItem
    Friend WithEvents B_OpIRDMicrMismatch As System.Windows.Forms.CheckBox
    Friend WithEvents B_OpPrivateTags As System.Windows.Forms.CheckBox
    Friend WithEvents MenuViewReportXML As System.Windows.Forms.MenuItem
    Friend WithEvents MenuViewReportPDF As System.Windows.Forms.MenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents B_TestAllItems As System.Windows.Forms.CheckBox
    Friend WithEvents T_MinMicrConfidence As System.Windows.Forms.TextBox
    Friend WithEvents Label99 As System.Windows.Forms.Label
    Friend WithEvents B_TestMicrUpsideDown As System.Windows.Forms.CheckBox
    Friend WithEvents MenuPresetPersonalCheck As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSetupFolderFileDefault As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSetupViewerApplications As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSetupDebugLog As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuEnableDebugLog As System.Windows.Forms.MenuItem
    Friend WithEvents MenuDisableDebugLog As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuViewDebugLog As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSetupCleanWorkingDir As System.Windows.Forms.MenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents MainX9QTab As System.Windows.Forms.TabControl
    Friend WithEvents TestTab As System.Windows.Forms.TabPage
    Friend WithEvents UCDTab As System.Windows.Forms.TabPage
    Friend WithEvents TIFFTab As System.Windows.Forms.TabPage
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents B_AnalyzeSource As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents C_AnalyzerICLFormat As System.Windows.Forms.ComboBox
    Friend WithEvents Label101 As System.Windows.Forms.Label
    Friend WithEvents B_SourceConvertToUCD As System.Windows.Forms.Button
    Friend WithEvents T_SourceConvertToUCD As System.Windows.Forms.TextBox
    Friend WithEvents Label100 As System.Windows.Forms.Label
    Friend WithEvents B_ConvertToUCD As System.Windows.Forms.Button
    Friend WithEvents B_DestinationConvertToUCD As System.Windows.Forms.Button
    Friend WithEvents T_DestinationConvertToUCD As System.Windows.Forms.TextBox
    Friend WithEvents SourceTIFFCorrectPath As System.Windows.Forms.Button
    Friend WithEvents B_TIFFCorrectSingleFile As System.Windows.Forms.CheckBox
    Friend WithEvents B_TIFFCorrectRepairImages As System.Windows.Forms.CheckBox
    Friend WithEvents Label96 As System.Windows.Forms.Label
    Friend WithEvents TIFFCorrectFiles As System.Windows.Forms.Button
    Friend WithEvents DestTIFFCorrectPath As System.Windows.Forms.Button
    Friend WithEvents T_TIFFCorrectorDest As System.Windows.Forms.TextBox
    Friend WithEvents T_TIFFCorrectorSource As System.Windows.Forms.TextBox
    Friend WithEvents Label94 As System.Windows.Forms.Label
    Friend WithEvents Label95 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents B_AnalyzeDestination As System.Windows.Forms.Button
    Friend WithEvents CB_OpenAnalysis As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents MenuViewICLFormat As System.Windows.Forms.MenuItem
    Friend WithEvents MenuClearDebugLog As System.Windows.Forms.MenuItem
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents CorrectorGoBadChar As System.Windows.Forms.Button
    Friend WithEvents T_DestRec68Version As System.Windows.Forms.TextBox
    Friend WithEvents T_SourceRec68Version As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents MenuPresetBadCharacters As System.Windows.Forms.MenuItem
    Friend WithEvents B_OpBadChars As System.Windows.Forms.CheckBox
    Friend WithEvents MenuPresetOriginallyPaper As System.Windows.Forms.MenuItem
    Friend WithEvents T_MinRCCThreshold As System.Windows.Forms.TextBox
    Friend WithEvents Label97 As System.Windows.Forms.Label
    Friend WithEvents TabCorrectMICR As System.Windows.Forms.TabPage
    Friend WithEvents Label102 As System.Windows.Forms.Label
    Friend WithEvents DestinationCorrectMicrFile As System.Windows.Forms.Button
    Friend WithEvents T_CorrectMicrDest As System.Windows.Forms.TextBox
    Friend WithEvents Label104 As System.Windows.Forms.Label
    Friend WithEvents CorrectorMicrGo As System.Windows.Forms.Button
    ''' <summary>
    ''' T_Filename is a ComboBox, not a TextBox like the other T_ fields, so it carries an item list
    ''' as well as editable text.
    ''' </summary>
    Friend WithEvents T_Filename As System.Windows.Forms.ComboBox
    Friend WithEvents MenuMMArchive As System.Windows.Forms.MenuItem
#Region " Windows Form Designer generated code "

    Friend WithEvents T_DestinationFile As System.Windows.Forms.TextBox
    Friend WithEvents TabCorrectorSetup As System.Windows.Forms.TabPage
    ''' <summary>
    ''' components is Nothing until a container is created and assigned.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TabQuality As System.Windows.Forms.TabPage
    Friend WithEvents ImageCompSize As System.Windows.Forms.GroupBox
    Friend WithEvents T_CompMaxBackSize As System.Windows.Forms.TextBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents T_CompMinBackSize As System.Windows.Forms.TextBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents T_CompMaxFrontSize As System.Windows.Forms.TextBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents T_CompMinFrontSize As System.Windows.Forms.TextBox
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents TabTIFF As System.Windows.Forms.TabPage
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    ''' <summary>
    ''' MainMenu and MenuItem are the older Windows Forms menu classes, and a MainMenu appears on
    ''' the form only once it is assigned to the form's Menu property.
    ''' </summary>
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuFile As System.Windows.Forms.MenuItem
    Friend WithEvents MenuQPresets As System.Windows.Forms.MenuItem
    Friend WithEvents MenuHelp As System.Windows.Forms.MenuItem
#End Region

    ''' <summary>
    ''' The empty body is replaced by the native export of the same name, which is why the method
    ''' must be Shared. The delegate passed in is marshaled as a function pointer, so it must stay
    ''' referenced from managed code, such as a field, for as long as the native side may call it;
    ''' otherwise the garbage collector can reclaim it and the next callback fails. With
    ''' SetLastError, Marshal.GetLastWin32Error reads the native error code after the call.
    ''' </summary>
    <DllImport("AX9LIB.DLL", SetLastError:=True, ExactSpelling:=True)> _
    Public Shared Function ax9SetVBCallback(ByVal x As ProgressCallBack) As Integer
    End Function

    ''' <summary>
    ''' The library name has no extension, and the runtime adds .dll when loading it. The function
    ''' takes no strings, so the CharSet setting has no effect on its marshaling, and the flags
    ''' argument is passed as the value of ThemeAppProperties.
    ''' </summary>
    <DllImport("uxtheme", SetLastError:=True, CharSet:=CharSet.Auto)> _
    Public Shared Sub SetThemeAppProperties(ByVal props As ThemeAppProperties)
    End Sub


    ''' <summary>
    ''' ExactSpelling with Unicode binds to the export named exactly SetWindowTheme, which takes
    ''' only wide strings. The Integer result is an HRESULT, where 0 means success and negative
    ''' values are failures. Reading a control's Handle to pass as hWnd creates the window if it
    ''' does not exist yet, and passing Nothing for either string sends a null pointer.
    ''' </summary>
    <DllImport("uxtheme.dll", CharSet:=CharSet.Unicode, ExactSpelling:=True)> _
    Public Shared Function SetWindowTheme(ByVal hWnd As IntPtr, ByVal pszSubAppName As String, ByVal pszSubIdList As String) As Integer
    End Function

    ''' <summary>
    ''' Dim at class level declares Private fields shared by all members of this form instance.
    ''' Dividing the two Integer counters with / yields a Double, so 25 / 200 gives 0.125 while \
    ''' would truncate it to 0. With a total of 0, / gives Infinity or NaN instead of raising an
    ''' error.
    ''' </summary>
    Dim nGlobalCurrentItem As Integer
    Dim nGlobalTotalItems As Integer
    Dim dblPercentComplete As Double

    ''' <summary>
    ''' One As clause applies to all four names, so each is a String field that starts as Nothing.
    ''' </summary>
    Dim szTotalItems, szCurrentItem, szFinal, szPercent As String


End Class
