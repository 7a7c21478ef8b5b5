Imports System.IO
Imports System.Text
Imports Xunit

''' <summary>
''' The command-line start: X9Qualifier &lt;function&gt; [source [destination]] -i &lt;ini&gt;.
''' </summary>
Public Class CommandLineTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own home, work, results
    ''' and INI, and Dispose removes them all.
    ''' </summary>
    Private ReadOnly m_strHome As String = NewHome()
    Private ReadOnly m_strWork As String = Path.Combine(m_strHome, "work")
    Private ReadOnly m_strResults As String = Path.Combine(m_strHome, "results")
    Private ReadOnly m_strINI As String = Path.Combine(m_strHome, "test.ini")

    Public Sub New()
        Directory.CreateDirectory(m_strWork)
        Directory.CreateDirectory(m_strResults)
        ' Only these settings come from the INI; OpBalance is what makes TestFile check the
        ' control totals.
        File.WriteAllLines(m_strINI, {"[X9Qualifier]", "WorkingDirectory=" & m_strWork, "ResultsDirectory=" & m_strResults, "OpX937Format=Yes", "OpBalance=Yes"})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(m_strHome, True)
    End Sub

    <Fact>
    Public Sub HelpShowsTheSyntaxBoxAndExitsZero()
        ' Unlike the other tests here, help is given no INI, and it names the one window title the
        ' run shows.
        Assert.Equal(0, RunProgram(m_strHome, {"X9 Qualifier V3.27 Command Line Help"}, "help"))
    End Sub

    ''' <summary>
    ''' The Balance test named in the INI reaches the engine; its result (152, not balanced) is
    ''' logged and is the exit code.
    ''' </summary>
    <Fact>
    Public Sub TestFileRunsTheTestsOfTheSettingsAndExitsWithTheResult()
        Dim strSource As String = Path.Combine(m_strHome, "day1.x937")
        ' Its bundle control says 99.99 against the item's 10.00, which is why the balance test
        ' fails.
        WriteX9File(strSource)

        Assert.Equal(152, RunProgram(m_strHome, {}, "TestFile", strSource, "-i", m_strINI))
        Assert.Contains("Fail - file is not balanced.", ReadLog(m_strHome))
    End Sub

    <Fact>
    Public Sub UnknownFunctionExits5000()
        ' The process exit code keeps only the low byte, so 5000 arrives as 136.
        Assert.Equal(5000 And 255, RunProgram(m_strHome, {}, "NoSuchFunction", "-i", m_strINI))
        Assert.Contains("Returned with error = 5000", ReadLog(m_strHome))
    End Sub

    ''' <summary>
    ''' Files last written more than 7 days ago are deleted; the exit code is 4000 plus the count.
    ''' </summary>
    <Fact>
    Public Sub CleanDeletesTheAgedFilesAndExitsWithTheCount()
        Dim strNew As String = Path.Combine(m_strWork, "new.xml")
        Dim strOldResult As String = Path.Combine(m_strResults, "old.xml")
        For Each strFile As String In {Path.Combine(m_strWork, "old.lst"), Path.Combine(m_strWork, "old.log"), strOldResult, strNew}
            File.WriteAllText(strFile, "x")
            If strFile <> strNew Then
                ' Ten days back is past the 7-day limit; the new file keeps today's time and must
                ' survive every clean.
                File.SetLastWriteTime(strFile, DateTime.Now.AddDays(-10))
            End If
        Next

        ' CleanWorking removes only old.lst and old.log, so 4002 becomes 162, and the results
        ' folder is left alone.
        Assert.Equal(4002 And 255, RunProgram(m_strHome, {}, "CleanWorking", "-i", m_strINI))
        Assert.True(File.Exists(strOldResult))
        ' The one aged result file gives 4001, seen as 161.
        Assert.Equal(4001 And 255, RunProgram(m_strHome, {}, "CleanResults", "-i", m_strINI))
        ' Nothing aged is left by now, and Clean then exits 0.
        Assert.Equal(0, RunProgram(m_strHome, {}, "Clean", "-i", m_strINI))
        Assert.Equal({strNew}, Directory.GetFiles(m_strWork, "*.xml"))
        Assert.Empty(Directory.GetFiles(m_strResults))
    End Sub

    ''' <summary>
    ''' A small X9.37 file (ASCII, lengths big-endian): one cash letter, one bundle, one $10.00 item;
    ''' the bundle control says $99.99.
    ''' </summary>
    Friend Shared Sub WriteX9File(ByVal strPath As String)
        ' The records run file header, cash letter header, bundle header, item, bundle control,
        ' cash letter control and file control. The item is record 3, and its routing number ends
        ' at position 27. The bundle control is record 4, the only record whose total is wrong.
        Dim aRecords() As String = {
            "01" & "03" & "T" & "123456780" & "987654321" & "20260101" & "1200" & "N" & "DEST BANK".PadRight(18) & "ORIGIN BANK".PadRight(18) & " US",
            "10" & "01" & "123456780" & "987654321" & "20260101" & "20260101" & "1200" & "IG" & "CL000001",
            "20" & "01" & "123456780" & "987654321" & "20260101" & "20260101" & "BUNDLE0001" & "0001" & "01" & "123456780",
            "25" & Space(15) & " " & "123456780" & "12345".PadRight(20) & "0000001000" & "000000000000001" & "G 1Y000",
            "70" & "0001" & "000000009999" & "000000001000" & "00000",
            "90" & "000001" & "00000001" & "00000000001000" & "000000000",
            "99" & "000001" & "00000007" & "00000001" & "0000000000001000"}
        ' Padding every record to 80 characters puts record n at n times 84 bytes, as Offset in
        ' CommandLineJobTests assumes.
        WriteRecords(strPath, aRecords.Select(Function(strRecord) Encoding.ASCII.GetBytes(strRecord.PadRight(80))))
    End Sub
End Class
