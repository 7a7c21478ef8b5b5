Option Explicit On 

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.MenuFile = New System.Windows.Forms.MenuItem()
        Me.MenuSourceFile = New System.Windows.Forms.MenuItem()
        Me.MenuItem13 = New System.Windows.Forms.MenuItem()
        Me.MenuDestFile = New System.Windows.Forms.MenuItem()
        Me.MenuItem15 = New System.Windows.Forms.MenuItem()
        Me.MenuWorkingDir = New System.Windows.Forms.MenuItem()
        Me.MenuResultsDir = New System.Windows.Forms.MenuItem()
        Me.MenuItem7 = New System.Windows.Forms.MenuItem()
        Me.MenuLoadSettings = New System.Windows.Forms.MenuItem()
        Me.MenuSaveSettings = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.MenuClearList = New System.Windows.Forms.MenuItem()
        Me.MenuItem16 = New System.Windows.Forms.MenuItem()
        Me.MenuAbortOp = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.ExitApp = New System.Windows.Forms.MenuItem()
        Me.MenuQPresets = New System.Windows.Forms.MenuItem()
        Me.MenuPresetFRB = New System.Windows.Forms.MenuItem()
        Me.MenuPresetOldFRB = New System.Windows.Forms.MenuItem()
        Me.MenuPresetMajorBank = New System.Windows.Forms.MenuItem()
        Me.MenuPresetX9 = New System.Windows.Forms.MenuItem()
        Me.MenuPresetPrintCompatible = New System.Windows.Forms.MenuItem()
        Me.MenuPresetIQA = New System.Windows.Forms.MenuItem()
        Me.MenuPresetIQAECCHO = New System.Windows.Forms.MenuItem()
        Me.MenuPresetPersonalCheck = New System.Windows.Forms.MenuItem()
        Me.MenuPresetMICRMatch = New System.Windows.Forms.MenuItem()
        Me.MenuMMArchive = New System.Windows.Forms.MenuItem()
        Me.MenuPresetBalance = New System.Windows.Forms.MenuItem()
        Me.MenuPresetBadCharacters = New System.Windows.Forms.MenuItem()
        Me.MenuPresetOriginallyPaper = New System.Windows.Forms.MenuItem()
        Me.MenuPresetCustom = New System.Windows.Forms.MenuItem()
        Me.MenuVDetails = New System.Windows.Forms.MenuItem()
        Me.MenuViewSummary = New System.Windows.Forms.MenuItem()
        Me.MenuViewReport = New System.Windows.Forms.MenuItem()
        Me.MenuViewReportXML = New System.Windows.Forms.MenuItem()
        Me.MenuViewReportPDF = New System.Windows.Forms.MenuItem()
        Me.MenuViewSuspects = New System.Windows.Forms.MenuItem()
        Me.MenuViewPickList = New System.Windows.Forms.MenuItem()
        Me.MenuViewLog = New System.Windows.Forms.MenuItem()
        Me.MenuItem11 = New System.Windows.Forms.MenuItem()
        Me.MenuViewSource = New System.Windows.Forms.MenuItem()
        Me.MenuViewDest = New System.Windows.Forms.MenuItem()
        Me.MenuVAnalysis = New System.Windows.Forms.MenuItem()
        Me.MenuViewAnalysis = New System.Windows.Forms.MenuItem()
        Me.MenuViewICLFormat = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MenuSetupFolderFileDefault = New System.Windows.Forms.MenuItem()
        Me.MenuSetupViewerApplications = New System.Windows.Forms.MenuItem()
        Me.MenuSetupCleanWorkingDir = New System.Windows.Forms.MenuItem()
        Me.MenuItem6 = New System.Windows.Forms.MenuItem()
        Me.MenuSetupDebugLog = New System.Windows.Forms.MenuItem()
        Me.MenuEnableDebugLog = New System.Windows.Forms.MenuItem()
        Me.MenuDisableDebugLog = New System.Windows.Forms.MenuItem()
        Me.MenuItem14 = New System.Windows.Forms.MenuItem()
        Me.MenuViewDebugLog = New System.Windows.Forms.MenuItem()
        Me.MenuClearDebugLog = New System.Windows.Forms.MenuItem()
        Me.MenuHelp = New System.Windows.Forms.MenuItem()
        Me.MenuHelpContents = New System.Windows.Forms.MenuItem()
        Me.MenuHelpIndex = New System.Windows.Forms.MenuItem()
        Me.MenuHelpSearch = New System.Windows.Forms.MenuItem()
        Me.MenuItem8 = New System.Windows.Forms.MenuItem()
        Me.AboutDialog = New System.Windows.Forms.MenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.B_OpPrivateTags = New System.Windows.Forms.CheckBox()
        Me.B_OpPrintReady = New System.Windows.Forms.CheckBox()
        Me.B_OpSubFile = New System.Windows.Forms.CheckBox()
        Me.B_OPTIFFOptions = New System.Windows.Forms.CheckBox()
        Me.B_OpMissingTags = New System.Windows.Forms.CheckBox()
        Me.B_OpEndianDir = New System.Windows.Forms.CheckBox()
        Me.B_OpRes200dpi = New System.Windows.Forms.CheckBox()
        Me.B_OpBW = New System.Windows.Forms.CheckBox()
        Me.B_OpDataMismatch = New System.Windows.Forms.CheckBox()
        Me.B_OpWrongDataType = New System.Windows.Forms.CheckBox()
        Me.B_OpNotTIFF = New System.Windows.Forms.CheckBox()
        Me.B_OpMissingImage = New System.Windows.Forms.CheckBox()
        Me.B_OpValidEOFB = New System.Windows.Forms.CheckBox()
        Me.B_OpX937Format = New System.Windows.Forms.CheckBox()
        Me.B_OpResolution = New System.Windows.Forms.CheckBox()
        Me.B_OpCompG4 = New System.Windows.Forms.CheckBox()
        Me.B_OpPhotoInterp = New System.Windows.Forms.CheckBox()
        Me.B_OpOrientation = New System.Windows.Forms.CheckBox()
        Me.B_OpMultipleStrips = New System.Windows.Forms.CheckBox()
        Me.B_OpFillOrder = New System.Windows.Forms.CheckBox()
        Me.B_OpIRDMicrMismatch = New System.Windows.Forms.CheckBox()
        Me.B_OpMICRMismatch = New System.Windows.Forms.CheckBox()
        Me.B_OpType = New System.Windows.Forms.CheckBox()
        Me.B_OpBalance = New System.Windows.Forms.CheckBox()
        Me.B_OpCorners = New System.Windows.Forms.CheckBox()
        Me.B_OpImageSkew = New System.Windows.Forms.CheckBox()
        Me.B_OpSpotNoise = New System.Windows.Forms.CheckBox()
        Me.B_OpImageDarkness = New System.Windows.Forms.CheckBox()
        Me.B_OpDecompression = New System.Windows.Forms.CheckBox()
        Me.B_OpDimensions = New System.Windows.Forms.CheckBox()
        Me.B_OpCompSize = New System.Windows.Forms.CheckBox()
        Me.B_DepositSlipAsPCSize = New System.Windows.Forms.CheckBox()
        Me.B_TestMicrUpsideDown = New System.Windows.Forms.CheckBox()
        Me.B_TestAllItems = New System.Windows.Forms.CheckBox()
        Me.B_RepairImages = New System.Windows.Forms.CheckBox()
        Me.B_ConvertImages = New System.Windows.Forms.CheckBox()
        Me.B_TIFFCorrectSingleFile = New System.Windows.Forms.CheckBox()
        Me.B_TIFFCorrectRepairImages = New System.Windows.Forms.CheckBox()
        Me.B_OpBadChars = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.MainX9QTab = New System.Windows.Forms.TabControl()
        Me.TestTab = New System.Windows.Forms.TabPage()
        Me.T_Filename = New System.Windows.Forms.ComboBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.SourceFile = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabTIFF = New System.Windows.Forms.TabPage()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TabSize = New System.Windows.Forms.TabPage()
        Me.Label91 = New System.Windows.Forms.Label()
        Me.PersonalCheckSize = New System.Windows.Forms.GroupBox()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.GroupBox16 = New System.Windows.Forms.GroupBox()
        Me.TextBox19 = New System.Windows.Forms.TextBox()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.TextBox20 = New System.Windows.Forms.TextBox()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.TextBox21 = New System.Windows.Forms.TextBox()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.TextBox22 = New System.Windows.Forms.TextBox()
        Me.Label74 = New System.Windows.Forms.Label()
        Me.TextBox23 = New System.Windows.Forms.TextBox()
        Me.Label75 = New System.Windows.Forms.Label()
        Me.TextBox24 = New System.Windows.Forms.TextBox()
        Me.Label76 = New System.Windows.Forms.Label()
        Me.TextBox25 = New System.Windows.Forms.TextBox()
        Me.Label77 = New System.Windows.Forms.Label()
        Me.TextBox26 = New System.Windows.Forms.TextBox()
        Me.Label78 = New System.Windows.Forms.Label()
        Me.TextBox27 = New System.Windows.Forms.TextBox()
        Me.Label79 = New System.Windows.Forms.Label()
        Me.TextBox28 = New System.Windows.Forms.TextBox()
        Me.Label80 = New System.Windows.Forms.Label()
        Me.GroupBox17 = New System.Windows.Forms.GroupBox()
        Me.TextBox29 = New System.Windows.Forms.TextBox()
        Me.Label81 = New System.Windows.Forms.Label()
        Me.TextBox30 = New System.Windows.Forms.TextBox()
        Me.Label82 = New System.Windows.Forms.Label()
        Me.TextBox31 = New System.Windows.Forms.TextBox()
        Me.Label83 = New System.Windows.Forms.Label()
        Me.TextBox32 = New System.Windows.Forms.TextBox()
        Me.Label84 = New System.Windows.Forms.Label()
        Me.TextBox33 = New System.Windows.Forms.TextBox()
        Me.Label85 = New System.Windows.Forms.Label()
        Me.TextBox34 = New System.Windows.Forms.TextBox()
        Me.Label86 = New System.Windows.Forms.Label()
        Me.T_PCDimMaxHeight = New System.Windows.Forms.TextBox()
        Me.Label87 = New System.Windows.Forms.Label()
        Me.T_PCDimMinHeight = New System.Windows.Forms.TextBox()
        Me.Label88 = New System.Windows.Forms.Label()
        Me.T_PCDimMaxWidth = New System.Windows.Forms.TextBox()
        Me.Label89 = New System.Windows.Forms.Label()
        Me.T_PCDimMinWidth = New System.Windows.Forms.TextBox()
        Me.Label90 = New System.Windows.Forms.Label()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.TextBox17 = New System.Windows.Forms.TextBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.TextBox18 = New System.Windows.Forms.TextBox()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.T_DimMaxWidthDelta = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.T_DimMaxHeightDelta = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ImageDimensions = New System.Windows.Forms.GroupBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.TextBox7 = New System.Windows.Forms.TextBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.TextBox8 = New System.Windows.Forms.TextBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.TextBox9 = New System.Windows.Forms.TextBox()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.TextBox10 = New System.Windows.Forms.TextBox()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.TextBox11 = New System.Windows.Forms.TextBox()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.TextBox12 = New System.Windows.Forms.TextBox()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.TextBox13 = New System.Windows.Forms.TextBox()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.TextBox14 = New System.Windows.Forms.TextBox()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.TextBox15 = New System.Windows.Forms.TextBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.TextBox16 = New System.Windows.Forms.TextBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.T_DimMaxHeight = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.T_DimMinHeight = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.T_DimMaxWidth = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.T_DimMinWidth = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.TabQuality = New System.Windows.Forms.TabPage()
        Me.Label92 = New System.Windows.Forms.Label()
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.T_BackSkew = New System.Windows.Forms.TextBox()
        Me.T_FrontSkew = New System.Windows.Forms.TextBox()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.T_SpotBackDensity = New System.Windows.Forms.TextBox()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.T_SpotBackHeight = New System.Windows.Forms.TextBox()
        Me.T_SpotBackWidth = New System.Windows.Forms.TextBox()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.T_SpotFrontDensity = New System.Windows.Forms.TextBox()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.T_SpotFrontHeight = New System.Windows.Forms.TextBox()
        Me.T_SpotFrontWidth = New System.Windows.Forms.TextBox()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.FrontTornCorner = New System.Windows.Forms.GroupBox()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.T_BTCLowerRight = New System.Windows.Forms.TextBox()
        Me.T_BTCUpperRight = New System.Windows.Forms.TextBox()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.T_BTCLowerLeft = New System.Windows.Forms.TextBox()
        Me.T_BTCUpperLeft = New System.Windows.Forms.TextBox()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.T_FTCLowerRight = New System.Windows.Forms.TextBox()
        Me.T_FTCUpperRight = New System.Windows.Forms.TextBox()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.T_FTCLowerLeft = New System.Windows.Forms.TextBox()
        Me.T_FTCUpperLeft = New System.Windows.Forms.TextBox()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.ImageDarkness = New System.Windows.Forms.GroupBox()
        Me.T_DarkMaxBack = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.T_DarkMinBack = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.T_DarkMaxFront = New System.Windows.Forms.TextBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.T_DarkMinFront = New System.Windows.Forms.TextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.ImageCompSize = New System.Windows.Forms.GroupBox()
        Me.T_CompMaxBackSize = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.T_CompMinBackSize = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.T_CompMaxFrontSize = New System.Windows.Forms.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.T_CompMinFrontSize = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.TabMICR = New System.Windows.Forms.TabPage()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.T_MinRCCThreshold = New System.Windows.Forms.TextBox()
        Me.Label97 = New System.Windows.Forms.Label()
        Me.T_MinMicrConfidence = New System.Windows.Forms.TextBox()
        Me.Label99 = New System.Windows.Forms.Label()
        Me.Label93 = New System.Windows.Forms.Label()
        Me.FileCharacterType = New System.Windows.Forms.GroupBox()
        Me.FCT_EBCDIC = New System.Windows.Forms.RadioButton()
        Me.FCT_ASCII = New System.Windows.Forms.RadioButton()
        Me.FCT_Unspecified = New System.Windows.Forms.RadioButton()
        Me.FileByteOrder = New System.Windows.Forms.GroupBox()
        Me.FBO_Motorola = New System.Windows.Forms.RadioButton()
        Me.FBO_Intel = New System.Windows.Forms.RadioButton()
        Me.FBO_Unspecified = New System.Windows.Forms.RadioButton()
        Me.MICRMatchConf = New System.Windows.Forms.GroupBox()
        Me.T_ConfMinAmount = New System.Windows.Forms.TextBox()
        Me.T_ConfMinOnUs = New System.Windows.Forms.TextBox()
        Me.T_ConfMinRoute = New System.Windows.Forms.TextBox()
        Me.T_ConfMinAuxOnUs = New System.Windows.Forms.TextBox()
        Me.T_MMCMinAmount = New System.Windows.Forms.Label()
        Me.T_MMCMinOnUs = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.TabCorrectorSetup = New System.Windows.Forms.TabPage()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.CorrectorGoBadChar = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.CorrectorGoAll = New System.Windows.Forms.Button()
        Me.DestinationCorrectFile = New System.Windows.Forms.Button()
        Me.T_CorrectorDest = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.CorrectorGo = New System.Windows.Forms.Button()
        Me.TabCorrectMICR = New System.Windows.Forms.TabPage()
        Me.Label102 = New System.Windows.Forms.Label()
        Me.DestinationCorrectMicrFile = New System.Windows.Forms.Button()
        Me.T_CorrectMicrDest = New System.Windows.Forms.TextBox()
        Me.Label104 = New System.Windows.Forms.Label()
        Me.CorrectorMicrGo = New System.Windows.Forms.Button()
        Me.TabOutput = New System.Windows.Forms.TabPage()
        Me.T_DestRec68Version = New System.Windows.Forms.TextBox()
        Me.T_SourceRec68Version = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.T_MaxImageSize = New System.Windows.Forms.TextBox()
        Me.T_RepairThresh = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.T_DestRec61Version = New System.Windows.Forms.TextBox()
        Me.T_SourceRec61Version = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.C_TIFFByteOrder = New System.Windows.Forms.ComboBox()
        Me.C_ByteOrder = New System.Windows.Forms.ComboBox()
        Me.C_Encoding = New System.Windows.Forms.ComboBox()
        Me.T_QualifierStatus = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.QualifierGo = New System.Windows.Forms.Button()
        Me.UCDTab = New System.Windows.Forms.TabPage()
        Me.CB_OpenAnalysis = New System.Windows.Forms.CheckBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.B_AnalyzeDestination = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.B_AnalyzeSource = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.C_AnalyzerICLFormat = New System.Windows.Forms.ComboBox()
        Me.Label101 = New System.Windows.Forms.Label()
        Me.B_SourceConvertToUCD = New System.Windows.Forms.Button()
        Me.T_SourceConvertToUCD = New System.Windows.Forms.TextBox()
        Me.Label100 = New System.Windows.Forms.Label()
        Me.B_ConvertToUCD = New System.Windows.Forms.Button()
        Me.B_DestinationConvertToUCD = New System.Windows.Forms.Button()
        Me.T_DestinationConvertToUCD = New System.Windows.Forms.TextBox()
        Me.TIFFTab = New System.Windows.Forms.TabPage()
        Me.SourceTIFFCorrectPath = New System.Windows.Forms.Button()
        Me.Label96 = New System.Windows.Forms.Label()
        Me.TIFFCorrectFiles = New System.Windows.Forms.Button()
        Me.DestTIFFCorrectPath = New System.Windows.Forms.Button()
        Me.T_TIFFCorrectorDest = New System.Windows.Forms.TextBox()
        Me.T_TIFFCorrectorSource = New System.Windows.Forms.TextBox()
        Me.Label94 = New System.Windows.Forms.Label()
        Me.Label95 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.MainX9QTab.SuspendLayout()
        Me.TestTab.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabTIFF.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabSize.SuspendLayout()
        Me.PersonalCheckSize.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.GroupBox16.SuspendLayout()
        Me.GroupBox17.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.ImageDimensions.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.TabQuality.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        Me.FrontTornCorner.SuspendLayout()
        Me.ImageDarkness.SuspendLayout()
        Me.ImageCompSize.SuspendLayout()
        Me.TabMICR.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.FileCharacterType.SuspendLayout()
        Me.FileByteOrder.SuspendLayout()
        Me.MICRMatchConf.SuspendLayout()
        Me.TabCorrectorSetup.SuspendLayout()
        Me.TabCorrectMICR.SuspendLayout()
        Me.TabOutput.SuspendLayout()
        Me.UCDTab.SuspendLayout()
        Me.TIFFTab.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuFile, Me.MenuQPresets, Me.MenuVDetails, Me.MenuVAnalysis, Me.MenuItem1, Me.MenuHelp})
        '
        'MenuFile
        '
        Me.MenuFile.Index = 0
        Me.MenuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuSourceFile, Me.MenuItem13, Me.MenuDestFile, Me.MenuItem15, Me.MenuWorkingDir, Me.MenuResultsDir, Me.MenuItem7, Me.MenuLoadSettings, Me.MenuSaveSettings, Me.MenuItem3, Me.MenuClearList, Me.MenuItem16, Me.MenuAbortOp, Me.MenuItem2, Me.ExitApp})
        Me.MenuFile.Text = "File  "
        '
        'MenuSourceFile
        '
        Me.MenuSourceFile.Index = 0
        Me.MenuSourceFile.Text = "Select Source File ..."
        '
        'MenuItem13
        '
        Me.MenuItem13.Index = 1
        Me.MenuItem13.Text = "-"
        '
        'MenuDestFile
        '
        Me.MenuDestFile.Index = 2
        Me.MenuDestFile.Text = "Select Corrector Destination File ..."
        '
        'MenuItem15
        '
        Me.MenuItem15.Index = 3
        Me.MenuItem15.Text = "-"
        '
        'MenuWorkingDir
        '
        Me.MenuWorkingDir.Index = 4
        Me.MenuWorkingDir.Text = "Select Working Directory ..."
        '
        'MenuResultsDir
        '
        Me.MenuResultsDir.Index = 5
        Me.MenuResultsDir.Text = "Select Results Directory ..."
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 6
        Me.MenuItem7.Text = "-"
        '
        'MenuLoadSettings
        '
        Me.MenuLoadSettings.Index = 7
        Me.MenuLoadSettings.Text = "Load Custom Presets File ..."
        '
        'MenuSaveSettings
        '
        Me.MenuSaveSettings.Index = 8
        Me.MenuSaveSettings.Text = "Save Custom Presets File ..."
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 9
        Me.MenuItem3.Text = "-"
        '
        'MenuClearList
        '
        Me.MenuClearList.Index = 10
        Me.MenuClearList.Text = "Clear Custom Presets List"
        '
        'MenuItem16
        '
        Me.MenuItem16.Index = 11
        Me.MenuItem16.Text = "-"
        '
        'MenuAbortOp
        '
        Me.MenuAbortOp.Index = 12
        Me.MenuAbortOp.Text = "Cancel Current Operation"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 13
        Me.MenuItem2.Text = "-"
        '
        'ExitApp
        '
        Me.ExitApp.Index = 14
        Me.ExitApp.Text = "Exit"
        '
        'MenuQPresets
        '
        Me.MenuQPresets.Index = 1
        Me.MenuQPresets.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuPresetFRB, Me.MenuPresetOldFRB, Me.MenuPresetMajorBank, Me.MenuPresetX9, Me.MenuPresetPrintCompatible, Me.MenuPresetIQA, Me.MenuPresetIQAECCHO, Me.MenuPresetPersonalCheck, Me.MenuPresetMICRMatch, Me.MenuMMArchive, Me.MenuPresetBalance, Me.MenuPresetBadCharacters, Me.MenuPresetOriginallyPaper, Me.MenuPresetCustom})
        Me.MenuQPresets.Text = "Qualifier Presets"
        '
        'MenuPresetFRB
        '
        Me.MenuPresetFRB.Index = 0
        Me.MenuPresetFRB.Text = "Federal Reserve Bank"
        '
        'MenuPresetOldFRB
        '
        Me.MenuPresetOldFRB.Index = 1
        Me.MenuPresetOldFRB.Text = "FRB Pre-11/17/2008"
        '
        'MenuPresetMajorBank
        '
        Me.MenuPresetMajorBank.Index = 2
        Me.MenuPresetMajorBank.Text = "Major Bank Format "
        '
        'MenuPresetX9
        '
        Me.MenuPresetX9.Index = 3
        Me.MenuPresetX9.Text = "X9.100-181"
        '
        'MenuPresetPrintCompatible
        '
        Me.MenuPresetPrintCompatible.Index = 4
        Me.MenuPresetPrintCompatible.Text = "IRD Print "
        '
        'MenuPresetIQA
        '
        Me.MenuPresetIQA.Index = 5
        Me.MenuPresetIQA.Text = "Image Quality Assurance"
        '
        'MenuPresetIQAECCHO
        '
        Me.MenuPresetIQAECCHO.Index = 6
        Me.MenuPresetIQAECCHO.Text = "IQA ECCHO"
        '
        'MenuPresetPersonalCheck
        '
        Me.MenuPresetPersonalCheck.Index = 7
        Me.MenuPresetPersonalCheck.Text = "Personal Check"
        '
        'MenuPresetMICRMatch
        '
        Me.MenuPresetMICRMatch.Index = 8
        Me.MenuPresetMICRMatch.Text = "MICR Match"
        '
        'MenuMMArchive
        '
        Me.MenuMMArchive.Index = 9
        Me.MenuMMArchive.Text = "MICR Match Archive"
        '
        'MenuPresetBalance
        '
        Me.MenuPresetBalance.Index = 10
        Me.MenuPresetBalance.Text = "Balance"
        '
        'MenuPresetBadCharacters
        '
        Me.MenuPresetBadCharacters.Index = 11
        Me.MenuPresetBadCharacters.Text = "Bad Characters"
        '
        'MenuPresetOriginallyPaper
        '
        Me.MenuPresetOriginallyPaper.Index = 12
        Me.MenuPresetOriginallyPaper.Text = "Not Originally Paper"
        '
        'MenuPresetCustom
        '
        Me.MenuPresetCustom.Checked = True
        Me.MenuPresetCustom.Index = 13
        Me.MenuPresetCustom.Text = "Custom Format"
        '
        'MenuVDetails
        '
        Me.MenuVDetails.Index = 2
        Me.MenuVDetails.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuViewSummary, Me.MenuViewReport, Me.MenuViewSuspects, Me.MenuViewPickList, Me.MenuViewLog, Me.MenuItem11, Me.MenuViewSource, Me.MenuViewDest})
        Me.MenuVDetails.Text = "View Details"
        '
        'MenuViewSummary
        '
        Me.MenuViewSummary.Index = 0
        Me.MenuViewSummary.Text = "Summary"
        '
        'MenuViewReport
        '
        Me.MenuViewReport.Index = 1
        Me.MenuViewReport.MdiList = True
        Me.MenuViewReport.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuViewReportXML, Me.MenuViewReportPDF})
        Me.MenuViewReport.Text = "Report"
        '
        'MenuViewReportXML
        '
        Me.MenuViewReportXML.Index = 0
        Me.MenuViewReportXML.Text = "XML"
        '
        'MenuViewReportPDF
        '
        Me.MenuViewReportPDF.Index = 1
        Me.MenuViewReportPDF.Text = "PDF"
        '
        'MenuViewSuspects
        '
        Me.MenuViewSuspects.Index = 2
        Me.MenuViewSuspects.Text = "Non-Conforming Items"
        '
        'MenuViewPickList
        '
        Me.MenuViewPickList.Index = 3
        Me.MenuViewPickList.Text = "Pick List"
        '
        'MenuViewLog
        '
        Me.MenuViewLog.Index = 4
        Me.MenuViewLog.Text = "Log"
        '
        'MenuItem11
        '
        Me.MenuItem11.Index = 5
        Me.MenuItem11.Text = "-"
        '
        'MenuViewSource
        '
        Me.MenuViewSource.Index = 6
        Me.MenuViewSource.Text = "Source"
        '
        'MenuViewDest
        '
        Me.MenuViewDest.Index = 7
        Me.MenuViewDest.Text = "Destination"
        '
        'MenuVAnalysis
        '
        Me.MenuVAnalysis.Index = 3
        Me.MenuVAnalysis.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuViewAnalysis, Me.MenuViewICLFormat})
        Me.MenuVAnalysis.Text = "View Analysis"
        '
        'MenuViewAnalysis
        '
        Me.MenuViewAnalysis.Index = 0
        Me.MenuViewAnalysis.Text = "Image Sources"
        '
        'MenuViewICLFormat
        '
        Me.MenuViewICLFormat.Index = 1
        Me.MenuViewICLFormat.Text = "ICL Format"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 4
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuSetupFolderFileDefault, Me.MenuSetupViewerApplications, Me.MenuSetupCleanWorkingDir, Me.MenuItem6, Me.MenuSetupDebugLog})
        Me.MenuItem1.Text = "Setup"
        '
        'MenuSetupFolderFileDefault
        '
        Me.MenuSetupFolderFileDefault.Index = 0
        Me.MenuSetupFolderFileDefault.Text = "Folder and File Defaults"
        '
        'MenuSetupViewerApplications
        '
        Me.MenuSetupViewerApplications.Index = 1
        Me.MenuSetupViewerApplications.Text = "Viewer Applications"
        '
        'MenuSetupCleanWorkingDir
        '
        Me.MenuSetupCleanWorkingDir.Index = 2
        Me.MenuSetupCleanWorkingDir.Text = "Clean Working Directory"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 3
        Me.MenuItem6.Text = "-"
        '
        'MenuSetupDebugLog
        '
        Me.MenuSetupDebugLog.Index = 4
        Me.MenuSetupDebugLog.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuEnableDebugLog, Me.MenuDisableDebugLog, Me.MenuItem14, Me.MenuViewDebugLog, Me.MenuClearDebugLog})
        Me.MenuSetupDebugLog.Text = "Debug Trace Log File"
        '
        'MenuEnableDebugLog
        '
        Me.MenuEnableDebugLog.Index = 0
        Me.MenuEnableDebugLog.Text = "Enable"
        '
        'MenuDisableDebugLog
        '
        Me.MenuDisableDebugLog.Index = 1
        Me.MenuDisableDebugLog.Text = "Disable"
        '
        'MenuItem14
        '
        Me.MenuItem14.Index = 2
        Me.MenuItem14.Text = "-"
        '
        'MenuViewDebugLog
        '
        Me.MenuViewDebugLog.Index = 3
        Me.MenuViewDebugLog.Text = "View"
        '
        'MenuClearDebugLog
        '
        Me.MenuClearDebugLog.Index = 4
        Me.MenuClearDebugLog.Text = "Clear"
        '
        'MenuHelp
        '
        Me.MenuHelp.Index = 5
        Me.MenuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuHelpContents, Me.MenuHelpIndex, Me.MenuHelpSearch, Me.MenuItem8, Me.AboutDialog})
        Me.MenuHelp.Text = "Help"
        '
        'MenuHelpContents
        '
        Me.MenuHelpContents.Index = 0
        Me.MenuHelpContents.Text = "Contents"
        '
        'MenuHelpIndex
        '
        Me.MenuHelpIndex.Index = 1
        Me.MenuHelpIndex.Text = "Index"
        '
        'MenuHelpSearch
        '
        Me.MenuHelpSearch.Index = 2
        Me.MenuHelpSearch.Text = "Search"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 3
        Me.MenuItem8.Text = "-"
        '
        'AboutDialog
        '
        Me.AboutDialog.Index = 4
        Me.AboutDialog.Text = "About X9 Qualifier ..."
        '
        'B_OpPrivateTags
        '
        Me.B_OpPrivateTags.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OpPrivateTags.Location = New System.Drawing.Point(271, 139)
        Me.B_OpPrivateTags.Name = "B_OpPrivateTags"
        Me.B_OpPrivateTags.Size = New System.Drawing.Size(154, 24)
        Me.B_OpPrivateTags.TabIndex = 21
        Me.B_OpPrivateTags.Text = "ASCII/Private Tags"
        Me.ToolTip1.SetToolTip(Me.B_OpPrivateTags, "Removes custom formatted ASCII data")
        '
        'B_OpPrintReady
        '
        Me.B_OpPrintReady.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OpPrintReady.Location = New System.Drawing.Point(271, 159)
        Me.B_OpPrintReady.Name = "B_OpPrintReady"
        Me.B_OpPrintReady.Size = New System.Drawing.Size(125, 24)
        Me.B_OpPrintReady.TabIndex = 20
        Me.B_OpPrintReady.Text = "Print Ready"
        Me.ToolTip1.SetToolTip(Me.B_OpPrintReady, "Images missing or non-conforming")
        '
        'B_OpSubFile
        '
        Me.B_OpSubFile.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OpSubFile.Location = New System.Drawing.Point(271, 119)
        Me.B_OpSubFile.Name = "B_OpSubFile"
        Me.B_OpSubFile.Size = New System.Drawing.Size(125, 24)
        Me.B_OpSubFile.TabIndex = 19
        Me.B_OpSubFile.Text = "Subfile Type"
        Me.ToolTip1.SetToolTip(Me.B_OpSubFile, "SubFile type does not conform (tag 254) or multiple IFDs")
        '
        'B_OPTIFFOptions
        '
        Me.B_OPTIFFOptions.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OPTIFFOptions.Location = New System.Drawing.Point(271, 99)
        Me.B_OPTIFFOptions.Name = "B_OPTIFFOptions"
        Me.B_OPTIFFOptions.Size = New System.Drawing.Size(116, 24)
        Me.B_OPTIFFOptions.TabIndex = 18
        Me.B_OPTIFFOptions.Text = "TIFF Options"
        Me.ToolTip1.SetToolTip(Me.B_OPTIFFOptions, "Option set and not default value")
        '
        'B_OpMissingTags
        '
        Me.B_OpMissingTags.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OpMissingTags.Location = New System.Drawing.Point(271, 79)
        Me.B_OpMissingTags.Name = "B_OpMissingTags"
        Me.B_OpMissingTags.Size = New System.Drawing.Size(125, 24)
        Me.B_OpMissingTags.TabIndex = 17
        Me.B_OpMissingTags.Text = "Missing Tags"
        Me.ToolTip1.SetToolTip(Me.B_OpMissingTags, "Tag missing (tag 279)")
        '
        'B_OpEndianDir
        '
        Me.B_OpEndianDir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OpEndianDir.Location = New System.Drawing.Point(271, 59)
        Me.B_OpEndianDir.Name = "B_OpEndianDir"
        Me.B_OpEndianDir.Size = New System.Drawing.Size(125, 24)
        Me.B_OpEndianDir.TabIndex = 16
        Me.B_OpEndianDir.Text = "Endian Direction"
        Me.ToolTip1.SetToolTip(Me.B_OpEndianDir, "TIFF Byte Order is not Little Endian (Intel)")
        '
        'B_OpRes200dpi
        '
        Me.B_OpRes200dpi.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OpRes200dpi.Location = New System.Drawing.Point(271, 39)
        Me.B_OpRes200dpi.Name = "B_OpRes200dpi"
        Me.B_OpRes200dpi.Size = New System.Drawing.Size(125, 24)
        Me.B_OpRes200dpi.TabIndex = 14
        Me.B_OpRes200dpi.Text = "200/240 dpi"
        Me.ToolTip1.SetToolTip(Me.B_OpRes200dpi, "Resolution not 200/240 does not conform (tags 282,283)")
        '
        'B_OpBW
        '
        Me.B_OpBW.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OpBW.Location = New System.Drawing.Point(271, 19)
        Me.B_OpBW.Name = "B_OpBW"
        Me.B_OpBW.Size = New System.Drawing.Size(125, 24)
        Me.B_OpBW.TabIndex = 11
        Me.B_OpBW.Text = "Black and White"
        Me.ToolTip1.SetToolTip(Me.B_OpBW, "Image not b/w (tag 258)")
        '
        'B_OpDataMismatch
        '
        Me.B_OpDataMismatch.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OpDataMismatch.Location = New System.Drawing.Point(38, 159)
        Me.B_OpDataMismatch.Name = "B_OpDataMismatch"
        Me.B_OpDataMismatch.Size = New System.Drawing.Size(170, 24)
        Me.B_OpDataMismatch.TabIndex = 10
        Me.B_OpDataMismatch.Text = "TIFF General"
        Me.ToolTip1.SetToolTip(Me.B_OpDataMismatch, "General TIFF (lengths, tag order, tag value, tag dup)")
        '
        'B_OpWrongDataType
        '
        Me.B_OpWrongDataType.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OpWrongDataType.Location = New System.Drawing.Point(38, 139)
        Me.B_OpWrongDataType.Name = "B_OpWrongDataType"
        Me.B_OpWrongDataType.Size = New System.Drawing.Size(170, 24)
        Me.B_OpWrongDataType.TabIndex = 9
        Me.B_OpWrongDataType.Text = "TIFF Data Type "
        Me.ToolTip1.SetToolTip(Me.B_OpWrongDataType, "Signed Data Type or Invalid Count Found")
        '
        'B_OpNotTIFF
        '
        Me.B_OpNotTIFF.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OpNotTIFF.Location = New System.Drawing.Point(38, 119)
        Me.B_OpNotTIFF.Name = "B_OpNotTIFF"
        Me.B_OpNotTIFF.Size = New System.Drawing.Size(170, 24)
        Me.B_OpNotTIFF.TabIndex = 8
        Me.B_OpNotTIFF.Text = "Not TIFF"
        Me.ToolTip1.SetToolTip(Me.B_OpNotTIFF, "Not A TIFF Wrapper")
        '
        'B_OpMissingImage
        '
        Me.B_OpMissingImage.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OpMissingImage.Location = New System.Drawing.Point(38, 99)
        Me.B_OpMissingImage.Name = "B_OpMissingImage"
        Me.B_OpMissingImage.Size = New System.Drawing.Size(170, 24)
        Me.B_OpMissingImage.TabIndex = 7
        Me.B_OpMissingImage.Text = "Missing Image"
        Me.ToolTip1.SetToolTip(Me.B_OpMissingImage, "Image Missing")
        '
        'B_OpValidEOFB
        '
        Me.B_OpValidEOFB.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OpValidEOFB.Location = New System.Drawing.Point(38, 79)
        Me.B_OpValidEOFB.Name = "B_OpValidEOFB"
        Me.B_OpValidEOFB.Size = New System.Drawing.Size(170, 24)
        Me.B_OpValidEOFB.TabIndex = 6
        Me.B_OpValidEOFB.Text = "End of Facsimile Block"
        Me.ToolTip1.SetToolTip(Me.B_OpValidEOFB, "Nonstandard End of File format")
        '
        'B_OpX937Format
        '
        Me.B_OpX937Format.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OpX937Format.Location = New System.Drawing.Point(38, 59)
        Me.B_OpX937Format.Name = "B_OpX937Format"
        Me.B_OpX937Format.Size = New System.Drawing.Size(170, 24)
        Me.B_OpX937Format.TabIndex = 5
        Me.B_OpX937Format.Text = "X9.37 Format"
        Me.ToolTip1.SetToolTip(Me.B_OpX937Format, "X9.37 Compliance")
        '
        'B_OpResolution
        '
        Me.B_OpResolution.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OpResolution.Location = New System.Drawing.Point(38, 39)
        Me.B_OpResolution.Name = "B_OpResolution"
        Me.B_OpResolution.Size = New System.Drawing.Size(170, 24)
        Me.B_OpResolution.TabIndex = 4
        Me.B_OpResolution.Text = "Resolution"
        Me.ToolTip1.SetToolTip(Me.B_OpResolution, "Resolution Not Set")
        '
        'B_OpCompG4
        '
        Me.B_OpCompG4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OpCompG4.Location = New System.Drawing.Point(38, 19)
        Me.B_OpCompG4.Name = "B_OpCompG4"
        Me.B_OpCompG4.Size = New System.Drawing.Size(170, 24)
        Me.B_OpCompG4.TabIndex = 1
        Me.B_OpCompG4.Text = "Compression G4"
        Me.ToolTip1.SetToolTip(Me.B_OpCompG4, "Group 4 2d Compression Norm")
        '
        'B_OpPhotoInterp
        '
        Me.B_OpPhotoInterp.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OpPhotoInterp.Location = New System.Drawing.Point(38, 18)
        Me.B_OpPhotoInterp.Name = "B_OpPhotoInterp"
        Me.B_OpPhotoInterp.Size = New System.Drawing.Size(227, 24)
        Me.B_OpPhotoInterp.TabIndex = 18
        Me.B_OpPhotoInterp.Text = "Photometric Interpretation"
        Me.ToolTip1.SetToolTip(Me.B_OpPhotoInterp, "Photo interpretation does not conform (tag 262)")
        '
        'B_OpOrientation
        '
        Me.B_OpOrientation.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OpOrientation.Location = New System.Drawing.Point(271, 38)
        Me.B_OpOrientation.Name = "B_OpOrientation"
        Me.B_OpOrientation.Size = New System.Drawing.Size(154, 24)
        Me.B_OpOrientation.TabIndex = 17
        Me.B_OpOrientation.Text = "Orientation"
        Me.ToolTip1.SetToolTip(Me.B_OpOrientation, "Orientation does not conform (tag 274)")
        '
        'B_OpMultipleStrips
        '
        Me.B_OpMultipleStrips.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OpMultipleStrips.Location = New System.Drawing.Point(271, 18)
        Me.B_OpMultipleStrips.Name = "B_OpMultipleStrips"
        Me.B_OpMultipleStrips.Size = New System.Drawing.Size(119, 24)
        Me.B_OpMultipleStrips.TabIndex = 16
        Me.B_OpMultipleStrips.Text = "Multiple Strips"
        Me.ToolTip1.SetToolTip(Me.B_OpMultipleStrips, "Image Length (tag 257) or Rows/Strip (tag 278) does not conform")
        '
        'B_OpFillOrder
        '
        Me.B_OpFillOrder.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OpFillOrder.Location = New System.Drawing.Point(38, 38)
        Me.B_OpFillOrder.Name = "B_OpFillOrder"
        Me.B_OpFillOrder.Size = New System.Drawing.Size(227, 24)
        Me.B_OpFillOrder.TabIndex = 15
        Me.B_OpFillOrder.Text = "Fill Order"
        Me.ToolTip1.SetToolTip(Me.B_OpFillOrder, "Fill order does not conform (tag 266)")
        '
        'B_OpIRDMicrMismatch
        '
        Me.B_OpIRDMicrMismatch.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OpIRDMicrMismatch.Location = New System.Drawing.Point(12, 34)
        Me.B_OpIRDMicrMismatch.Name = "B_OpIRDMicrMismatch"
        Me.B_OpIRDMicrMismatch.Size = New System.Drawing.Size(139, 24)
        Me.B_OpIRDMicrMismatch.TabIndex = 6
        Me.B_OpIRDMicrMismatch.Text = "IRD Only"
        Me.ToolTip1.SetToolTip(Me.B_OpIRDMicrMismatch, "Match MICR in IRD check subimage")
        '
        'B_OpMICRMismatch
        '
        Me.B_OpMICRMismatch.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OpMICRMismatch.Location = New System.Drawing.Point(12, 14)
        Me.B_OpMICRMismatch.Name = "B_OpMICRMismatch"
        Me.B_OpMICRMismatch.Size = New System.Drawing.Size(139, 24)
        Me.B_OpMICRMismatch.TabIndex = 5
        Me.B_OpMICRMismatch.Text = "MICR Match"
        Me.ToolTip1.SetToolTip(Me.B_OpMICRMismatch, "Check item MICR data reads differently from X9.37 value")
        '
        'B_OpType
        '
        Me.B_OpType.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OpType.Location = New System.Drawing.Point(12, 14)
        Me.B_OpType.Name = "B_OpType"
        Me.B_OpType.Size = New System.Drawing.Size(57, 24)
        Me.B_OpType.TabIndex = 26
        Me.B_OpType.Text = "Type"
        Me.ToolTip1.SetToolTip(Me.B_OpType, "File Type Does Not Match")
        '
        'B_OpBalance
        '
        Me.B_OpBalance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OpBalance.Location = New System.Drawing.Point(75, 14)
        Me.B_OpBalance.Name = "B_OpBalance"
        Me.B_OpBalance.Size = New System.Drawing.Size(131, 24)
        Me.B_OpBalance.TabIndex = 25
        Me.B_OpBalance.Text = "Balance"
        Me.ToolTip1.SetToolTip(Me.B_OpBalance, "Sum of check item dollar amounts does not match X9.37 value")
        '
        'B_OpCorners
        '
        Me.B_OpCorners.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OpCorners.Location = New System.Drawing.Point(12, 139)
        Me.B_OpCorners.Name = "B_OpCorners"
        Me.B_OpCorners.Size = New System.Drawing.Size(140, 24)
        Me.B_OpCorners.TabIndex = 9
        Me.B_OpCorners.Text = "Turned Corners"
        Me.ToolTip1.SetToolTip(Me.B_OpCorners, "Torn, turned, or blackened corners")
        '
        'B_OpImageSkew
        '
        Me.B_OpImageSkew.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OpImageSkew.Location = New System.Drawing.Point(12, 119)
        Me.B_OpImageSkew.Name = "B_OpImageSkew"
        Me.B_OpImageSkew.Size = New System.Drawing.Size(140, 24)
        Me.B_OpImageSkew.TabIndex = 8
        Me.B_OpImageSkew.Text = "Skew"
        Me.ToolTip1.SetToolTip(Me.B_OpImageSkew, "Skew Out of Bounds")
        '
        'B_OpSpotNoise
        '
        Me.B_OpSpotNoise.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OpSpotNoise.Location = New System.Drawing.Point(12, 99)
        Me.B_OpSpotNoise.Name = "B_OpSpotNoise"
        Me.B_OpSpotNoise.Size = New System.Drawing.Size(140, 24)
        Me.B_OpSpotNoise.TabIndex = 7
        Me.B_OpSpotNoise.Text = "Spot Noise"
        Me.ToolTip1.SetToolTip(Me.B_OpSpotNoise, "Noise Out of Bounds")
        '
        'B_OpImageDarkness
        '
        Me.B_OpImageDarkness.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OpImageDarkness.Location = New System.Drawing.Point(12, 79)
        Me.B_OpImageDarkness.Name = "B_OpImageDarkness"
        Me.B_OpImageDarkness.Size = New System.Drawing.Size(140, 24)
        Me.B_OpImageDarkness.TabIndex = 6
        Me.B_OpImageDarkness.Text = "Darkness"
        Me.ToolTip1.SetToolTip(Me.B_OpImageDarkness, "Darkness Out of Bounds")
        '
        'B_OpDecompression
        '
        Me.B_OpDecompression.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OpDecompression.Location = New System.Drawing.Point(12, 59)
        Me.B_OpDecompression.Name = "B_OpDecompression"
        Me.B_OpDecompression.Size = New System.Drawing.Size(140, 24)
        Me.B_OpDecompression.TabIndex = 4
        Me.B_OpDecompression.Text = "Decompression"
        Me.ToolTip1.SetToolTip(Me.B_OpDecompression, "Decompression Failure")
        '
        'B_OpDimensions
        '
        Me.B_OpDimensions.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OpDimensions.Location = New System.Drawing.Point(12, 39)
        Me.B_OpDimensions.Name = "B_OpDimensions"
        Me.B_OpDimensions.Size = New System.Drawing.Size(140, 24)
        Me.B_OpDimensions.TabIndex = 3
        Me.B_OpDimensions.Text = "Dimensions"
        Me.ToolTip1.SetToolTip(Me.B_OpDimensions, "Dimension Out of Bounds")
        '
        'B_OpCompSize
        '
        Me.B_OpCompSize.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OpCompSize.Location = New System.Drawing.Point(12, 19)
        Me.B_OpCompSize.Name = "B_OpCompSize"
        Me.B_OpCompSize.Size = New System.Drawing.Size(140, 24)
        Me.B_OpCompSize.TabIndex = 2
        Me.B_OpCompSize.Text = "Compression Size "
        Me.ToolTip1.SetToolTip(Me.B_OpCompSize, "Compressed Size Out of Bounds")
        '
        'B_DepositSlipAsPCSize
        '
        Me.B_DepositSlipAsPCSize.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_DepositSlipAsPCSize.Location = New System.Drawing.Point(20, 81)
        Me.B_DepositSlipAsPCSize.Name = "B_DepositSlipAsPCSize"
        Me.B_DepositSlipAsPCSize.Size = New System.Drawing.Size(292, 24)
        Me.B_DepositSlipAsPCSize.TabIndex = 145
        Me.B_DepositSlipAsPCSize.Text = "Treat Deposit Slip As Personal Check"
        Me.ToolTip1.SetToolTip(Me.B_DepositSlipAsPCSize, "Use personal check size thresholds to test deposit slips")
        '
        'B_TestMicrUpsideDown
        '
        Me.B_TestMicrUpsideDown.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_TestMicrUpsideDown.Location = New System.Drawing.Point(240, 27)
        Me.B_TestMicrUpsideDown.Name = "B_TestMicrUpsideDown"
        Me.B_TestMicrUpsideDown.Size = New System.Drawing.Size(199, 24)
        Me.B_TestMicrUpsideDown.TabIndex = 7
        Me.B_TestMicrUpsideDown.Text = "Test for Upside Down Images"
        Me.ToolTip1.SetToolTip(Me.B_TestMicrUpsideDown, "Check item MICR data reads differently from X9.37 value")
        '
        'B_TestAllItems
        '
        Me.B_TestAllItems.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_TestAllItems.Location = New System.Drawing.Point(33, 27)
        Me.B_TestAllItems.Name = "B_TestAllItems"
        Me.B_TestAllItems.Size = New System.Drawing.Size(195, 24)
        Me.B_TestAllItems.TabIndex = 6
        Me.B_TestAllItems.Text = "Test ABA and non-ABA Items"
        Me.ToolTip1.SetToolTip(Me.B_TestAllItems, "Check item MICR data reads differently from X9.37 value")
        '
        'B_RepairImages
        '
        Me.B_RepairImages.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_RepairImages.Location = New System.Drawing.Point(530, 114)
        Me.B_RepairImages.Name = "B_RepairImages"
        Me.B_RepairImages.Size = New System.Drawing.Size(135, 24)
        Me.B_RepairImages.TabIndex = 134
        Me.B_RepairImages.Text = "Repair Images"
        Me.ToolTip1.SetToolTip(Me.B_RepairImages, "Perform filtering operations to remove background noise and reduce compressed ima" & _
        "ge size")
        '
        'B_ConvertImages
        '
        Me.B_ConvertImages.Checked = True
        Me.B_ConvertImages.CheckState = System.Windows.Forms.CheckState.Checked
        Me.B_ConvertImages.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_ConvertImages.Location = New System.Drawing.Point(530, 74)
        Me.B_ConvertImages.Name = "B_ConvertImages"
        Me.B_ConvertImages.Size = New System.Drawing.Size(149, 24)
        Me.B_ConvertImages.TabIndex = 133
        Me.B_ConvertImages.Text = "Convert Images"
        Me.ToolTip1.SetToolTip(Me.B_ConvertImages, "Recompress TIFF image with conforming tags")
        '
        'B_TIFFCorrectSingleFile
        '
        Me.B_TIFFCorrectSingleFile.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.B_TIFFCorrectSingleFile.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_TIFFCorrectSingleFile.Location = New System.Drawing.Point(461, 422)
        Me.B_TIFFCorrectSingleFile.Name = "B_TIFFCorrectSingleFile"
        Me.B_TIFFCorrectSingleFile.Size = New System.Drawing.Size(197, 24)
        Me.B_TIFFCorrectSingleFile.TabIndex = 218
        Me.B_TIFFCorrectSingleFile.Text = "Process Individual Files"
        Me.ToolTip1.SetToolTip(Me.B_TIFFCorrectSingleFile, "Image Source and Destination buttons select individual files")
        '
        'B_TIFFCorrectRepairImages
        '
        Me.B_TIFFCorrectRepairImages.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.B_TIFFCorrectRepairImages.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_TIFFCorrectRepairImages.Location = New System.Drawing.Point(175, 422)
        Me.B_TIFFCorrectRepairImages.Name = "B_TIFFCorrectRepairImages"
        Me.B_TIFFCorrectRepairImages.Size = New System.Drawing.Size(262, 24)
        Me.B_TIFFCorrectRepairImages.TabIndex = 217
        Me.B_TIFFCorrectRepairImages.Text = "Use Scaling and Noise Filter Image Repair"
        Me.ToolTip1.SetToolTip(Me.B_TIFFCorrectRepairImages, "If necessary, rescales images and removes background noise")
        '
        'B_OpBadChars
        '
        Me.B_OpBadChars.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OpBadChars.Location = New System.Drawing.Point(12, 34)
        Me.B_OpBadChars.Name = "B_OpBadChars"
        Me.B_OpBadChars.Size = New System.Drawing.Size(129, 24)
        Me.B_OpBadChars.TabIndex = 27
        Me.B_OpBadChars.Text = "Bad Characters"
        Me.ToolTip1.SetToolTip(Me.B_OpBadChars, "File Type Does Not Match")
        '
        'Label10
        '
        Me.Label10.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(8, 592)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(280, 139)
        Me.Label10.TabIndex = 171
        Me.Label10.Text = "Right-click on a magenta button for help"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MainX9QTab
        '
        Me.MainX9QTab.Alignment = System.Windows.Forms.TabAlignment.Left
        Me.MainX9QTab.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MainX9QTab.Controls.Add(Me.TestTab)
        Me.MainX9QTab.Controls.Add(Me.UCDTab)
        Me.MainX9QTab.Controls.Add(Me.TIFFTab)
        Me.MainX9QTab.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.MainX9QTab.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainX9QTab.ItemSize = New System.Drawing.Size(30, 40)
        Me.MainX9QTab.Location = New System.Drawing.Point(12, 12)
        Me.MainX9QTab.Multiline = True
        Me.MainX9QTab.Name = "MainX9QTab"
        Me.MainX9QTab.SelectedIndex = 0
        InitializeComponentPart2()
        InitializeComponentPart3()
        InitializeComponentPart4()
    End Sub

#End Region

End Class
