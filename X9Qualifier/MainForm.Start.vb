' Starts the application and builds its main window: Main runs the form's default instance, and
' the constructor sets the shared globals, creates the library, globals, file I/O, command-line
' and XML-to-PDF helper objects, prepares a per-user settings folder and reads the license state
' before InitializeComponent. The first command-line argument then chooses between help text, a
' command-line run that usually ends the process, or one of three GUI modes, each of which loads
' saved settings first. GetAMPLibLicenses turns the library's license bits into a tier value that
' later decides whether the MICR mismatch options can be enabled and which edition name is used.
' FormClosing and Dispose refuse to close while an operation is active, and otherwise write the
' GUI settings back to the INI file.
Imports System.IO
Imports MelsaRia.X9Lib
Imports MelsaRia.Licensing

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "
#End Region

    ''' <summary>
    ''' STAThread is required for Windows Forms, whose file and folder dialogs need a
    ''' single-threaded apartment.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        System.Windows.Forms.Application.EnableVisualStyles()
        SetThemeAppProperties(CType(-8, ThemeAppProperties))
        ' The running form is the default instance, so code that writes MainForm's members (the
        ' TIFF folder run's Cancel, ProgressReport) reaches this form.
        System.Windows.Forms.Application.Run(My.Forms.MainForm)
    End Sub

    ''' <summary>
    ''' Order matters here: license state is read before InitializeComponent, settings are loaded
    ''' before F_LoadSettingsToGUI pushes them into controls, and g_GUIMode is set to 1 only once a
    ''' GUI path is certain, so Dispose saves settings only for GUI sessions.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' Initialize global variables
        g_strAppName = "X9 Qualifier"
        g_strVersionNumber = "V3.27"
        g_strEditionStyle = "Basic Edition"
        g_DataDirty = False
        g_FileName = ""
        ' New String(4) sets an upper bound of 4, giving five filename slots, indices 0 through 4.
        g_strInputFilenames = New String(4) {}

        x9qobj = New X9qLib
        ' VBG must exist before FIO, and CLM takes x9qobj, VBG and FIO, so these constructions
        ' have to keep this order.
        VBG = New vbax9globals
        FIO = New VBAX9FileIO(VBG)
        CLM = New CommandLineMode(x9qobj, VBG, FIO)
        XMLPDF = New XMLtoPDF(VBG)

        g_nSaveINIFlag = 0
        g_nActiveOperation = ACT_NONE
        g_nAbortApplication = 0
        g_nActiveQualifierResult = 0
        g_nActiveCorrectorResult = CORRECT_NONE
        g_nActiveCorrectTIFFResult = 0
        g_nActiveConversionResult = 0
        g_nActiveAnalysisResult = 0
        g_nLastNonConformingCount = 0
        g_nCorrectorDeletedItemResult = 0
        g_strCorrectorDeletedItemFilename = ""
        g_nActiveLicenseFlag = 0
        g_nAMPLibLicenseFlag = 0
        g_nActiveHelpEnable = 1

        ' Each license bit is a mask tested with And against g_nAMPLicenseBits in
        ' GetAMPLibLicenses; the literal ones are single bits (1, 2, 16, 256, 1024), so several
        ' licenses can be combined in one integer.
        E13BLicenseBit = 1
        ServerLicenseBit = 2
        Speed3LicenseBit = 16
        Speed4LicenseBit = TTP_DATATYPE
        Speed5LicenseBit = TTP_MISSMATCH
        ImageRepairLicenseBit = TTP_SUBFILE
        MICRVerifyLicenseBit = 256
        FieldParseLicenseBit = 1024
        AMPLibLicenseBit = TTP_BW
        X9TIFFQualifierLicenseBit = TTP_DECOMPSUCCESS

        g_nAMPLicenseBits = 0
        g_strAX9LibLicenseAvailability = ""
        g_strAMPLibLicenseAvailability = ""

        ' initialize dialog boxes
        g_ofdSelectSourceDialog = New System.Windows.Forms.OpenFileDialog
        g_sfdSelectCorrectorDialog = New System.Windows.Forms.SaveFileDialog
        g_sfdSelectCorrectorMicrDialog = New System.Windows.Forms.SaveFileDialog
        g_strINIDirectory = "c:\Program Files\melsaria\X9Qualifier\bin"
        g_strINIFilename = ""
        g_SavePresetDialog = New System.Windows.Forms.SaveFileDialog
        g_LoadPresetDialog = New System.Windows.Forms.OpenFileDialog
        g_ofdTIFFCorrectSelectSource = New System.Windows.Forms.OpenFileDialog
        g_sfdTIFFCorrectSelectDest = New System.Windows.Forms.SaveFileDialog
        g_fbdTIFFCorrectSelectSourceDir = New System.Windows.Forms.FolderBrowserDialog
        g_fbdTIFFCorrectSelectDestDir = New System.Windows.Forms.FolderBrowserDialog
        g_nTIFFCorrectDirEnable = 1

        g_nUCDAnalysis_UseCommandLine = 0


        ' Both dialogs are created up front; the splash is always shown and then disposed, while
        ' the free-version dialog is shown only without a qualifier license but is disposed on
        ' every GUI path.
        Dim ADlg As New FreeVersionDialog
        Dim ASplashDlg As New SplashDialog

        ' Common variables used for this function
        Dim strOut As String = ""
        Dim nLogInfoLevel As Int32 = 0
        Dim nActiveLicenseFlags As Int32 = 0
        Dim nActiveCommandFlags As Int32 = 0
        Dim nAMPLibLicenseFlag As Int32 = 0
        Dim nReturnCode As Int32 = 0
        Dim nAMPMajor As Int32
        Dim nAMPMinor As Int32
        Dim nMultithreadFlag As Int32 = 0
        Dim nAPILicense As Int32 = 0
        Dim APIAvailabilityString As String = ""

        ' Element 0 is the program's own path, and the index of its last backslash lets its folder
        ' be cut out as a fallback, e.g. C:\App\X9Qualifier.exe gives index 6 and Substring(0, 7)
        ' yields C:\App\ with the trailing backslash.
        Dim strArg As String = Environment.GetCommandLineArgs.GetValue(0)
        Dim nDirLevel As Int32

        nDirLevel = strArg.LastIndexOf("\")


        'for gui operation must force inifile before loadsettings
        g_nSaveINIFlag = 1
        ' g_GUIMode starts at 0, so a command-line run that does not switch it on ends with exit
        ' code 5000 after F_RunCommandLineMode, and Dispose skips saving GUI settings.
        VBG.g_GUIMode = 0
        VBG.g_DebugMode = 0
        ' Settings live in a per-user folder under the roaming application data directory; the
        ' current directory is the last resort when no folder could be worked out.
        VBG.g_originalDir = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        VBG.g_originalDir = VBG.g_originalDir & "\MelsaRia\X9Qualifier"
        If VBG.g_originalDir = "" Then
            If (nDirLevel > 0) Then
                VBG.g_originalDir = strArg.Substring(0, nDirLevel + 1)
            Else
                VBG.g_originalDir = ""
            End If
        End If

        If VBG.g_originalDir = "" Then
            VBG.g_originalDir = Directory.GetCurrentDirectory()
        End If
        ' The folder is created when missing, so it exists before F_LoadSettings reads from it.
        If Not Directory.Exists(VBG.g_originalDir) Then
            Directory.CreateDirectory(VBG.g_originalDir)
        End If
        VBG.g_ax9workingDir = ""
        VBG.g_ax9resultsDir = ""
        VBG.g_AlternateINI = ""

        g_nActiveLicenseFlag = 0
        g_nAMPLibLicenseFlag = 0
        ' Any exception from the license query is swallowed, leaving both flags at the zero values
        ' just assigned, which is the unlicensed state.
        Try
            x9qobj.GetLicenseEx(strOut, g_nActiveLicenseFlag, g_nAMPLibLicenseFlag, g_nAMPLicenseBits, nAMPMajor, nAMPMinor)
        Catch
        End Try

        nAPILicense = 104
        nMultithreadFlag = 0
        APIAvailabilityString = ""
        ' The availability text is kept only when the call returns 0, reports a nonzero
        ' multithread flag and gives a nonempty string; otherwise the global is cleared, and the
        ' free-version dialog later shows only its label prefix.
        nReturnCode = x9qobj.GetLicenseAvailability(nAPILicense, nMultithreadFlag, APIAvailabilityString)
        If nReturnCode = 0 And nMultithreadFlag <> 0 And APIAvailabilityString.Length > 0 Then
            g_strAX9LibLicenseAvailability = APIAvailabilityString
        Else
            g_strAX9LibLicenseAvailability = ""
        End If
        ' GetAMPLibLicenses queries the license again and replaces the raw library flag with its
        ' tier value, so the tier is ready for the MICR enable check at the end of this
        ' constructor.
        GetAMPLibLicenses()

        nAPILicense = 101
        nMultithreadFlag = 0
        APIAvailabilityString = ""
        nReturnCode = x9qobj.GetLicenseAvailability(nAPILicense, nMultithreadFlag, APIAvailabilityString)
        If nReturnCode = 0 And nMultithreadFlag <> 0 And APIAvailabilityString.Length > 0 Then
            g_strAMPLibLicenseAvailability = APIAvailabilityString
        Else
            g_strAMPLibLicenseAvailability = ""
        End If

        InitializeComponent()
        'Use following for licensed xmlpdf operation
        XMLPDF.EnableXmlPdfLicense()

        'initialize logging to empty if not logging
        x9qobj.LogFile = ""

        ' If command line options are present, execute command line mode
        If (Environment.GetCommandLineArgs.Length > 1) Then
            ' Only the first user argument selects the mode: one of the four help spellings, x for
            ' the demo GUI, s for the expanded GUI, and anything else starts command-line mode.
            strArg = Environment.GetCommandLineArgs.GetValue(1)
            If strArg = "?" Or strArg = "/?" Or strArg = "-?" Or strArg = "help" Then
                'display help text
                MessageBox.Show("Syntax:" & vbCrLf & "(<> denotes required parameters, [] denotes optional parameters)" & vbCrLf & vbCrLf & _
                               "X9Qualifier <""help"" or ""?"" or ""/?"" or ""-?"">" & vbCrLf & " or " & vbCrLf & _
                               "X9Qualifier <function name> [source file [destination file]] [options]" & vbCrLf & vbCrLf & _
                               "Examples:" & vbCrLf & _
                               "X9Qualifier help" & vbCrLf & _
                               "X9Qualifier TestFile New937.dat" & vbCrLf & _
                               "X9Qualifier TestFile New937.dat -i c:\custompreset.ini" & vbCrLf & _
                               "X9Qualifier " & g_strVersionNumber & vbCrLf & _
                               "Copyright (c) 2008-2015 MelsaRia, Inc." & vbCrLf & _
                               "www.melsaria.com", _
                               g_strAppName & " " & g_strVersionNumber & " Command Line Help")
                ' Exit code 0 ends the process right after the help text, before any settings are
                ' loaded.
                Environment.Exit(0)
            End If
            If Not (strArg = "x" Or strArg = "s") Then
                ' When command-line mode leaves g_GUIMode at 0 the process ends with code 5000; if
                ' it sets g_GUIMode, execution falls through into the GUI start-up below.
                CLM.F_RunCommandLineMode()
                If VBG.g_GUIMode = 0 Then
                    System.Environment.Exit(5000)
                End If
            Else
                ' intentional GUI operation
                If (strArg = "x") Then
                    ' just entering GUI
                    If Not (FIO.F_LoadSettings()) Then
                        System.Environment.Exit(5000)
                    End If

                    ' Each GUI mode logs a bracketed date and time line, then a line naming the
                    ' mode and whether the licensed or free version is running.
                    Dim dateToday As Date = Today
                    Dim timeNow As DateTime = TimeOfDay
                    strOut = "[" & dateToday.ToShortDateString() & " " & timeNow.ToLongTimeString() & "]  "
                    VBG.logMessage(strOut)

                    If g_nActiveLicenseFlag = 1 Then
                        strOut = "No command line options - entering GUI demo operation of licensed version " & g_strVersionNumber & "."
                    Else
                        strOut = "No command line options - entering GUI demo operation of free version " & g_strVersionNumber & "."
                    End If
                    VBG.logMessage(strOut)

                    ' Demo mode clears both license flags after logging, so the rest of start-up
                    ' treats the session as unlicensed: the operation checkboxes are cleared, the
                    ' free-version dialog appears and the MICR options are disabled.
                    g_nActiveLicenseFlag = 0
                    g_nAMPLibLicenseFlag = 0

                ElseIf (strArg = "s") Then
                    ' The s mode matches x except that it keeps the license flags and sets
                    ' g_DebugMode to 1.
                    If Not (FIO.F_LoadSettings()) Then
                        System.Environment.Exit(5000)
                    End If

                    Dim dateToday As Date = Today
                    Dim timeNow As DateTime = TimeOfDay
                    strOut = "[" & dateToday.ToShortDateString() & " " & timeNow.ToLongTimeString() & "]  "
                    VBG.logMessage(strOut)

                    ' entering expanded GUI mode
                    VBG.g_DebugMode = 1
                    If g_nActiveLicenseFlag = 1 Then
                        strOut = "No command line options - entering expanded GUI operation of licensed version " & g_strVersionNumber & "."
                    Else
                        strOut = "No command line options - entering expanded GUI operation of free version " & g_strVersionNumber & "."
                    End If
                    VBG.logMessage(strOut)
                End If
            End If
        Else
            ' no command line options
            If Not (FIO.F_LoadSettings()) Then
                System.Environment.Exit(5000)
            End If
            Dim dateToday As Date = Today
            Dim timeNow As DateTime = TimeOfDay
            strOut = "[" & dateToday.ToShortDateString() & " " & timeNow.ToLongTimeString() & "]  "
            VBG.logMessage(strOut)
            If g_nActiveLicenseFlag = 1 Then
                strOut = "No command line options - entering GUI operation of licensed version " & g_strVersionNumber & "."
            Else
                strOut = "No command line options - entering GUI operation of free version " & g_strVersionNumber & "."
            End If
            VBG.logMessage(strOut)
        End If

        System.Windows.Forms.Application.EnableVisualStyles()

        ' From here on Dispose treats the session as GUI and may write settings back when the form
        ' is disposed.
        VBG.g_GUIMode = 1

        Call F_LoadSettingsToGUI()


        ' show the splash page
        ASplashDlg.Show()

        ' The splash stays visible while WaitUpTo30Seconds runs with 3, then is hidden and
        ' disposed before the main window is shown.
        Call WaitUpTo30Seconds(3)
        ASplashDlg.Hide()
        ASplashDlg.Dispose()

        'default all op bit flags to off if there is no qualifier license (beta)
        If (g_nActiveLicenseFlag = 0) Then
            ' The preset is applied first and the operation checkboxes are cleared after it, so
            ' whatever the preset checks, an unlicensed session starts with these options off.
            Call PresetX9_181_IQA()
            Me.B_OpCompSize.Checked = False
            Me.B_OpDimensions.Checked = False
            Me.B_OpDecompression.Checked = False
            Me.B_OpImageDarkness.Checked = False
            Me.B_OpSpotNoise.Checked = False
            Me.B_OpImageSkew.Checked = False
            Me.B_OpCorners.Checked = False
            Me.B_OpMICRMismatch.Checked = False
            Me.B_OpIRDMicrMismatch.Checked = False

        End If

        ' insert license & expiration dated verbiage here
        If (g_nActiveLicenseFlag = 0) Then
            ' The main form is shown before the modal free-version dialog so the dialog appears
            ' over it; its label uses the availability string gathered earlier, which may be
            ' empty.
            Me.Show()
            strOut = "License: " & g_strAX9LibLicenseAvailability
            ADlg.LMText.Text = strOut
            ADlg.ShowDialog()
        End If
        ADlg.Dispose()

        ' now check to see if the amp library is present but if not qualifier license enable MICR analysis
        ' look to see if amplib license is present for correcting mismatch
        If (g_nAMPLibLicenseFlag = 16) Then
            If (g_nActiveLicenseFlag > 0) Then  ' qualifier MICR capability
                Me.B_OpMICRMismatch.Enabled = True
                Me.B_OpIRDMicrMismatch.Enabled = True
            End If
        Else
            Me.B_OpMICRMismatch.Enabled = False
            Me.B_OpIRDMicrMismatch.Enabled = False
        End If

        ' Debug logging starts switched off in the menu, whatever settings were loaded before.
        MenuEnableDebugLog.Checked = False
        MenuDisableDebugLog.Checked = True

    End Sub


    'just add the license flag bits together for the selected licenses
    Private Sub GetAMPLibLicenses()
        Dim strStatus As String = ""
        Dim strOut As String = ""
        Dim nVersion As Int32
        Dim nMajor As Int32
        Dim nMinor As Int32
        Dim nRevision As Int32
        Dim nMultithreadFlag As Int32
        Dim nAMPMajor As Int32
        Dim nAMPMinor As Int32

        Dim Speed5Flags, Speed4Flags, Speed3Flags As Int32

        Speed3Flags = 0
        Speed4Flags = 0
        Speed5Flags = 0
        nMultithreadFlag = 0

        ' The license query is repeated here, refreshing all three license globals; an exception
        ' zeroes the library flag, which skips every tier and leaves the Basic Edition name.
        Try
            x9qobj.GetLicenseEx(strStatus, g_nActiveLicenseFlag, g_nAMPLibLicenseFlag, g_nAMPLicenseBits, nAMPMajor, nAMPMinor)
        Catch
            g_nAMPLibLicenseFlag = 0
        End Try
        ' Tiers build on each other: 1 for any library license, 2 if a Speed3, Speed4 or Speed5
        ' bit is set, 4 if the TIFF qualifier bit is also set, 8 if the image repair bit is also
        ' set, and 16 if MICR verify, E13B and field parse are all set. A missing bit stops the
        ' climb, e.g. speed and TIFF bits without image repair end at 4 even when the MICR bits
        ' are present.
        If g_nAMPLibLicenseFlag > 0 Then
            g_nAMPLibLicenseFlag = 1
            Speed3Flags = g_nAMPLicenseBits And Speed3LicenseBit
            Speed4Flags = g_nAMPLicenseBits And Speed4LicenseBit
            Speed5Flags = g_nAMPLicenseBits And Speed5LicenseBit
            If (Speed3Flags > 0) Or (Speed4Flags > 0) Or (Speed5Flags > 0) Then
                g_nAMPLibLicenseFlag = 2
            End If

            If g_nAMPLibLicenseFlag = 2 Then
                If (g_nAMPLicenseBits And X9TIFFQualifierLicenseBit) > 0 Then
                    g_nAMPLibLicenseFlag = 4
                End If

                If g_nAMPLibLicenseFlag = 4 Then
                    If (g_nAMPLicenseBits And ImageRepairLicenseBit) > 0 Then
                        g_nAMPLibLicenseFlag = 8
                    End If

                    If g_nAMPLibLicenseFlag = 8 Then
                        ' All three bits must be present together, e.g. bits 256 and 1024 without
                        ' bit 1 leave the tier at 8.
                        If ((g_nAMPLicenseBits And MICRVerifyLicenseBit) > 0 And (g_nAMPLicenseBits And E13BLicenseBit) > 0 And (g_nAMPLicenseBits And FieldParseLicenseBit) > 0) Then
                            g_nAMPLibLicenseFlag = 16
                        End If
                    End If ' Image Repair
                End If ' tiff tools
            End If 'speed3
        Else
            g_nAMPLibLicenseFlag = 0
        End If

        ' use global flags MultithreadEnable and g_strEditionStyle to display edition level
        g_strEditionStyle = "Basic Edition"
        If g_nAMPLibLicenseFlag > 0 Then
            Call x9qobj.GetAmpLibVersion(strOut, nVersion, nMajor, nMinor, nRevision)
            ' An even major version marks a multithread library, e.g. major 4 gives 4 And 1 = 0
            ' and sets the flag while major 3 does not; the version is read only when some library
            ' tier was reached.
            If ((nMajor And 1) = 0) Then
                nMultithreadFlag = 1

            End If
        End If

        ' Server bit plus multithread gives Multithread Server Edition, the server bit alone gives
        ' Server Edition, multithread alone gives Multithread Edition, and neither leaves Basic
        ' Edition.
        If (g_nAMPLicenseBits And ServerLicenseBit) > 0 Then
            If nMultithreadFlag > 0 Then
                g_strEditionStyle = "Multithread Server Edition"
            Else
                g_strEditionStyle = "Server Edition"
            End If
        Else
            If nMultithreadFlag > 0 Then
                g_strEditionStyle = "Multithread Edition"
            End If
        End If

    End Sub

    ''' <summary>
    ''' The window is not closed while an operation runs. By the time Dispose runs the window is
    ''' already closed, so the close is refused here, with the message naming the operation.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' A nonzero result from CheckForActivity cancels the close, keeping the form and its
        ' running operation alive.
        e.Cancel = (CheckForActivity("X9 Qualifier Exit") <> 0)
    End Sub

    'Dispose is overridden to avoid exit if it is not safe.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Dim nReturnCode As Int32 = 0


        ' While an operation is active the method returns after the message without disposing
        ' components or calling the base Dispose; only the idle path disposes.
        If g_nActiveOperation <> ACT_NONE Then
            If g_nActiveOperation = ACT_QUALIFY Then
                nReturnCode = MessageBox.Show("There is a qualify operation in progress. " & _
                                              "Use Cancel Current Operation under the File menu and then try again.", "X9 Qualifer Exit", _
                                              MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Question)
                Exit Sub
            ElseIf g_nActiveOperation = ACT_CORRECT Then
                nReturnCode = MessageBox.Show("There is a correction operation in progress. " & _
                                              "Use Cancel Current Operation under the File menu and then try again.", "X9 Qualifer Exit", _
                                              MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Question)
                Exit Sub
            ElseIf g_nActiveOperation = ACT_CONVERT Then
                nReturnCode = MessageBox.Show("There is a conversion operation in progress. " & _
                                              "Use Cancel Current Operation under the File menu and then try again.", "X9 Qualifer Exit", _
                                              MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Question)
                Exit Sub
            ElseIf g_nActiveOperation = ACT_ANALYSIS Then
                nReturnCode = MessageBox.Show("There is an analysis operation in progress. " & _
                                              "Use Cancel Current Operation under the File menu and then try again.", "X9 Qualifer Exit", _
                                              MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Question)
                Exit Sub
            End If
        Else
            'note that we have to set threshold values (back,front) according to possible x9 settings "All","Selected", or "None"
            ' yet write out all threshold values (back,front) if in the gui environment
            If (VBG.g_GUIMode > 0) AndAlso (g_nSaveINIFlag > 0) Then
                Call F_SaveGUISettings()
                FIO.F_SaveSettings()
                g_nSaveINIFlag = 0
            End If

            ' Components are released only when disposing is True, the path taken by an explicit
            ' Dispose call rather than by finalization.
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End If

    End Sub

End Class
