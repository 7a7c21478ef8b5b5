Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' What the menus ask of the running program: each test runs in the program's own main window
''' (FormHost), as a new user of the free version starts it. The tests take turns (one collection),
''' each with a display of its own.
''' </summary>
Friend Module MenuTestFiles

    ''' <summary>
    ''' An X9.37 file (ASCII, lengths big-endian) of one cash letter and one bundle of nItems $10.00
    ''' items with no images.
    ''' </summary>
    Public Function WriteItems(ByVal nItems As Integer) As String
        ' The file goes straight into Home and is always named day1.x937, so another call
        ' overwrites it; other tests rely on this name for the .sum, .log and .ana files derived
        ' from it.
        Dim strPath As String = Path.Combine(Home, "day1.x937")
        ' The three opening records come before the items and three closing records follow them,
        ' so a file of nItems items holds nItems + 6 records.
        Dim aRecords As New List(Of String) From {
            "0103T12345678098765432120260101" & "1200N" & "DEST BANK".PadRight(18) & "ORIGIN BANK".PadRight(18) & " US",
            "100112345678098765432120260101202601011200IGCL000001",
            "200112345678098765432120260101" & "20260101BUNDLE0001000101123456780"}
        For nItem As Integer = 1 To nItems
            ' Every item carries the amount 0000001000, ten dollars in cents, and its own sequence
            ' number: item 1 gets 000000000000001 and item 12 gets 000000000000012.
            aRecords.Add("25" & Space(16) & "123456780" & "12345".PadRight(20) & "0000001000" & nItem.ToString("D15") & "G 1Y000")
        Next
        ' The totals are nItems times 1000 cents. For three items this gives 3000, written as
        ' 000000003000 in twelve digits.
        aRecords.Add("700001" & (nItems * 1000).ToString("D12") & "00000000000000000")
        ' The same count and total appear again here, in eight and fourteen digits. For three
        ' items that is 00000003 and 00000000003000.
        aRecords.Add("90000001" & nItems.ToString("D8") & (nItems * 1000).ToString("D14") & "000000000")
        ' The record count is nItems + 6, the items plus the six fixed records. For three items
        ' this is 00000009.
        aRecords.Add("99000001" & (nItems + 6).ToString("D8") & nItems.ToString("D8") & (nItems * 1000).ToString("D16"))
        ' Each record is padded with spaces to 80 characters before ASCII encoding. PadRight never
        ' shortens a string, so a record longer than 80 characters would be written as it is.
        WriteRecords(strPath, aRecords.Select(Function(strRecord) Encoding.ASCII.GetBytes(strRecord.PadRight(80))))
        Return strPath
    End Function

    ''' <summary>
    ''' A viewer program: a shell script that notes its name and arguments, one run a line.
    ''' </summary>
    Public Function WriteViewer(ByVal strName As String) As String
        ' Viewer scripts are written into Home, next to the runs file they report to.
        Dim strPath As String = Path.Combine(Home, strName)
        ' The script appends its own file name, without the folder, and all its arguments as one
        ' line to the runs file. Because it appends with >>, several runs build up one line each
        ' and are never overwritten.
        File.WriteAllText(strPath, "#!/bin/sh" & vbLf & "echo ""$(basename ""$0"") $*"" >> """ & ViewerRuns() & """" & vbLf)
        ' The test waits for chmod to finish so that the script is executable before any menu
        ' tries to start it.
        Process.Start("chmod", "+x """ & strPath & """").WaitForExit()
        Return strPath
    End Function

    Public Function ViewerRuns() As String
        ' Every viewer written by WriteViewer appends to this one file, so a test reads the runs
        ' of all its viewers together.
        Return Path.Combine(Home, "viewer-runs.txt")
    End Function

    ''' <summary>
    ''' The viewer runs noted so far, once nRuns are there (viewers start without being waited for).
    ''' </summary>
    Public Function ReadViewerRuns(ByVal nRuns As Integer) As String()
        ' WaitFor keeps checking until the file exists and has at least nRuns lines. A missing
        ' file does not count as zero lines, because File.Exists is checked first.
        WaitFor(Function() File.Exists(ViewerRuns()) AndAlso File.ReadAllLines(ViewerRuns()).Length >= nRuns)
        ' The file is read again after the wait, so the result can hold more than nRuns lines if
        ' further runs arrived in between.
        Return File.ReadAllLines(ViewerRuns())
    End Function

    Public Function Globals() As X9Qualifier.vbax9globals
        ' The program's globals come from the member VBG and are cast to vbax9globals; the tests
        ' read and set their viewer, folder and file fields through this.
        Return CType(Member("VBG"), X9Qualifier.vbax9globals)
    End Function

    Public Function Box(ByVal strName As String) As Control
        ' A window control is found by its member name. The cast fails if that member is not a
        ' Control.
        Return CType(Member(strName), Control)
    End Function

    ''' <summary>Test File on strSource, as the user presses it.</summary>
    Public Sub TestFile(ByVal strSource As String)
        ' The source path goes into the same box the user types into, and then the Go button is
        ' clicked, so the program reads the file from the box as it would for a user.
        Box("T_Filename").Text = strSource
        CType(Member("QualifierGo"), Button).PerformClick()
        ' DoEvents handles the window messages waiting after the click before the caller goes on
        ' to its checks.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The common dialog behind a dialog window (file and folder pickers), or Nothing.
    ''' </summary>
    Public Function CommonDialogOf(ByVal oDialog As Form) As CommonDialog
        ' The dialog window is asked through reflection for a private instance field named owner.
        Dim oOwner As Reflection.FieldInfo = oDialog.GetType().GetField("owner", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        If oOwner Is Nothing Then
            ' A dialog whose class has no owner field is not a picker, so the result is Nothing.
            Return Nothing
        End If
        ' TryCast also gives Nothing when the owner holds something other than a CommonDialog.
        Return TryCast(oOwner.GetValue(oDialog), CommonDialog)
    End Function

    ''' <summary>
    ''' Answers the next file or folder picker with strPath: a file picker gets it typed into its
    ''' file name box and its Open or Save button pressed; a folder picker gets it selected and OK.
    ''' </summary>
    Public Sub AnswerPicker(ByVal strPath As String)
        ' The handler stays in OnDialog until a dialog appears, so the picker must be set up
        ' before the menu click that opens it.
        OnDialog = Function(oDialog)
                       Dim oPicker As CommonDialog = CommonDialogOf(oDialog)
                       ' The handler clears itself before it acts, so only the next dialog is
                       ' answered and later dialogs are left alone.
                       OnDialog = Nothing
                       If TypeOf oPicker Is FileDialog Then
                           ' The private name box of the file dialog is filled in, as if the user
                           ' had typed the path.
                           PickerPart(Of ComboBox)(oPicker, "fileNameComboBox").Text = strPath
                           ' Pressing the dialog's own Open or Save button lets the dialog check
                           ' the typed path itself.
                           PickerPart(Of Button)(oPicker, "openSaveButton").PerformClick()
                       Else
                           ' A folder picker has no box to type into, so its SelectedPath is set
                           ' and the window is closed with OK.
                           CType(oPicker, FolderBrowserDialog).SelectedPath = strPath
                           oDialog.DialogResult = DialogResult.OK
                       End If
                       Return False
                   End Function
    End Sub

    Private Function PickerPart(Of T)(ByVal oPicker As CommonDialog, ByVal strField As String) As T
        ' The field is always looked up on FileDialog, not on the picker's own type, because the
        ' private parts are declared there. T must match the field's type, or the cast fails.
        Return CType(GetType(FileDialog).GetField(strField, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(oPicker), T)
    End Function

    ''' <summary>
    ''' Answers the next dialog by clicking its button strButton.
    ''' </summary>
    Public Sub AnswerButton(ByVal strButton As String)
        OnDialog = Function(oDialog)
                       ' All controls are searched, including nested ones, so a button inside a
                       ' panel is still found.
                       For Each oButton As Button In AllControls(oDialog).OfType(Of Button)()
                           ' Accelerator marks are removed before comparing, so a button captioned
                           ' &Yes matches Yes.
                           If oButton.Text.Replace("&", "") = strButton Then
                               ' The answer is recorded as title, colon, button before the click,
                               ' in the same form as the other entries that tests check in
                               ' Dialogs.
                               Dialogs.Add(oDialog.Text & ": " & strButton)
                               oButton.PerformClick()
                               ' The handler is cleared only after a button matched. A dialog
                               ' without that button leaves it waiting for a later dialog.
                               OnDialog = Nothing
                               Return False
                           End If
                       Next
                       ' True is returned only when no button matched, while False follows a
                       ' click. Only the shown handlers decide this value.
                       Return True
                   End Function
    End Sub

    ''' <summary>A control of a dialog, by its name.</summary>
    Public Function Named(ByVal oDialog As Form, ByVal strName As String) As Control
        ' First throws InvalidOperationException when no control has that name, so a renamed
        ' control fails loudly instead of returning Nothing.
        Return AllControls(oDialog).First(Function(oControl) oControl.Name = strName)
    End Function

    Public Function AllControls(ByVal oParent As Control) As IEnumerable(Of Control)
        ' Each child comes before its own descendants, depth first. The sequence is lazy, so it
        ' reads the current controls each time it is enumerated.
        Return oParent.Controls.Cast(Of Control)().SelectMany(Function(oChild) {oChild}.Concat(AllControls(oChild)))
    End Function

    Public Function IniSettings() As String()
        ' The settings file is read from the folder that ProgramRunner.SettingsFolder gives for
        ' Home, as it is on disk at the moment of the call.
        Return File.ReadAllLines(Path.Combine(ProgramRunner.SettingsFolder(Home), "X9Qualifier.ini"))
    End Function
End Module

''' <summary>
''' The Qualifier Presets menu: each entry sets the Test Selection boxes to its profile, checks its
''' own entry and names itself in the title.
''' </summary>
<Collection("Program window")>
Public Class PresetMenuTests

    Private Shared Function CheckedBoxes() As String
        Dim aNames As New List(Of String)
        ' Only check boxes somewhere under the TabTIFF control are counted.
        For Each oBox As CheckBox In AllControls(Box("TabTIFF")).OfType(Of CheckBox)()
            ' The first four characters of the name are dropped. For example, B_OpBalance becomes
            ' Balance and B_OpType becomes Type.
            If oBox.Checked Then aNames.Add(oBox.Name.Substring(4))
        Next
        ' An ordinal sort makes the result independent of culture, and the expected lists are
        ' sorted the same way before being compared.
        aNames.Sort(StringComparer.Ordinal)
        Return String.Join(" ", aNames)
    End Function

    ''' <summary>
    ''' These groups of box names, after the four-character prefix, are joined to build the expected
    ''' profile of each preset.
    ''' </summary>
    Private Const X9_181 As String = "BW CompG4 DataMismatch EndianDir MissingImage MissingTags NotTIFF PrivateTags Res200dpi Resolution SubFile TIFFOptions ValidEOFB WrongDataType X937Format"
    Private Const IQA As String = "CompSize Corners Decompression Dimensions ImageDarkness ImageSkew SpotNoise"
    Private Const WITHIN_181 As String = "FillOrder MultipleStrips Orientation PhotoInterp"

    <Fact>
    Public Sub EachPresetSetsItsProfileCheckMarkAndTitle()
        ' When InProgram says no, the test returns at once and passes without checking anything.
        If Not InProgram(Me) Then Return
        Dim aProfiles(,) As String = {
            {"MenuPresetFRB", "Federal Reserve Bank", X9_181 & " " & WITHIN_181 & " Balance CompSize Dimensions Type"},
            {"MenuPresetOldFRB", "FRB Pre-11/17/2008", X9_181 & " " & WITHIN_181 & " Balance Type"},
            {"MenuPresetMajorBank", "Major Bank Format", X9_181 & " Balance CompSize Dimensions Type"},
            {"MenuPresetX9", "X9.100-181", X9_181},
            {"MenuPresetPrintCompatible", "IRD Print", X9_181 & " Dimensions PrintReady"},
            {"MenuPresetIQA", "Image Quality Assurance", X9_181 & " " & IQA},
            {"MenuPresetIQAECCHO", "IQA ECCHO", X9_181 & " " & IQA & " Balance Type"},
            {"MenuPresetPersonalCheck", "Personal Check", "Dimensions"},
            {"MenuPresetMICRMatch", "MICR Match", "Decompression MICRMismatch"},
            {"MenuMMArchive", "MICR Match Archive", "Decompression MICRMismatch MissingImage X937Format"},
            {"MenuPresetBalance", "Balance", "Balance"},
            {"MenuPresetBadCharacters", "Bad Characters", "BadChars"},
            {"MenuPresetOriginallyPaper", "Not Originally Paper", "Decompression MICRMismatch"}}
        ' The width is set to 9 here so that the Personal Check check below shows the preset
        ' writing its own 6.25 over it.
        Box("T_PCDimMaxWidth").Text = "9"
        ' The confidence and threshold start at 80 and 0 so that the final check shows the presets
        ' changed them.
        Box("T_MinMicrConfidence").Text = "80"
        Box("T_MinRCCThreshold").Text = "0"

        For nI As Integer = 0 To aProfiles.GetUpperBound(0)
            Click(aProfiles(nI, 0))
            Dim aExpected As List(Of String) = aProfiles(nI, 2).Split(" "c).ToList()
            aExpected.Sort(StringComparer.Ordinal)
            ' The checked boxes must match the profile exactly, so a box that stays checked from
            ' the previous preset makes the test fail.
            Assert.Equal(String.Join(" ", aExpected), CheckedBoxes())
            ' The title must end with a dash and the preset's name.
            Assert.EndsWith(" - " & aProfiles(nI, 1), Form.Text)
            For nJ As Integer = 0 To aProfiles.GetUpperBound(0)
                ' For each pair the result is True only when nI equals nJ, so exactly one preset
                ' entry may be checked at a time.
                Assert.Equal(nI = nJ, CType(Member(aProfiles(nJ, 0)), MenuItem).Checked)
            Next
            If aProfiles(nI, 0) = "MenuPresetPersonalCheck" Then
                Assert.Equal({"4.2", "6.25", "2.28", "4.52"}, {Box("T_PCDimMinWidth").Text, Box("T_PCDimMaxWidth").Text, Box("T_PCDimMinHeight").Text, Box("T_PCDimMaxHeight").Text})
            End If
        Next
        ' Test File hands the engine the Not Originally Paper threshold when the confidence is 0
        ' and the threshold above 50.
        Assert.Equal({"0", "100"}, {Box("T_MinMicrConfidence").Text, Box("T_MinRCCThreshold").Text})
    End Sub

    <Fact>
    Public Sub CustomKeepsTheBoxesAsTheUserSetThem()
        If Not InProgram(Me) Then Return
        ' Balance is chosen first so that the Type box checked by hand next is a change from that
        ' preset.
        Click("MenuPresetBalance")
        CType(Member("B_OpType"), CheckBox).Checked = True

        ' Choosing Custom must keep both Balance and Type exactly as they are.
        Click("MenuPresetCustom")

        Assert.Equal("Balance Type", CheckedBoxes())
        Assert.True(CType(Member("MenuPresetCustom"), MenuItem).Checked)
        Assert.False(CType(Member("MenuPresetBalance"), MenuItem).Checked)
        Assert.EndsWith(" - Custom Format", Form.Text)
    End Sub
End Class

''' <summary>
''' Custom presets files (File menu): save, load, the recent list on the Qualifier Presets menu,
''' and clearing that list. They are for licensed users; the test sets the licence flag.
''' </summary>
<Collection("Program window")>
Public Class CustomPresetsTests

    Private Shared Function RecentEntries() As String()
        ' Entries whose Tag holds a String are counted as recent files, while the fixed entries of
        ' the menu are left out.
        Return CType(Member("MenuQPresets"), MenuItem).MenuItems.Cast(Of MenuItem)().Where(Function(oItem) TypeOf oItem.Tag Is String).Select(Function(oItem) oItem.Text).ToArray()
    End Function

    <Fact>
    Public Sub SavedPresetsComeBackFromTheFileMenuAndTheRecentList()
        If Not InProgram(Me) Then Return
        Dim strPresets As String = Path.Combine(Home, "Daily.QPR")
        ' The licence flag is set to 1 because the save and load entries give the demo message
        ' otherwise.
        SetMember("g_nActiveLicenseFlag", 1)
        Click("MenuPresetBalance")

        AnswerPicker(strPresets)
        ' The picker answer must be in place before this click, because the click opens the Save
        ' picker.
        Click("MenuSaveSettings")

        Assert.Contains("OpBalance=Yes", File.ReadAllLines(strPresets))
        Assert.Contains("OpCompG4=No", File.ReadAllLines(strPresets))
        ' The title takes the file's name without its extension, Daily, and adds Custom to it.
        Assert.EndsWith(" - Daily Custom", Form.Text)
        Assert.True(CType(Member("MenuPresetCustom"), MenuItem).Checked)
        Assert.Equal(1, RecentEntries().Length)
        Assert.EndsWith(strPresets, RecentEntries()(0))

        Click("MenuPresetX9")
        ' The last entry of the menu is clicked, which is taken to be the file just saved.
        CType(Member("MenuQPresets"), MenuItem).MenuItems.Cast(Of MenuItem)().Last().PerformClick()
        Assert.True(CType(Member("B_OpBalance"), CheckBox).Checked)
        Assert.False(CType(Member("B_OpCompG4"), CheckBox).Checked)
        Assert.EndsWith(" - Daily Custom", Form.Text)

        Click("MenuPresetX9")
        AnswerPicker(strPresets)
        Click("MenuLoadSettings")
        Assert.True(CType(Member("B_OpBalance"), CheckBox).Checked)
        Assert.False(CType(Member("B_OpCompG4"), CheckBox).Checked)
        ' Loading a file that is already listed keeps the list at one entry, without adding it a
        ' second time.
        Assert.Equal(1, RecentEntries().Length)
    End Sub

    <Fact>
    Public Sub ClearEmptiesTheRecentListForGood()
        If Not InProgram(Me) Then Return
        SetMember("g_nActiveLicenseFlag", 1)
        ' One file is saved first so that there is something on the list to clear.
        AnswerPicker(Path.Combine(Home, "Daily.QPR"))
        Click("MenuSaveSettings")
        Assert.Equal(1, RecentEntries().Length)

        Click("MenuClearList")

        Assert.Empty(RecentEntries())
        Assert.DoesNotContain(" - ", Form.Text)
        ' The stored first list entry is read back with an empty default, so this passes whether
        ' the value is blank or removed.
        Assert.Equal("", Interaction.GetSetting("X9Qualifier", "PresetsList", "FileName1", ""))
    End Sub
End Class

''' <summary>
''' The View Details and View Analysis menus: in the free version each answers with the demo
''' message; behind the licence check each opens the configured viewer on its file.
''' </summary>
<Collection("Program window")>
Public Class ViewMenuTests

    <Fact>
    Public Sub FreeVersionAnswersWithTheDemoMessage()
        If Not InProgram(Me) Then Return
        ' The order matters: the checks below expect View Summary first, at index 0, and Save
        ' Custom Presets ninth, at index 8.
        Dim aEntries() As String = {"MenuViewSummary", "MenuViewReportXML", "MenuViewReportPDF", "MenuViewSuspects",
                                    "MenuViewPickList", "MenuViewLog", "MenuViewAnalysis", "MenuLoadSettings", "MenuSaveSettings"}
        For Each strEntry As String In aEntries
            Click(strEntry)
        Next
        ' View Destination is clicked last, outside the list, because with no destination chosen
        ' it answers with its own message.
        Click("MenuViewDest")

        ' Each click must add exactly one dialog, so nine entries and View Destination give ten.
        Assert.Equal(aEntries.Length + 1, Dialogs.Count)
        For nI As Integer = 0 To aEntries.Length - 1
            Assert.Contains("The X9 Qualifier Free Version does not support this operation.", Dialogs(nI))
        Next
        Assert.StartsWith("View Summary: ", Dialogs(0))
        Assert.StartsWith("Save Custom Presets: ", Dialogs(8))
        Assert.Equal("View X9.37 Destination: A destination file has not been selected.", Dialogs(9))
    End Sub

    <Fact>
    Public Sub LicensedViewsOpenTheConfiguredViewerOnTheirFile()
        If Not InProgram(Me) Then Return
        ' Three items are enough to give results for the summary, log, analysis and pick list
        ' views.
        Dim strSource As String = WriteItems(3)
        Dim strDest As String = Path.Combine(Home, "out.x937")
        ' Three recording scripts stand in as the viewers, so each run shows which viewer was
        ' started with which arguments.
        Globals().g_strTextViewer = WriteViewer("text-viewer")
        Globals().g_strX9Viewer = WriteViewer("x9-viewer")
        Globals().g_strXMLViewer = WriteViewer("xml-viewer")
        SetMember("g_nActiveLicenseFlag", 1)
        ' The run's output folder is read only after Test File, as the expected paths below are
        ' built from it.
        TestFile(strSource)
        Dim strResults As String = Globals().g_ax9resultsDir
        Box("T_CorrectorDest").Text = strDest
        ' Dialogs is cleared here so that the final empty check covers only the six view clicks.
        Dialogs.Clear()

        For Each strEntry As String In {"MenuViewSummary", "MenuViewLog", "MenuViewAnalysis", "MenuViewPickList", "MenuViewSuspects", "MenuViewDest"}
            Click(strEntry)
        Next

        ' Viewers are started without waiting, so they may note their runs in any order.
        Dim aExpected() As String = {"text-viewer " & strResults & "\day1.x937.sum",
                                     "text-viewer " & strResults & "\day1.x937.log",
                                     "text-viewer " & strResults & "\day1.x937.ana",
                                     "text-viewer " & Globals().g_PickFile,
                                     "x9-viewer -V 937 -P " & Globals().g_PickFile & " " & strSource,
                                     "x9-viewer -V 937 " & strDest}
        ' Both lists are sorted the same way, so the order in which viewers finish does not
        ' matter.
        Array.Sort(aExpected, StringComparer.Ordinal)
        ' The test waits for six lines, one for each click.
        Dim aRuns() As String = ReadViewerRuns(6)
        Array.Sort(aRuns, StringComparer.Ordinal)
        Assert.Equal(aExpected, aRuns)
        Assert.Empty(Dialogs)
    End Sub

    ''' <summary>
    ''' The report templates are the product's own files, which this build does not ship, so both
    ''' report views stop at their copy with their own message and start no viewer.
    ''' </summary>
    <Fact>
    Public Sub LicensedReportViewsStopWithoutTheirTemplate()
        If Not InProgram(Me) Then Return
        SetMember("g_nActiveLicenseFlag", 1)
        TestFile(WriteItems(1))
        ' Dialogs is cleared so the check below holds only the two report messages.
        Dialogs.Clear()

        Click("MenuViewReportXML")
        Click("MenuViewReportPDF")

        Assert.Equal({"View XML Report: There was a problem copying the XML format file.",
                      "View PDF Report: There was a problem creating the PDF template file."}, Dialogs)
    End Sub
End Class

''' <summary>
''' The File menu's own entries and the Help menu's About box.
''' </summary>
<Collection("Program window")>
Public Class FileAndHelpMenuTests

    <Fact>
    Public Sub FileMenuPickersSetSourceDestinationAndFolders()
        If Not InProgram(Me) Then Return
        Dim strWork As String = Path.Combine(Home, "work")
        Dim strResults As String = Path.Combine(Home, "results")
        ' The source file is created first, so the picker is given a path that exists.
        AnswerPicker(WriteItems(1))
        Click("MenuSourceFile")
        AnswerPicker(Path.Combine(Home, "out.x937"))
        Click("MenuDestFile")
        AnswerPicker(strWork)
        Click("MenuWorkingDir")
        AnswerPicker(strResults)
        Click("MenuResultsDir")

        ' The Source File picker's path lands in the file name box.
        Assert.Equal(Path.Combine(Home, "day1.x937"), Box("T_Filename").Text)
        Assert.Equal(Path.Combine(Home, "out.x937"), Box("T_CorrectorDest").Text)
        Assert.Equal(strWork, Globals().g_ax9workingDir)
        ' The report file is the source file's name plus .xml, placed in the new working folder.
        Assert.Equal(strWork & "\day1.x937.xml", Globals().g_ReportFile)
        Assert.Equal(strResults, Globals().g_ax9resultsDir)
    End Sub

    ''' <summary>
    ''' Cancel Current Operation stops a Test File run at its next progress report; with nothing
    ''' running it says so and leaves the next run alone.
    ''' </summary>
    <Fact>
    Public Sub CancelStopsTheRunningOperation()
        If Not InProgram(Me) Then Return
        Dim oLib As MelsaRia.X9Lib.IX9qLib = CType(Member("x9qobj"), MelsaRia.X9Lib.IX9qLib)
        Click("MenuAbortOp")
        ' With nothing running, Cancel gives exactly one message, and Single fails if there are
        ' none or more than one.
        Assert.Equal("Cancel Current Operation: There is no operation in progress to cancel.", Dialogs.Single())
        ' That first cancel must leave the progress status at Go, or the next run would start
        ' already stopped.
        Assert.Equal(MelsaRia.X9Lib.X9ProgressStatus.Go, oLib.ProgressStatus)

        Dim oCancel As New Timer()
        ' The timer checks every 50 milliseconds whether an operation has started.
        oCancel.Interval = 50
        AddHandler oCancel.Tick, Sub()
                                     If CInt(Member("g_nActiveOperation")) <> 0 Then
                                         ' The timer stops before clicking, so Cancel is clicked
                                         ' only once.
                                         oCancel.Stop()
                                         Click("MenuAbortOp")
                                     End If
                                 End Sub
        oCancel.Start()
        ' Two thousand items keep the run going long enough for the timer to see it running.
        TestFile(WriteItems(2000))
        ' Stopping the timer again covers a run that ended before the timer fired.
        oCancel.Stop()

        Assert.Contains("stopped", Box("T_QualifierStatus").Text)
        Assert.Equal(0, CInt(Member("g_nActiveOperation")))
    End Sub

    <Fact>
    Public Sub ExitClosesTheWindowAndSavesTheSettings()
        If Not InProgram(Me) Then Return
        ' The Balance preset gives a known mix of boxes, so the saved file can be checked for one
        ' Yes and one No.
        Click("MenuPresetBalance")

        Click("ExitApp")

        ' After Exit the main window must be disposed, not just hidden.
        Assert.True(Form.IsDisposed)
        Assert.Contains("OpBalance=Yes", IniSettings())
        Assert.Contains("OpCompG4=No", IniSettings())
    End Sub

    <Fact>
    Public Sub AboutShowsTheProgramsOwnValues()
        If Not InProgram(Me) Then Return
        Dim oLib As MelsaRia.X9Lib.IX9qLib = CType(Member("x9qobj"), MelsaRia.X9Lib.IX9qLib)
        Dim strVersion As String = ""
        Dim aLabels As New Dictionary(Of String, String)
        ' The library reports its version string here, and the About box is expected to show the
        ' same text.
        oLib.GetVersion(strVersion, 0, 0, 0, 0)
        OnDialog = Function(oDialog)
                       ' Only the dialog's top-level controls are read, keyed by name, and a later
                       ' control with the same name replaces an earlier one.
                       For Each oLabel As Control In oDialog.Controls
                           aLabels(oLabel.Name) = oLabel.Text
                       Next
                       ' OK is pressed from inside the handler so that the About box closes before
                       ' the checks run.
                       CType(Named(oDialog, "AboutOK"), Button).PerformClick()
                       OnDialog = Nothing
                       Return False
                   End Function

        Click("AboutDialog")

        ' IntPtr.Size is 8 only in a 64-bit process, and only then is x64 expected in the version
        ' text.
        Assert.Equal("X9 Qualifier" & If(IntPtr.Size = 8, " x64", "") & " V3.27", aLabels("AboutX9QVersion"))
        Assert.Equal("Basic Edition", aLabels("AboutEditionStyle"))
        Assert.Equal("AX9Lib Version " & strVersion, aLabels("AboutAx9LibVersion"))
        Assert.Equal("X9QLib COM Version " & strVersion, aLabels("AboutCOMVersion"))
        Assert.Equal("License: " & CStr(Member("g_strAX9LibLicenseAvailability")), aLabels("AboutAx9LibLicense"))
        Assert.Equal("AMPLib Functions Not Available", aLabels("AboutAMPLibLicense"))
        Assert.Equal(CStr(Member("g_strAMPLibLicenseAvailability")), aLabels("AboutAMPLibLicenseDetails"))
        Assert.NotEqual("", strVersion)
        ' No About window may remain open after OK.
        Assert.Empty(Application.OpenForms.OfType(Of X9Qualifier.AboutDlgForm)())
    End Sub
End Class

''' <summary>
''' The Setup menu: folder and file defaults, viewer applications, cleaning the working folder,
''' and the debug trace log.
''' </summary>
<Collection("Program window")>
Public Class SetupMenuTests

    <Fact>
    Public Sub FolderDefaultsSetTheFoldersAndRenameTheWorkingFiles()
        If Not InProgram(Me) Then Return
        Dim strWork As String = Path.Combine(Home, "work")
        ' The source name is set first, because the working file names below are derived from
        ' day1.x937.
        Box("T_Filename").Text = Path.Combine(Home, "day1.x937")
        OnDialog = Function(oDialog)
                       Named(oDialog, "T_WorkingDir").Text = strWork
                       ' The results folder is set to Home itself.
                       Named(oDialog, "T_ResultsDir").Text = Home
                       CType(Named(oDialog, "OK_Button"), Button).PerformClick()
                       OnDialog = Nothing
                       Return False
                   End Function

        Click("MenuSetupFolderFileDefault")

        Assert.Equal(strWork, Globals().g_ax9workingDir)
        Assert.Equal(Home, Globals().g_ax9resultsDir)
        ' Each working file is the source file's name plus its own extension, inside the new
        ' working folder.
        Assert.Equal(strWork & "\day1.x937.xml", Globals().g_ReportFile)
        Assert.Equal(strWork & "\day1.x937.lst", Globals().g_PickFile)
        Assert.Equal(strWork & "\day1.x937.ana", Globals().g_AnalysisFile)
    End Sub

    <Fact>
    Public Sub ViewerApplicationsAreKeptOnOKOnly()
        If Not InProgram(Me) Then Return
        Dim strText As String = Globals().g_strTextViewer
        OnDialog = Function(oDialog)
                       Named(oDialog, "T_txtViewer").Text = "/bin/false"
                       ' The box is changed and then Cancel is pressed, to show that Cancel throws
                       ' the change away.
                       CType(Named(oDialog, "Cancel_Button"), Button).PerformClick()
                       OnDialog = Nothing
                       Return False
                   End Function
        Click("MenuSetupViewerApplications")
        Assert.Equal(strText, Globals().g_strTextViewer)

        OnDialog = Function(oDialog)
                       Named(oDialog, "T_X9Viewer").Text = "/bin/true"
                       Named(oDialog, "T_txtViewer").Text = "/bin/cat"
                       CType(Named(oDialog, "OK_Button"), Button).PerformClick()
                       OnDialog = Nothing
                       Return False
                   End Function
        Click("MenuSetupViewerApplications")
        Assert.Equal("/bin/true", Globals().g_strX9Viewer)
        Assert.Equal("/bin/cat", Globals().g_strTextViewer)

        ' Restore Defaults takes the viewer from the registered open command, which may be unquoted.
        Using oKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey("X9.37 Image Files\shell\open\command")
            ' The open command is stored without quotes and with a %1 argument after the program
            ' path.
            oKey.SetValue("", "/opt/x9viewer/x9viewer %1")
        End Using
        OnDialog = Function(oDialog)
                       ' Restore Defaults is pressed before OK, so OK saves the restored values.
                       CType(Named(oDialog, "B_ViewerRestoreDefaults"), Button).PerformClick()
                       CType(Named(oDialog, "OK_Button"), Button).PerformClick()
                       OnDialog = Nothing
                       Return False
                   End Function
        Click("MenuSetupViewerApplications")
        ' Only the path before the %1 argument is kept as the viewer.
        Assert.Equal("/opt/x9viewer/x9viewer", Globals().g_strX9Viewer)
        Assert.Equal("notepad.exe", Globals().g_strTextViewer)
    End Sub

    <Fact>
    Public Sub CleanWorkingDirectoryErasesItOnYes()
        If Not InProgram(Me) Then Return
        Dim strWork As String = Path.Combine(Home, "work")
        ' A subfolder and a file are created, so emptying the folder must remove both kinds of
        ' entry.
        Directory.CreateDirectory(Path.Combine(strWork, "sub"))
        File.WriteAllText(Path.Combine(strWork, "old.lst"), "x")
        ' The working folder is set directly in the globals, without going through the dialog.
        Globals().g_ax9workingDir = strWork

        ' No is answered first, and the file must survive.
        AnswerButton("No")
        Click("MenuSetupCleanWorkingDir")
        Assert.True(File.Exists(Path.Combine(strWork, "old.lst")))

        AnswerButton("Yes")
        Click("MenuSetupCleanWorkingDir")
        ' Yes empties the working folder but keeps the folder itself.
        Assert.True(Directory.Exists(strWork))
        Assert.Empty(Directory.GetFileSystemEntries(strWork))
    End Sub

    <Fact>
    Public Sub DebugLogIsEnabledViewedClearedAndDisabled()
        If Not InProgram(Me) Then Return
        Dim strWork As String = Path.Combine(Home, "work")
        Dim strLog As String = Path.Combine(strWork, "DebugLog.txt")
        Directory.CreateDirectory(strWork)
        Globals().g_ax9workingDir = strWork
        ' The recording viewer shows which file View Debug Log opens.
        Globals().g_strTextViewer = WriteViewer("text-viewer")

        Click("MenuEnableDebugLog")
        Assert.True(CType(Member("MenuEnableDebugLog"), MenuItem).Checked)
        Assert.False(CType(Member("MenuDisableDebugLog"), MenuItem).Checked)
        TestFile(WriteItems(1))
        ' The log is written to DebugLog.txt in the working folder during the Test File run.
        Assert.True(File.Exists(strLog))
        ' Dialogs is cleared so that the final checks see only the messages from here on.
        Dialogs.Clear()

        Click("MenuViewDebugLog")
        ' The viewer is started on the log's full path and started once only.
        Assert.Equal({"text-viewer " & strLog}, ReadViewerRuns(1))

        Click("MenuClearDebugLog")
        ' Clear deletes the log file instead of just emptying it.
        Assert.False(File.Exists(strLog))

        Click("MenuDisableDebugLog")
        Assert.False(CType(Member("MenuEnableDebugLog"), MenuItem).Checked)
        Click("MenuViewDebugLog")
        ' With the log turned off, View gives a message and starts no viewer.
        Assert.Equal("View Debug Log: The Debug Log is not enabled. Enable the log and try again.", Dialogs.Last())
        ' Every entry except the last must be absent, so this message is the only one since the
        ' clear.
        Assert.Empty(Dialogs.Take(Dialogs.Count - 1))
    End Sub
End Class
