Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The GUI's operations, run in this process as a user runs them: the program starts through its
''' own Sub Main, as from a command line with no arguments, with the settings file the test writes;
''' the test presses the form's buttons and answers each message box, by its title, as it appears.
''' The program runs as its free version; a test of what lies behind the licence check sets the
''' form's licence flags itself.
''' </summary>
Public Class GuiOperationTests
    Implements IDisposable

    Private ReadOnly m_strHome As String = NewHome()
    Private ReadOnly m_strWork As String = Path.Combine(m_strHome, "work")
    Private ReadOnly m_aArgs() As String = Environment.GetCommandLineArgs()
    Private m_oThread As Thread
    Private m_oForm As X9Qualifier.MainForm
    Private ReadOnly m_oAnswered As New HashSet(Of Form)
    ''' <summary>The program's arguments (none: the GUI).</summary>
    Private m_aProgramArgs() As String = {}

    ''' <summary>
    ''' Sets Mono's copy of the command line, which the form reads to tell a GUI start from a
    ''' command-line function (this process's own is the test runner's).
    ''' </summary>
    <DllImport("__Internal")>
    Private Shared Function mono_runtime_set_main_args(ByVal nArgs As Integer, ByVal aArgs() As String) As Integer
    End Function

    ''' <summary>
    ''' Starts the program with these settings (besides the working folder) and waits for its
    ''' main window, answering the free-version dialog.
    ''' </summary>
    Private Sub Start(ByVal ParamArray aSettings() As String)
        Dim strFolder As String = Path.Combine(m_strHome, "MelsaRia", "X9Qualifier")
        Directory.CreateDirectory(strFolder)
        Directory.CreateDirectory(m_strWork)
        File.WriteAllLines(Path.Combine(strFolder, "X9Qualifier.ini"), {"[X9Qualifier]", "WorkingDirectory=" & m_strWork, "ResultsDirectory=" & Path.Combine(m_strHome, "results")}.Concat(aSettings))
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", m_strHome)
        mono_runtime_set_main_args(1 + m_aProgramArgs.Length, {Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "X9Qualifier.exe")}.Concat(m_aProgramArgs).ToArray())
        m_oThread = New Thread(AddressOf X9Qualifier.MainForm.Main)
        m_oThread.IsBackground = True
        m_oThread.SetApartmentState(ApartmentState.STA)
        m_oThread.Start()
        ' The main window is shown before the free-version dialog.
        Do
            Thread.Sleep(100)
            Try
                m_oForm = Application.OpenForms.OfType(Of X9Qualifier.MainForm)().FirstOrDefault()
            Catch ex As InvalidOperationException
            End Try
        Loop While m_oForm Is Nothing
        Answer("X9 Qualifier - Free Version")
        ' The dialog's own loop may still run what is sent to the window: wait until the form's
        ' constructor has returned and Sub Main's loop runs the window.
        While OnForm(Function() New StackTrace().GetFrames().Any(Function(f) f.GetMethod()?.DeclaringType Is GetType(X9Qualifier.MainForm) AndAlso f.GetMethod().IsConstructor))
            Thread.Sleep(100)
        End While
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If m_oForm IsNot Nothing Then
            ' Closing the main window saves the settings and ends Sub Main.
            m_oForm.BeginInvoke(New MethodInvoker(AddressOf m_oForm.Close))
            m_oThread.Join(30000)
        End If
        mono_runtime_set_main_args(m_aArgs.Length, m_aArgs)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Nothing)
        Directory.Delete(m_strHome, True)
    End Sub

    ''' <summary>
    ''' The licence flags that the form's operations check (an unlicensed start leaves both 0).
    ''' </summary>
    Private Sub SetLicence(ByVal nQualifier As Integer, ByVal nImageLibrary As Integer)
        GetType(X9Qualifier.MainForm).GetField("g_nActiveLicenseFlag", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(m_oForm, nQualifier)
        GetType(X9Qualifier.MainForm).GetField("g_nAMPLibLicenseFlag", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(m_oForm, nImageLibrary)
    End Sub

    Private Function Find(ByVal strName As String) As Control
        Return m_oForm.Controls.Find(strName, True)(0)
    End Function

    ''' <summary>
    ''' Runs oAction on the form's thread and returns what it returns.
    ''' </summary>
    Private Function OnForm(Of T)(ByVal oAction As Func(Of T)) As T
        Return CType(m_oForm.Invoke(oAction), T)
    End Function

    Private Sub SetText(ByVal strName As String, ByVal strText As String)
        OnForm(Function()
                   Find(strName).Text = strText
                   Return True
               End Function)
    End Sub

    ''' <summary>
    ''' Ticks or clears Test Selection boxes as a user does (at start the free version clears all
    ''' but those of its preset).
    ''' </summary>
    Private Sub Check(ByVal bChecked As Boolean, ByVal ParamArray aNames() As String)
        OnForm(Function()
                   For Each strName As String In aNames
                       CType(Find(strName), CheckBox).Checked = bChecked
                   Next
                   Return True
               End Function)
    End Sub

    ''' <summary>
    ''' Brings the button's tab forward and presses it, as a user does, then answers each window of
    ''' aSteps in turn as it appears: "title" presses its OK, "title|button" that button (a
    ''' title's beginning names the window). Waits for the press to end.
    ''' </summary>
    Private Sub Press(ByVal strButton As String, ByVal ParamArray aSteps() As String)
        Press(strButton, Sub()
                             For Each strStep As String In aSteps
                                 Answer(strStep.Split("|"c)(0), If(strStep.Split("|"c).Skip(1).FirstOrDefault(), "OK"))
                             Next
                         End Sub)
    End Sub

    Private Sub Press(ByVal strButton As String, ByVal oSteps As Action)
        Dim oDone As New ManualResetEvent(False)
        Dim oError As Exception = Nothing
        m_oForm.BeginInvoke(New MethodInvoker(
            Sub()
                Try
                    Dim oButton As Button = CType(Find(strButton), Button)
                    Dim oPage As Control = oButton.Parent
                    While oPage IsNot Nothing
                        If TypeOf oPage Is TabPage Then CType(oPage.Parent, TabControl).SelectedTab = CType(oPage, TabPage)
                        oPage = oPage.Parent
                    End While
                    oButton.PerformClick()
                Catch ex As Exception
                    oError = ex
                Finally
                    oDone.Set()
                End Try
            End Sub))
        Try
            oSteps()
        Catch ex As Exception When oError IsNot Nothing
            Throw oError
        End Try
        Assert.True(oDone.WaitOne(60000), strButton & " did not end")
        Assert.Null(oError)
    End Sub

    ''' <summary>
    ''' Waits up to 30 seconds for a window, not yet answered, whose title begins with strTitle;
    ''' on its thread has oFill fill it in, then presses its button strButton.
    ''' </summary>
    Private Sub Answer(ByVal strTitle As String, Optional ByVal strButton As String = "OK", Optional ByVal oFill As Action(Of Form) = Nothing)
        Dim dtEnd As DateTime = DateTime.Now.AddSeconds(30)
        Dim oDialog As Form
        Do
            Assert.True(DateTime.Now < dtEnd, "no window """ & strTitle & """ appeared")
            Thread.Sleep(100)
            oDialog = OnForm(Function()
                                 ' A dialog object may show its window again once it is closed.
                                 m_oAnswered.RemoveWhere(Function(f) Not f.Visible)
                                 Return Application.OpenForms.Cast(Of Form)().FirstOrDefault(
                                     Function(f) f.Visible AndAlso f.Text.StartsWith(strTitle) AndAlso Not m_oAnswered.Contains(f))
                             End Function)
        Loop While oDialog Is Nothing
        m_oAnswered.Add(oDialog)
        oDialog.BeginInvoke(New MethodInvoker(
            Sub()
                oFill?.Invoke(oDialog)
                oDialog.Controls.OfType(Of Button)().First(Function(b) b.Text = strButton).PerformClick()
            End Sub))
    End Sub

    ''' <summary>
    ''' Presses strButton; in the file or folder dialog it opens (titled strTitle) types strFile,
    ''' if given, as the file name and presses strOK, and OK when the dialog asks (titled strAsk)
    ''' whether to create the file. Returns what the field strField shows then.
    ''' </summary>
    Private Function ChooseFile(ByVal strButton As String, ByVal strTitle As String, ByVal strOK As String, ByVal strFile As String, ByVal strField As String, Optional ByVal strAsk As String = Nothing) As String
        Press(strButton, Sub()
                             Answer(strTitle, strOK, Sub(oDialog) If strFile IsNot Nothing Then oDialog.ActiveControl.Text = strFile)
                             If strAsk IsNot Nothing Then Answer(strAsk, "OK")
                         End Sub)
        Return OnForm(Function() Find(strField).Text)
    End Function

    Private Function Status() As String
        Return OnForm(Function() Find("T_QualifierStatus").Text)
    End Function

    <Fact>
    Public Sub TestFileShowsTheNonConformingCountAndItsMessage()
        Dim strSource As String = Path.Combine(m_strHome, "day1.x9")
        WriteX9File(strSource, {Tiff(1400, 600, 4), Tiff(1400, 600, 1)})
        Start("FileName=" & strSource)

        Press("QualifierGo", "X9.37 Qualifier Report - Non-Conforming Count = 1")
        Assert.Equal("Non-Conforming Count = 1", Status())

        ' The images are 7 inches wide: with the Dimensions test on, a minimum of 7.5 fails both.
        Check(True, "B_OpDimensions")
        SetText("T_DimMinWidth", "7.5")
        Press("QualifierGo", "X9.37 Qualifier Report - Non-Conforming Count = 2")
        Assert.Equal("Non-Conforming Count = 2", Status())
    End Sub

    <Fact>
    Public Sub FileButtonsPutTheChosenFilesInTheirFields()
        Dim strSource As String = Path.Combine(m_strHome, "day1.x9")
        WriteX9File(strSource, {Tiff(1400, 600, 4)})
        Start("TIFFCorrectSingleFile=Yes")
        Dim strOut As String = Path.Combine(m_strHome, "out.x9")
        Assert.Equal(strSource, ChooseFile("SourceFile", "Select X9.37 Source File", "Open", strSource, "T_Filename"))
        Assert.Equal(strOut, ChooseFile("DestinationCorrectFile", "Select X9.37 Destination File", "Save", strOut, "T_CorrectorDest"))
        Assert.Equal(strSource, ChooseFile("B_SourceConvertToUCD", "Select Source File", "Open", strSource, "T_SourceConvertToUCD"))
        Assert.Equal(strOut, ChooseFile("B_DestinationConvertToUCD", "Select UCD Destination File", "Save", strOut, "T_DestinationConvertToUCD", "Save"))
        Assert.Equal(strOut, ChooseFile("DestinationCorrectMicrFile", "Select Destination File", "Save", strOut, "T_CorrectMicrDest", "Save"))
        Assert.Equal(strSource, ChooseFile("SourceTIFFCorrectPath", "Select Source File", "Open", strSource, "T_TIFFCorrectorSource"))
        Assert.Equal(strOut, ChooseFile("DestTIFFCorrectPath", "Select Destination File or Directory", "Save", strOut, "T_TIFFCorrectorDest"))
    End Sub

    <Fact>
    Public Sub TiffCorrectAndRepairWriteAGroup4File()
        Dim strSource As String = Path.Combine(m_strHome, "check.tif")
        Dim strDestination As String = Path.Combine(m_strHome, "out", "check.tif")
        File.WriteAllBytes(strSource, Tiff(1400, 600, 1))
        Start("TIFFCorrectSingleFile=Yes", "T_TIFFCorrectorSource=" & strSource, "T_TIFFCorrectorDest=" & strDestination)

        Press("TIFFCorrectFiles", "TIFF/JPEG Correct Files")
        Assert.False(File.Exists(strDestination))
        SetLicence(1, 2)
        ' A destination folder alone takes the source's file name: the source's own folder is refused.
        SetText("T_TIFFCorrectorDest", m_strHome & Path.DirectorySeparatorChar)
        Press("TIFFCorrectFiles", "TIFF/JPEG Correct Files")
        Assert.Equal(1, TiffTag(File.ReadAllBytes(strSource), 259))
        SetText("T_TIFFCorrectorDest", strDestination)
        For Each bRepair As Boolean In {False, True}
            Check(bRepair, "B_TIFFCorrectRepairImages")
            Press("TIFFCorrectFiles", If(bRepair, "TIFF/JPEG Repair Files", "TIFF/JPEG Correct Files"))
            Assert.Equal("Conversion was successful.", Status())
            Assert.Equal(4, TiffTag(File.ReadAllBytes(strDestination), 259))
            File.Delete(strDestination)
        Next
    End Sub

    ''' <summary>
    ''' The folders are chosen with the Source and Destination buttons (each dialog opens at the
    ''' folder of the file in its field). A folder run shows its progress window; its Cancel,
    ''' pressed while the first file is done, stops the run.
    ''' </summary>
    <Fact>
    Public Sub TiffFolderRunStopsAtItsProgressWindowsCancel()
        Dim strSource As String = Path.Combine(m_strHome, "scans")
        Dim strDestination As String = Path.Combine(m_strHome, "out")
        Directory.CreateDirectory(strSource)
        Directory.CreateDirectory(strDestination)
        For nI As Integer = 1 To 3
            File.WriteAllBytes(Path.Combine(strSource, "check" & nI & ".tif"), Tiff(1400, 600, 1))
        Next
        Start("TIFFCorrectSingleFile=No", "T_TIFFCorrectorSource=" & Path.Combine(strSource, "check1.tif"), "T_TIFFCorrectorDest=" & Path.Combine(strDestination, "check1.tif"))
        Assert.Equal(strSource & "\*.*", ChooseFile("SourceTIFFCorrectPath", "Browse For Folder", "OK", Nothing, "T_TIFFCorrectorSource"))
        Assert.Equal(strDestination, ChooseFile("DestTIFFCorrectPath", "Browse For Folder", "OK", Nothing, "T_TIFFCorrectorDest"))
        SetLicence(1, 2)

        ' "check1.*" takes every file of the folder too, so that folder is refused as the
        ' destination, named as a folder or by a file in it.
        SetText("T_TIFFCorrectorSource", Path.Combine(strSource, "check1.*"))
        For Each strTo As String In {strSource, Path.Combine(strSource, "checks.tif")}
            SetText("T_TIFFCorrectorDest", strTo)
            Press("TIFFCorrectFiles", "TIFF/JPEG Correct Files")
        Next
        Assert.True(Directory.GetFiles(strSource).All(Function(f) TiffTag(File.ReadAllBytes(f), 259) = 1))

        ' A file that is no image fails, the first of the folder's list: the run reports it.
        SetText("T_TIFFCorrectorSource", strSource & "\*.*")
        SetText("T_TIFFCorrectorDest", strDestination)
        Dim strText As String = New DirectoryInfo(strSource).GetFiles()(0).FullName
        File.WriteAllText(strText, "not an image")
        Press("TIFFCorrectFiles", "TIFF/JPEG Correct Files")
        Assert.StartsWith("Conversion failed with an error code of", Status())
        File.WriteAllBytes(strText, Tiff(1400, 600, 1))
        Array.ForEach(Directory.GetFiles(strDestination), AddressOf File.Delete)

        ' As the run shows "Correcting files ...", a close of the main window and a click of Cancel
        ' are queued: they come in when the run lets its window work, after the first file. The
        ' window stays while the run goes on.
        AddHandler Find("T_QualifierStatus").TextChanged,
            Sub(oStatus, e)
                If CType(oStatus, Control).Text = "Correcting files ..." Then m_oForm.BeginInvoke(New MethodInvoker(
                    Sub()
                        m_oForm.Close()
                        CType(Application.OpenForms.OfType(Of X9Qualifier.CorrectProgress)().Single().Controls.Find("CorrectTIFFCancelButton", True)(0), Button).PerformClick()
                    End Sub))
            End Sub
        Press("TIFFCorrectFiles", "X9 Qualifier Exit", "TIFF/JPEG Correct Files")
        Assert.Equal("Conversion was terminated.", Status())
        Assert.Single(Directory.GetFiles(strDestination))
        Assert.True(m_oThread.IsAlive AndAlso OnForm(Function() m_oForm.Visible))
    End Sub

    ''' <summary>
    ''' The correction runs on the file the Test File button qualified, so each begins with it.
    ''' </summary>
    Private Function StartCorrection(ByVal strSource As String) As String
        Dim strDestination As String = Path.Combine(m_strHome, "out.x9")
        Start("FileName=" & strSource, "DestinationFile=" & strDestination, "DestinationCorrectMicrFile=" & strDestination)
        SetLicence(1, 16)
        Return strDestination
    End Function

    ''' <summary>
    ''' The summary file of day1.x9 as a longer report (the test's, or an earlier run's) left it.
    ''' </summary>
    Private Function StaleSummary() As String
        Dim strSummary As String = Path.Combine(m_strHome, "results", "day1.x9.sum")
        Directory.CreateDirectory(Path.GetDirectoryName(strSummary))
        File.WriteAllText(strSummary, New String("~"c, 20000))
        Return strSummary
    End Function

    ''' <summary>
    ''' Started with "s" (the expanded GUI), Correct Subset offers to leave out the item the
    ''' correction can't mend: the destination holds the others, balanced, and out_del.x9 that one.
    ''' </summary>
    <Fact>
    Public Sub CorrectSubsetWritesABalancedDestination()
        Dim strSource As String = Path.Combine(m_strHome, "day1.x9")
        WriteX9File(strSource, {Tiff(1400, 600, 4), Tiff(1400, 600, 1), Tiff(1400, 600, 4)}, "000000009999")
        m_aProgramArgs = {"s"}
        Dim strDestination As String = StartCorrection(strSource)

        ' With the test's pick list gone (the working folder cleaned), the list of the items the
        ' correction can't mend fails: the run stops and a new test and run go ahead.
        Press("QualifierGo", "X9.37 Qualifier Report - Non-Conforming Count = 1")
        File.Delete(Path.Combine(m_strWork, "day1.x9.lst"))
        Press("CorrectorGo", "X9.37 Correct Subset Failed")
        Press("QualifierGo", "X9.37 Qualifier Report - Non-Conforming Count = 1")
        Dim strSummary As String = StaleSummary()
        Press("CorrectorGo", "X9.37 Correct Subset|OK", "X9.37 Correct Subset", "X9.37 Correct Subset Report")
        Assert.Equal("Conversion was successful.", Status())
        AssertBalanced(strDestination, 4000)
        Assert.DoesNotContain("~", File.ReadAllText(strSummary))
        Assert.Equal(2000, ReadRecords(Path.Combine(m_strHome, "out_del.x9")).Where(Function(r) r.StartsWith("25")).Sum(Function(r) Long.Parse(r.Substring(47, 10))))
    End Sub

    <Fact>
    Public Sub CorrectAllWritesABalancedDestination()
        Dim strSource As String = Path.Combine(m_strHome, "day1.x9")
        WriteX9File(strSource, {Tiff(1400, 600, 4), Tiff(1400, 600, 1)}, "000000009999")
        Dim strDestination As String = StartCorrection(strSource)

        Press("QualifierGo", "X9.37 Qualifier Report - Non-Conforming Count = 1")
        Dim strSummary As String = StaleSummary()
        Press("CorrectorGoAll", "X9.37 Correct All", "X9.37 Correct All Report")
        Assert.Equal("Conversion was successful.", Status())
        AssertBalanced(strDestination, 3000)
        Assert.DoesNotContain("~", File.ReadAllText(strSummary))
    End Sub

    <Fact>
    Public Sub CorrectBadCharactersReplacesEachWithAnAsterisk()
        Dim strSource As String = Path.Combine(m_strHome, "day1.x9")
        WriteX9File(strSource, {Tiff(1400, 600, 4)}, strPayee:="PAYEE" & ChrW(1) & "NAME")
        Dim strDestination As String = StartCorrection(strSource)
        Check(True, "B_OpBadChars")

        Press("QualifierGo", "X9.37 Bad Characters Detected")
        Assert.Equal("Invalid characters detected in X9.37 file - correction needed", Status())
        Press("CorrectorGoBadChar", "X9.37 Correct Bad Characters")
        Assert.Equal("All bad characters were converted to asterisks.", Status())
        Assert.Contains("PAYEE*NAME", ReadRecords(strDestination)(4))
    End Sub

    ''' <summary>
    ''' From record data the engine mends the routing check digit of each item the test picked.
    ''' </summary>
    <Fact>
    Public Sub CorrectMicrMendsThePickedItemsCheckDigit()
        Dim strSource As String = Path.Combine(m_strHome, "day1.x9")
        WriteX9File(strSource, {Tiff(1400, 600, 1)}, strCheckDigit:="7")
        Dim strDestination As String = StartCorrection(strSource)
        Check(True, "B_OpMICRMismatch", "B_OpDecompression")

        Press("QualifierGo", "X9.37 Qualifier Report - Non-Conforming Count = 1")
        Press("CorrectorMicrGo", "X9.37 Correct MICR")
        Assert.Equal("MICR correction was successful.", Status())
        Assert.Equal("123456780", ReadRecords(strDestination)(3).Substring(18, 9))
    End Sub

    <Fact>
    Public Sub ConvertToUcdWritesEbcdicWithMotorolaLengths()
        Dim strSource As String = Path.Combine(m_strHome, "day1.x9")
        Dim strDestination As String = Path.Combine(m_strHome, "day1.ucd")
        WriteX9File(strSource, {Tiff(1400, 600, 4)})
        Start("SourceConvertToUCD=" & strSource, "DestinationConvertToUCD=" & strDestination)

        Press("B_ConvertToUCD", "Convert to UCD")
        Assert.False(File.Exists(strDestination))
        SetLicence(1, 0)
        Press("B_ConvertToUCD", "Convert To UCD")
        Assert.Equal("Conversion was successful.", Status())
        Assert.Equal(New Byte() {0, 0, 0, 80, &HF0, &HF1}, File.ReadAllBytes(strDestination).Take(6).ToArray())
    End Sub

    ''' <summary>
    ''' The free version: the format analysis in this process answers that its licence is not
    ''' present (in the debug log), then no X9 viewer program is there to fall back on.
    ''' </summary>
    <Fact>
    Public Sub AnalyzeSourceAndDestinationEndWithoutTheViewer()
        Dim strSource As String = Path.Combine(m_strHome, "day1.x9")
        WriteX9File(strSource, {Tiff(1400, 600, 4)})
        Start("SourceConvertToUCD=" & strSource, "DestinationConvertToUCD=" & strSource)
        OnForm(Function()
                   m_oForm.Menu.MenuItems.Cast(Of MenuItem).SelectMany(Function(m) m.MenuItems.Cast(Of MenuItem)).SelectMany(Function(m) m.MenuItems.Cast(Of MenuItem)) _
                       .First(Function(m) m.Text.Contains("Enable")).PerformClick()
                   Return True
               End Function)

        For Each strButton As String In {"B_AnalyzeSource", "B_AnalyzeDestination"}
            Dim dtStart As DateTime = DateTime.Now
            Press(strButton, If(strButton = "B_AnalyzeSource", "Analyze Source", "Analyze Destination"))
            Assert.True(DateTime.Now < dtStart.AddSeconds(20))
        Next
        Assert.Contains("Format analysis license not present.", File.ReadAllText(Path.Combine(m_strWork, "DebugLog.txt")))
    End Sub

    ''' <summary>
    ''' The progress display thread shows the count in the status box through the form's own
    ''' thread: as under a debugger on Windows, a control touched from another thread throws.
    ''' </summary>
    <Fact>
    Public Sub ProgressDisplayThreadShowsTheCount()
        Start()
        Control.CheckForIllegalCrossThreadCalls = True
        Try
            OnForm(Function()
                       m_oForm.StartDisplayThread(8, 3)
                       Return True
                   End Function)
            Dim dtEnd As DateTime = DateTime.Now.AddSeconds(10)
            While Status() = "" AndAlso DateTime.Now < dtEnd
                Thread.Sleep(100)
            End While
        Finally
            Control.CheckForIllegalCrossThreadCalls = False
        End Try
        Assert.Equal("Processing item 3 of 8 - 37.5% complete ", Status())
    End Sub

    ''' <summary>
    ''' Loading the settings into the command-line module copies every Test Selection setting.
    ''' </summary>
    <Fact>
    Public Sub SettingsLoadIntoTheCommandLineModule()
        Dim aOptions() As String = {"MissingImage", "NotTIFF", "WrongDataType", "DataMismatch", "Orientation", "MultipleStrips", "X937Format"}
        Start(aOptions.Select(Function(strOption) "Op" & strOption & "=Yes").ToArray())
        OnForm(Function() m_oForm.F_LoadSettingsToCLM())
        Dim oCLM As Object = GetType(X9Qualifier.MainForm).GetField("CLM", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(m_oForm)
        For Each strOption As String In aOptions
            Assert.True(CBool(oCLM.GetType().GetField("cl_B_Op" & strOption).GetValue(oCLM)), strOption)
        Next
    End Sub

    ''' <summary>
    ''' The records of an X9.37 file, in either byte order, as text: EBCDIC digits, spaces and
    ''' asterisks turned to ASCII (other EBCDIC characters read as "?").
    ''' </summary>
    Private Shared Function ReadRecords(ByVal strPath As String) As List(Of String)
        Dim aData() As Byte = File.ReadAllBytes(strPath)
        Dim aRecords As New List(Of String)
        Dim nPos As Integer = 0
        While nPos < aData.Length
            Dim aLength() As Byte = aData.Skip(nPos).Take(4).ToArray()
            If aData(0) = 0 Then Array.Reverse(aLength)
            Dim nLength As Integer = BitConverter.ToInt32(aLength, 0)
            aRecords.Add(New String(aData.Skip(nPos + 4).Take(Math.Min(nLength, 80)).Select(
                Function(b) If(aData(4) = &H30, ChrW(b), If(b >= &HF0, ChrW(b - &HC0), If(b = &H40, " "c, If(b = &H5C, "*"c, "?"c))))).ToArray()))
            nPos += 4 + nLength
        End While
        Return aRecords
    End Function

    ''' <summary>
    ''' The file's bundle, cash letter and file controls all give the items' total.
    ''' </summary>
    Private Shared Sub AssertBalanced(ByVal strPath As String, ByVal nTotal As Long)
        Dim aRecords As List(Of String) = ReadRecords(strPath)
        Assert.Equal(nTotal, aRecords.Where(Function(r) r.StartsWith("25")).Sum(Function(r) Long.Parse(r.Substring(47, 10))))
        Assert.Equal(nTotal, Long.Parse(aRecords.Single(Function(r) r.StartsWith("70")).Substring(6, 12)))
        Assert.Equal(nTotal, Long.Parse(aRecords.Single(Function(r) r.StartsWith("90")).Substring(16, 14)))
        Assert.Equal(nTotal, Long.Parse(aRecords.Single(Function(r) r.StartsWith("99")).Substring(24, 16)))
    End Sub

    ''' <summary>
    ''' The value of a short tag in a TIFF's first IFD (either byte order), or -1.
    ''' </summary>
    Private Shared Function TiffTag(ByVal aData() As Byte, ByVal nTag As Integer) As Integer
        Dim Number = Function(nPos As Integer, nBytes As Integer)
                         Dim aBytes() As Byte = aData.Skip(nPos).Take(nBytes).ToArray()
                         If aData(0) = &H49 Then Array.Reverse(aBytes)
                         Return aBytes.Aggregate(0, Function(n, b) n * 256 + b)
                     End Function
        Dim nIfd As Integer = Number(4, 4)
        For nI As Integer = 0 To Number(nIfd, 2) - 1
            If Number(nIfd + 2 + nI * 12, 2) = nTag Then Return Number(nIfd + 2 + nI * 12 + 8, 2)
        Next
        Return -1
    End Function

    ''' <summary>
    ''' A one-strip TIFF (Intel order, 200 dpi) of a white page: with compression 4 each row is the
    ''' Group 4 code V0 (a single 1 bit), then EOFB (two EOL codes).
    ''' </summary>
    Private Shared Function Tiff(ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal nCompression As Integer) As Byte()
        Dim aStrip(999) As Byte
        Dim aBits As New List(Of Integer)(Enumerable.Range(0, nHeight))
        aBits.Add(nHeight + 11)
        aBits.Add(nHeight + 23)
        For Each nBit As Integer In aBits
            aStrip(nBit \ 8) = aStrip(nBit \ 8) Or CByte(&H80 >> (nBit Mod 8))
        Next
        Dim aTags(,) As Integer = {{254, 4, 0}, {256, 3, nWidth}, {257, 3, nHeight}, {258, 3, 1}, {259, 3, nCompression}, {262, 3, 0}, {266, 3, 1},
            {273, 4, 210}, {274, 3, 1}, {278, 3, nHeight}, {279, 4, aStrip.Length}, {282, 5, 194}, {283, 5, 202}, {293, 4, 0}, {296, 3, 2}}
        Using oStream As New MemoryStream, oWriter As New BinaryWriter(oStream)
            oWriter.Write(New Byte() {&H49, &H49, 42, 0, 8, 0, 0, 0, 15, 0})
            For nI As Integer = 0 To 14
                oWriter.Write(CShort(aTags(nI, 0)))
                oWriter.Write(CShort(aTags(nI, 1)))
                oWriter.Write(1)
                oWriter.Write(If(aTags(nI, 1) = 3, aTags(nI, 2) And &HFFFF, aTags(nI, 2)))
            Next
            oWriter.Write(0)
            oWriter.Write(New Integer() {200, 1, 200, 1}.SelectMany(AddressOf BitConverter.GetBytes).ToArray())
            oWriter.Write(aStrip)
            Return oStream.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' An X9.37 file (ASCII, lengths big-endian): one cash letter and one bundle with an item per
    ''' front image, item n of n x $10.00, each with its front and a good back image. The controls
    ''' balance unless strBundleTotal is given.
    ''' </summary>
    Private Shared Sub WriteX9File(ByVal strPath As String, ByVal aFronts()() As Byte, Optional ByVal strBundleTotal As String = Nothing,
                                   Optional ByVal strPayee As String = "PAYEE NAME", Optional ByVal strCheckDigit As String = "0")
        Dim aRecords As New List(Of Byte())
        Dim Add = Sub(strRecord As String) aRecords.Add(Encoding.ASCII.GetBytes(strRecord.PadRight(80)))
        Dim nTotal As Long = 0
        Add("0103T123456780123456780202401311200N" & "DEST BANK".PadRight(18) & "ORIGIN BANK".PadRight(18) & "AUS")
        Add("100112345678012345678020240131202401311200IGCL000001" & "CONTACT".PadRight(14) & "5551234567")
        Add("20011234567801234567802024013120240131BUNDLE0001000101")
        For nI As Integer = 1 To aFronts.Length
            Dim strSequence As String = nI.ToString("D15")
            nTotal += nI * 1000
            Add("25" & "123456".PadRight(15) & " " & "12345678" & strCheckDigit & "9876543210/".PadRight(20) & (nI * 1000).ToString("D10") & strSequence & "GY1Y01  ")
            Add("261123456780" & "20240131" & strSequence & "ACCOUNT1".PadRight(18) & "00001" & strPayee.PadRight(15) & "N  ")
            For Each oSide In {Tuple.Create(aFronts(nI - 1), "0"), Tuple.Create(Tiff(1400, 560, 4), "1")}
                Add("501123456780" & "20240131" & "0000" & oSide.Item1.Length.ToString("D7") & oSide.Item2 & "00" & "0")
                aRecords.Add(Encoding.ASCII.GetBytes("52123456780" & "20240131" & "01" & strSequence & Space(48) & "0" & New String("0"c, 16) & "0000" & "00000" & oSide.Item1.Length.ToString("D7")).Concat(oSide.Item1).ToArray())
            Next
        Next
        Dim nItems As Integer = aFronts.Length
        Add("70" & nItems.ToString("D4") & If(strBundleTotal, nTotal.ToString("D12")) & nTotal.ToString("D12") & (2 * nItems).ToString("D5"))
        Add("90" & "000001" & nItems.ToString("D8") & nTotal.ToString("D14") & (2 * nItems).ToString("D9") & "ECE BANK".PadRight(18) & "20240131")
        Add("99" & "000001" & (aRecords.Count + 1).ToString("D8") & nItems.ToString("D8") & nTotal.ToString("D16") & "CONTACT".PadRight(14) & "5551234567")
        WriteRecords(strPath, aRecords)
    End Sub
End Class
