Option Strict Off
Option Explicit On

Imports System.Threading
Imports System.IO
Imports Microsoft.Win32

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Private Sub B_ViewerRestoreDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' restores viewer gui items that were set to the default value
        Dim Hive As Microsoft.Win32.RegistryKey = Nothing
        Dim varValueData As String = ""
        Dim arrSplit() As String

        ' Find the X9Viewer directory and filename
        ' set the relative paths
        ' lookup the path for X9Viewer.exe in the registry
        Try
            ' The key is opened read-only. A missing key returns Nothing, which leads to the
            ' fallback path below.
            Hive = Registry.ClassesRoot.OpenSubKey("X9.37 Image Files\shell\open\command\", False)
        Catch exc As Exception
            MsgBox("X9Viewer install directory registry access failed.")
        End Try

        If (Hive Is Nothing) Then
            ' registry lookup failed, use the default program file path
            If (IntPtr.Size = 8) Then '64bit operating system
                VBG.g_strX9Viewer = "c:\Program Files\MelsaRia\x9viewer\x9viewer.exe"
            Else ' 32bit operating system
                VBG.g_strX9Viewer = "C:\Program Files (x86)\MelsaRia\x9Viewer.exe"
            End If
        Else
            ' the registry lookup was successful get the path
            Try
                ' The empty name reads the key's default value. Option Strict Off lets the
                ' returned Object be assigned to a String.
                varValueData = Hive.GetValue("")
            Catch exc As Exception
                MsgBox("X9Viewer install directory registry key access failed.")
            End Try
            Hive.Close()
            ' A quoted program path is the text between the first two quotes: "C:\V\x9viewer.exe"
            ' "%1" yields C:\V\x9viewer.exe. An unquoted command names it in its first word.
            arrSplit = Split(varValueData, Chr(34))
            If arrSplit.Length < 2 Then arrSplit = {"", Split(Trim(varValueData), " ")(0)}
            VBG.g_strX9Viewer = arrSplit(1)
        End If

        ' restore the rest of the defaults
        VBG.g_strXMLViewer = "c:\program files\Internet Explorer\iexplore.exe"
        VBG.g_strTextViewer = "notepad.exe"

    End Sub

    Private Sub SourceFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SourceFile.Click, MenuSourceFile.Click
        '30 May 2006 code to allow for the selection of a source input file
        SelectSourceFile()
    End Sub
    Private Sub DestinationFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDestFile.Click
        '30 May 2006 code to allow for the selection of a destinnation output file
        SelectDestinationFile()
    End Sub

    Private Sub MenuHelpContents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuHelpContents.Click
        ' The HelpProvider here only holds the help file path passed to ShowHelp.
        Dim MyHelpProvider As New System.Windows.Forms.HelpProvider
        Dim g_strAppFullPath As String

        ' code to set our help provider
        g_strAppFullPath = Application.StartupPath.ToString
        ' StartupPath has no trailing backslash, so one is added before the file name.
        MyHelpProvider.HelpNamespace = g_strAppFullPath + "\X9QHelp.chm"
        ' 20 oct 2005 now call with a control object such as the form
        Help.ShowHelp(Me, MyHelpProvider.HelpNamespace, HelpNavigator.TableOfContents)

    End Sub


    Private Sub MenuHelpIndex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuHelpIndex.Click
        Dim MyHelpProvider As New System.Windows.Forms.HelpProvider
        Dim g_strAppFullPath As String

        ' code to set our help provider
        g_strAppFullPath = Application.StartupPath.ToString
        MyHelpProvider.HelpNamespace = g_strAppFullPath + "\X9QHelp.chm"
        Help.ShowHelp(Me, MyHelpProvider.HelpNamespace, HelpNavigator.Index)
    End Sub

    Private Sub MenuHelpSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuHelpSearch.Click
        Dim MyHelpProvider As New System.Windows.Forms.HelpProvider
        Dim g_strAppFullPath As String

        ' code to set our help provider
        g_strAppFullPath = Application.StartupPath.ToString
        MyHelpProvider.HelpNamespace = g_strAppFullPath + "\X9QHelp.chm"
        ' The Find navigator with an empty parameter opens the search view of the help file.
        Help.ShowHelp(Me, MyHelpProvider.HelpNamespace, HelpNavigator.Find, "")
    End Sub

    Public Shared Function ProgressReport(ByVal nTotalItems As Integer, ByVal nCurrentItem As Integer) As Integer
        Dim pcdone As Double
        Dim szMsg As String

        ' code to ensure bad data does not cause a div by zero error during report processing
        ' 8 oct 2008
        If (nTotalItems > 0) Then
            ' The / operator yields a Double fraction from 0 to 1, and the % format multiplies it
            ' by 100. For example, 3 of 8 gives 0.375, shown as "37.5% complete ...".
            pcdone = nCurrentItem / nTotalItems
        Else
            ' A total of zero or less shows 0.0% instead of dividing by zero.
            pcdone = 0.0
        End If


        ' build the status string
        szMsg = "Processing item " & nCurrentItem & " of " & nTotalItems & " - "
        ' Only the percentage part is shown in the status box. The "Processing item" text built
        ' above is not displayed.
        Dim szP As String = Format(pcdone, "##0.0% complete ...")
        szMsg = szMsg + szP

        ' log the string to the gui
        MainForm.T_QualifierStatus.Text = szP
        MainForm.T_QualifierStatus.BackColor = Color.White
        MainForm.T_QualifierStatus.ForeColor = Color.Black
        MainForm.T_QualifierStatus.Refresh()

        ' return OK
        ProgressReport = 0
        ' The return value is always 0.
        Exit Function

    End Function

    Public Sub DisplayProgress()
        ' code to ensure bad data does not cause a div by zero error during report processing
        ' 8 oct 2008
        If (nGlobalTotalItems > 0) Then
            ' This works the same as ProgressReport: a zero or negative total gives 0%, otherwise
            ' the fraction is current over total.
            dblPercentComplete = nGlobalCurrentItem / nGlobalTotalItems
        Else
            dblPercentComplete = 0.0
        End If

        ' build the status string
        szCurrentItem = Format(nGlobalCurrentItem, "Processing item ###### of ")
        szTotalItems = Format(nGlobalTotalItems, "###### - ")
        szPercent = Format(dblPercentComplete, "##0.0% complete ...")

        ' build the string    
        szFinal = szCurrentItem + szTotalItems + szPercent

        ' log the string to the gui, on the form's own thread: this one may not touch its controls
        Me.BeginInvoke(New MethodInvoker(Sub()
                                             Me.T_QualifierStatus.Text = szFinal
                                             Me.T_QualifierStatus.Refresh()
                                         End Sub))

        ' end this thread
        Thread.CurrentThread.Abort()

    End Sub

    ' start the progress status window thread and wait for it to end
    Public Sub StartDisplayThread(ByVal nTotalItems As Integer, ByVal nCurrentItem As Integer)
        Dim nSaveThreadPriority As Integer
        Dim displayThread As Thread

        ' save global vars for report counts
        nGlobalCurrentItem = nCurrentItem
        nGlobalTotalItems = nTotalItems

        ' save our thread priority so it can be restored after the gui update
        nSaveThreadPriority = Thread.CurrentThread.Priority

        ' create the status window thread
        displayThread = New Thread(AddressOf Me.DisplayProgress)

        ' change our and the display thread priority to ensure the display thread runs
        displayThread.Priority = System.Threading.ThreadPriority.Highest
        ' This thread drops to Lowest while the display thread runs at Highest. The saved priority
        ' is restored only after Join returns.
        Thread.CurrentThread.Priority = System.Threading.ThreadPriority.Lowest

        ' start the thread
        displayThread.Start()
        ' pause this thread
        Thread.Sleep(0)

        ' wait for the display thread to exit
        displayThread.Join()

        ' reset our thread priority after the display thread ends
        Thread.CurrentThread.Priority = nSaveThreadPriority

    End Sub
    Private Sub MenuLicenseManager_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lret As Integer
        Dim cmd As String
        Dim stringToDisplay As String
        Dim m_strLicenseManager As String

        Dim g_strAppFullPath As String

        ' default the license manager path
        m_strLicenseManager = "C:\Program Files\MelsaRia\License Manager"
        If ((Directory.Exists(m_strLicenseManager)) = False) Then
            ' the folder does not exist, use the drive and path of our running application,
            ' assume that the license manager folder is located in the Program Files directory
            ' on the same drive where this application is running,  i.e. strip off the current
            ' bin folder and program files subfolders of X9Qualifier in the path
            g_strAppFullPath = Application.StartupPath.ToString
            ' GetPathRoot keeps its trailing backslash, so the folder is appended without one. A
            ' startup path of D:\Apps\X9Q\bin gives D:\Program Files\MelsaRia\License Manager.
            m_strLicenseManager = IO.Path.GetPathRoot(g_strAppFullPath)
            m_strLicenseManager += "Program Files\MelsaRia\License Manager"
            If ((Directory.Exists(m_strLicenseManager)) = False) Then
                MessageBox.Show("The License Manager application was not found.", "Run License Manager")
                Exit Sub
            End If
        End If

        ' The program is started with no options.
        cmd = m_strLicenseManager + "\licmgr.exe"

        ' log the options first
        stringToDisplay = "Now calling the License Manager using the following options" + vbCrLf
        x9qobj.LogMessage(stringToDisplay)
        x9qobj.LogMessage(cmd)

        Try
            ' The program path is passed apart from any arguments, so its spaces are not split.
            ' This does not wait: the restart notice appears as soon as the process starts, while
            ' the License Manager may still be open.
            lret = Process.Start(New ProcessStartInfo(cmd) With {.UseShellExecute = False}).Id
            stringToDisplay = "If a feature license was added with the License Manager," & _
            " please restart X9 Qualifier for full product usage."
            MessageBox.Show(stringToDisplay, "Activate License", _
                MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Catch ex As Exception
            MessageBox.Show("The License Manager application was not available.", "Run License Manager")
        End Try

    End Sub


    Private Sub DestinationCorrectFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DestinationCorrectFile.Click
        '30 May 2006 code to allow for the selection of a destinnation output file
        SelectDestinationFile()
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim CurrentDirectory As String
        Dim strViewerDir As String
        Dim strX9CoreDll As String

        ' create the application name, set the base title here
        ' the rest will be added when we shell this application
        If (IntPtr.Size = 8) Then '64bit operating system
            ' " x64" is appended only when IntPtr.Size is 8, which means a 64-bit process.
            g_strAppName = g_strAppName + " x64"
        End If

        ' set up the standard ini file directory
        CurrentDirectory = VBG.g_originalDir

        ' set the ini file stuff
        g_LoadPresetDialog.InitialDirectory = CurrentDirectory
        g_SavePresetDialog.InitialDirectory = CurrentDirectory

        ' set the preset file name to blank, forces dialog to come up
        ' but it will default to last directory that was used
        g_strINIFilename = ""
        g_strINIDirectory = CurrentDirectory

        CurrentDirectory = Application.StartupPath
        ' strip off the bin part if started in debug.
        If (CurrentDirectory.EndsWith("\bin")) Then
            ' This removes the last four characters, "\bin". For example, C:\X9Q\bin becomes
            ' C:\X9Q.
            CurrentDirectory = CurrentDirectory.Substring(0, CurrentDirectory.Length - 4)
        End If
        g_ofdSelectSourceDialog.InitialDirectory = CurrentDirectory
        g_sfdSelectCorrectorDialog.InitialDirectory = CurrentDirectory

        ' set the title bar
        Call CreateAppTitleBar("")

        ' set the working directory to a default value, if it is not set
        CheckWorkingDirectory(1)

        ' 28 Sep 2012
        ' Record the path for x9viewer
        ' if the ucdAnalysis app is in the same directory, it can be run via process
        ' shell command line
        strViewerDir = IO.Path.GetDirectoryName(VBG.g_strX9Viewer)
        strX9CoreDll = My.Computer.FileSystem.CombinePath(strViewerDir, "x9core.dll")

        ' default is to use the command line call method to execute the external app
        ' if the required files exist, then use the native calling sequence
        g_nUCDAnalysis_UseCommandLine = 1

        Try
            If (System.IO.File.Exists(strX9CoreDll) = True) Then
                g_nUCDAnalysis_UseCommandLine = 0
            End If
        Catch
            ' eat the exception.
        End Try

        ' The presets list is built last, after g_strINIDirectory holds its startup value.
        g_PresetsList = New PresetsList("X9Qualifier", g_strINIDirectory, MenuQPresets, 9)
    End Sub

    Private Sub g_PresetsList_LoadPresetsFile(ByVal file_name As String) Handles g_PresetsList.LoadPresetsFile
        LoadPresets(file_name)
    End Sub

    Private Sub MenuLoadSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuLoadSettings.Click
        '17 april 2006: copied code to load and save a q preset profile from x9utility.
        Dim SourceFilename As String
        Dim CorrectorFilename As String

        Dim BadSourceFilename As String

        Dim restorestring As String
        Dim strErrorMessage As String
        Dim nSuccess As Boolean

        Dim strPresetFileNameOnly As String
        Dim strWindowTitle As String

        ' save application run state settings
        ' ensure initial states are known
        restorestring = ""
        strErrorMessage = ""

        SourceFilename = ""
        CorrectorFilename = ""

        BadSourceFilename = ""

        strPresetFileNameOnly = ""
        strWindowTitle = ""
        nSuccess = False

        ' ensure that the licensed features flags are checked before overwriting them
        If (g_nActiveLicenseFlag = 0) Then
            DemoOnlyMessage("Load Custom Presets")
            Exit Sub
        End If

        ' ask the user for the filename and load the settings from the file
        g_LoadPresetDialog.FileName = g_strINIFilename
        g_LoadPresetDialog.InitialDirectory = g_strINIDirectory
        g_LoadPresetDialog.Title = "Load Custom Presets File"
        g_LoadPresetDialog.Filter = "QPR Files|*.QPR|All Files|*.*"

        ' now show and get the user selection 
        ' and restore the save dir when returning from the dialog
        '7 Nov 2005 fix title bug for load dialog
        If (g_LoadPresetDialog.ShowDialog = System.Windows.Forms.DialogResult.OK) Then
            restorestring = g_LoadPresetDialog.FileName
        Else
            ' clear the file name and dir, then exit the load
            ' this forces a file dropdown screen for all operations.. desired
            g_strINIFilename = ""
            Exit Sub
        End If
        ' ShowDialog does not change InitialDirectory, so this reads back the folder set before
        ' the dialog. The chosen file's folder is held only in g_strINIFilename.
        g_strINIDirectory = g_LoadPresetDialog.InitialDirectory

        ' save the filename in a global INI dir an name struct, then we are done here
        g_strINIFilename = restorestring

        ' 30 may 2006 clear the old qualifier and corrector results
        '            note that the correct results flag is not changed 
        '            since it needs to stay set for the main app state machine
        ' q said result code is 0 for running
        ' c said result code is 0 for running
        ' correctresults is 0 for the next step (2nd pass)
        g_nActiveQualifierResult = 0
        g_nActiveCorrectorResult = CORRECT_NONE
        g_nActiveCorrectTIFFResult = 0
        T_QualifierStatus.Text = ""
        T_QualifierStatus.BackColor = Color.White
        T_QualifierStatus.ForeColor = Color.Black

        LoadPresets(restorestring)
    End Sub

    Private Sub LoadPresets(strFilename As String)
        '17 april 2006: copied code to load and save a q preset profile from x9utility.
        Dim SourceFilename As String
        Dim CorrectorFilename As String

        Dim BadSourceFilename As String
        Dim BadCorrectorFilename As String
        Dim BadUCDSourceName As String
        Dim BadUCDDestinationName As String

        Dim strErrorMessage As String
        Dim nSuccess As Boolean

        ' scratch values, used to restore mode values for preset and verinfo loading
        Dim strSourceViewer As String
        Dim strXMLViewer As String
        Dim strTextViewer As String

        Dim strPresetFileNameOnly As String
        Dim strWindowTitle As String

        ' save application run state settings
        ' ensure initial states are known
        strErrorMessage = ""

        SourceFilename = ""
        CorrectorFilename = ""

        BadSourceFilename = ""
        BadCorrectorFilename = ""

        strSourceViewer = ""
        strXMLViewer = ""
        strTextViewer = ""

        BadUCDSourceName = ""
        BadUCDDestinationName = ""

        strPresetFileNameOnly = ""
        strWindowTitle = ""

        ' reset the menu items to uncheck all the preset menu choices
        ' set the load image as a saved setting
        MenuPresetFRB.Checked = False
        MenuPresetOldFRB.Checked = False
        MenuPresetMajorBank.Checked = False
        MenuPresetX9.Checked = False
        MenuPresetMICRMatch.Checked = False
        MenuMMArchive.Checked = False
        MenuPresetBalance.Checked = False
        MenuPresetIQA.Checked = False
        MenuPresetIQAECCHO.Checked = False
        MenuPresetPersonalCheck.Checked = False
        MenuPresetCustom.Checked = True
        MenuPresetPrintCompatible.Checked = False
        MenuPresetBadCharacters.Checked = False
        MenuPresetOriginallyPaper.Checked = False
        Enable_UserInterfaceOptions()

        ' 1 may 2006 use a new load function for the q app based on x9utility file io load functions
        nSuccess = FIO.F_LoadSettingsFile(strFilename)
        If (nSuccess = False) Then
            strErrorMessage = String.Format("There was a problem loading the presets file: ")
            strErrorMessage = strErrorMessage + strFilename
            MessageBox.Show(strErrorMessage, "X9 Qualifier Load Custom Presets Error")
            ' A file that fails to load is dropped from the recent presets list.
            g_PresetsList.Remove(strFilename)
            Exit Sub
        End If

        ' Only successfully loaded files are added to the recent presets list.
        g_PresetsList.Add(strFilename)

        ' 15 may 2006 ensure the the q preset load does not change the actual image.

        ' save the exist filenames since the loaded ones may be indivisual folder names, 
        ' not the actual filename
        SourceFilename = T_Filename.Text
        CorrectorFilename = T_CorrectorDest.Text
        BadSourceFilename = VBG.g_ax9workingDir
        BadCorrectorFilename = VBG.g_ax9resultsDir
        BadUCDSourceName = T_SourceConvertToUCD.Text
        BadUCDDestinationName = T_DestinationConvertToUCD.Text

        ' 11 aug 2008 save the viewer filenames since they may change somehow
        ' then override them with any existing settings
        strSourceViewer = VBG.g_strX9Viewer
        strXMLViewer = VBG.g_strXMLViewer
        strTextViewer = VBG.g_strTextViewer

        '15 oct 2009 export the settings to our GUI controls first
        F_LoadSettingsToGUI()

        ' ensure that the X9 viewers are only set to existing paths
        VBG.g_strX9Viewer = strSourceViewer
        VBG.g_strXMLViewer = strXMLViewer
        VBG.g_strTextViewer = strTextViewer

        ' restore the objimage props.
        ' that override the load preset code.
        T_Filename.Text = SourceFilename
        T_CorrectorDest.Text = CorrectorFilename
        VBG.g_ax9workingDir = BadSourceFilename
        VBG.g_ax9resultsDir = BadCorrectorFilename
        T_SourceConvertToUCD.Text = BadUCDSourceName
        T_DestinationConvertToUCD.Text = BadUCDDestinationName

        ' 17 aug 2011 use the preset filename in the gui
        strPresetFileNameOnly = Path.GetFileNameWithoutExtension(strFilename)
        ' For C:\P\Daily.QPR, the title text becomes "Daily Custom ".
        strWindowTitle = strPresetFileNameOnly + " Custom "
        Call CreateAppTitleBar(strWindowTitle)

        Exit Sub
    End Sub

    Private Sub MenuClearList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuClearList.Click
        ' The wait cursor covers the time RemoveAll takes to clear the list.
        Me.Cursor = Cursors.WaitCursor
        g_PresetsList.RemoveAll()
        Me.Cursor = Cursors.Default

        ' With the list cleared, the title drops any preset name.
        CreateAppTitleBar("")
    End Sub

    Private Sub MenuSaveSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSaveSettings.Click
        '17 april 2006: copied code to load and save a q preset profile from x9utility.
        Dim SourceFilename As String
        Dim CorrectorFilename As String

        Dim BadSourceFilename As String

        Dim restorestring As String
        Dim strErrorMessage As String
        Dim nSuccess As Boolean

        Dim strPresetFileNameOnly As String
        Dim strWindowTitle As String

        ' save application run state settings
        ' ensure initial states are known
        restorestring = ""
        strErrorMessage = ""

        SourceFilename = ""
        CorrectorFilename = ""

        BadSourceFilename = ""

        strPresetFileNameOnly = ""
        strWindowTitle = ""
        nSuccess = False

        ' ensure that the correct feature flag is checked before saving tthe settings
        If (g_nActiveLicenseFlag = 0) Then
            DemoOnlyMessage("Save Custom Presets")
            Exit Sub
        End If

        ' force all the preset menu choices to unchecked.

        ' 27 apr 2006 now set save as custom preset only

        ' 13feb2006: set the load image as a saved setting
        MenuPresetFRB.Checked = False
        MenuPresetOldFRB.Checked = False
        MenuPresetMajorBank.Checked = False
        MenuPresetX9.Checked = False
        MenuPresetMICRMatch.Checked = False
        MenuMMArchive.Checked = False
        MenuPresetBalance.Checked = False
        MenuPresetIQA.Checked = False
        MenuPresetIQAECCHO.Checked = False
        MenuPresetPersonalCheck.Checked = False
        MenuPresetCustom.Checked = True
        MenuPresetPrintCompatible.Checked = False
        MenuPresetBadCharacters.Checked = False
        MenuPresetOriginallyPaper.Checked = False
        Enable_UserInterfaceOptions()

        ' get the q config ini filename to save the data structures into
        g_SavePresetDialog.FileName = g_strINIFilename
        g_SavePresetDialog.InitialDirectory = g_strINIDirectory
        ' The dialog accepts a new file name and asks before replacing an existing one.
        g_SavePresetDialog.CheckFileExists = False
        g_SavePresetDialog.OverwritePrompt = True
        g_SavePresetDialog.Title = "Save Custom Presets File"
        g_SavePresetDialog.Filter = "QPR Files|*.QPR|All Files|*.*"

        ' now show and get the user selection 
        ' and restore the save dir when returning from the dialog
        '7 Nov 2005 fix title bug for save dialog
        If (g_SavePresetDialog.ShowDialog = System.Windows.Forms.DialogResult.OK) Then
            restorestring = g_SavePresetDialog.FileName
        Else
            ' clear the file name and dir, then exit the load
            ' this forces a file dropdown screen for all operations.. desired
            g_strINIFilename = ""
            Exit Sub
        End If
        ' ShowDialog does not change InitialDirectory, so this keeps the folder set before the
        ' dialog rather than the folder of the saved file.
        g_strINIDirectory = g_SavePresetDialog.InitialDirectory

        ' save the filename in a global INI dir an name struct, then we are done here
        g_strINIFilename = restorestring

        ' 30 may 2006 clear the old qualifier and corrector results
        '            note that the correct results flag is not changed 
        '            since it needs to stay set for the main app state machine
        ' q said result code is 0 for running
        ' c said result code is 0 for running
        ' correctresults is 0 for the next step (2nd pass)
        g_nActiveQualifierResult = 0
        g_nActiveCorrectorResult = CORRECT_NONE
        g_nActiveCorrectTIFFResult = 0
        T_QualifierStatus.Text = ""
        T_QualifierStatus.BackColor = Color.White
        T_QualifierStatus.ForeColor = Color.Black

        ' get the current GUI settings and update 
        ' the global q settings data structures
        F_SaveGUISettings()

        ' now save the data access dll based global q settings into the new file
        nSuccess = FIO.F_SaveSettingsFile(restorestring)
        If (nSuccess = False) Then
            strErrorMessage = String.Format("There was a problem saving the presets file: ")
            strErrorMessage = strErrorMessage + restorestring
            MessageBox.Show(strErrorMessage, "X9 Qualifier Save Custom Presets Error")
            ' On failure, the title and recent list are untouched, but g_strINIFilename already
            ' names the failed file.
            Exit Sub
        End If

        ' 17 aug 2011 use the preset filename in the gui
        strPresetFileNameOnly = Path.GetFileNameWithoutExtension(restorestring)
        strWindowTitle = strPresetFileNameOnly + " Custom "
        Call CreateAppTitleBar(strWindowTitle)

        ' The file is added to the recent list only after a successful write.
        g_PresetsList.Add(restorestring)

        Exit Sub
    End Sub

End Class
