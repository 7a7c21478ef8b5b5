Imports System.IO
Imports BitMiracle.LibTiff.Classic
Imports Xunit

''' <summary>
''' The command-line functions that check, correct and convert, each run once as a user would:
''' X9Qualifier &lt;function&gt; source [destination] -i &lt;ini&gt;. The source is the unbalanced
''' ASCII file of CommandLineTests (records of 80 characters, lengths big-endian), changed where a
''' test needs it.
''' </summary>
Public Class CommandLineJobTests
    Implements IDisposable

    Private ReadOnly m_strHome As String = NewHome()
    Private ReadOnly m_strWork As String = Path.Combine(m_strHome, "work")
    Private ReadOnly m_strResults As String = Path.Combine(m_strHome, "results")
    Private ReadOnly m_strINI As String = Path.Combine(m_strHome, "test.ini")
    Private ReadOnly m_strSource As String = Path.Combine(m_strHome, "day1.x937")
    Private ReadOnly m_strDest As String = Path.Combine(m_strHome, "out.x937")

    Public Sub New()
        Directory.CreateDirectory(m_strWork)
        Directory.CreateDirectory(m_strResults)
        File.WriteAllLines(m_strINI, {"[X9Qualifier]", "WorkingDirectory=" & m_strWork, "ResultsDirectory=" & m_strResults, "Encoding=EBCDIC", "ByteOrder=Intel"})
        CommandLineTests.WriteX9File(m_strSource)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(m_strHome, True)
    End Sub

    ''' <summary>
    ''' The byte offset of a character of a written file: nRecord 0-based, nPos 1-based.
    ''' </summary>
    Private Shared Function Offset(ByVal nRecord As Integer, ByVal nPos As Integer) As Integer
        Return nRecord * 84 + 4 + nPos - 1
    End Function

    Private Sub SetSourceByte(ByVal nRecord As Integer, ByVal nPos As Integer, ByVal nByte As Byte)
        Dim aData() As Byte = File.ReadAllBytes(m_strSource)
        aData(Offset(nRecord, nPos)) = nByte
        File.WriteAllBytes(m_strSource, aData)
    End Sub

    Private Shared Function Ebcdic(ByVal strDigits As String) As Byte()
        Return Array.ConvertAll(strDigits.ToCharArray(), Function(c) CByte(&HF0 + AscW(c) - 48))
    End Function

    Private Shared Function Slice(ByVal aData() As Byte, ByVal nStart As Integer, ByVal nLength As Integer) As Byte()
        Dim aPart(nLength - 1) As Byte
        Array.Copy(aData, nStart, aPart, 0, nLength)
        Return aPart
    End Function

    ''' <summary>
    ''' An 8-bit gray TIFF at 300 dpi, LZW: light paper with a dark line a third of the way down.
    ''' </summary>
    Private Function WriteGrayTiff() As String
        Dim strPath As String = Path.Combine(m_strHome, "check.tif")
        Using oTiff As Tiff = Tiff.Open(strPath, "w")
            oTiff.SetField(TiffTag.IMAGEWIDTH, 600)
            oTiff.SetField(TiffTag.IMAGELENGTH, 300)
            oTiff.SetField(TiffTag.BITSPERSAMPLE, 8)
            oTiff.SetField(TiffTag.SAMPLESPERPIXEL, 1)
            oTiff.SetField(TiffTag.PHOTOMETRIC, Photometric.MINISBLACK)
            oTiff.SetField(TiffTag.COMPRESSION, Compression.LZW)
            oTiff.SetField(TiffTag.XRESOLUTION, 300.0F)
            oTiff.SetField(TiffTag.YRESOLUTION, 300.0F)
            oTiff.SetField(TiffTag.RESOLUTIONUNIT, ResUnit.INCH)
            For nY As Integer = 0 To 299
                Dim aLine(599) As Byte
                For nX As Integer = 0 To 599
                    aLine(nX) = If(nY >= 100 And nY < 104 And nX >= 60 And nX < 540, CByte(30), CByte(200 + nX \ 20))
                Next
                oTiff.WriteScanline(aLine, nY)
            Next
        End Using
        Return strPath
    End Function

    ''' <summary>
    ''' Width, height, bits per sample, compression, photometric and resolution of a TIFF, and
    ''' whether its middle pixel a third of the way down (the line) and a sixth (paper) are black.
    ''' </summary>
    Private Shared Function ReadTiff(ByVal strPath As String) As Object()
        Using oTiff As Tiff = Tiff.Open(strPath, "r")
            Dim nWidth As Integer = oTiff.GetField(TiffTag.IMAGEWIDTH)(0).ToInt()
            Dim nHeight As Integer = oTiff.GetField(TiffTag.IMAGELENGTH)(0).ToInt()
            Dim aRaster(nWidth * nHeight - 1) As Integer
            Assert.True(oTiff.ReadRGBAImageOriented(nWidth, nHeight, aRaster, Orientation.TOPLEFT))
            Return {nWidth, nHeight, oTiff.GetField(TiffTag.BITSPERSAMPLE)(0).ToInt(), oTiff.GetField(TiffTag.COMPRESSION)(0).ToInt(),
                    oTiff.GetField(TiffTag.PHOTOMETRIC)(0).ToInt(), CInt(oTiff.GetField(TiffTag.XRESOLUTION)(0).ToFloat()),
                    Tiff.GetR(aRaster((nHeight \ 3 + 1) * nWidth + nWidth \ 2)) < 128, Tiff.GetR(aRaster((nHeight \ 6) * nWidth + nWidth \ 2)) < 128}
        End Using
    End Function

    ''' <summary>
    ''' The check looks only: the bad character is reported (156) and the source is left as it is.
    ''' </summary>
    <Fact>
    Public Sub TestBadCharactersReportsTheBadCharacterAndExits156()
        SetSourceByte(3, 61, 1)

        Assert.Equal(156, RunProgram(m_strHome, {}, "TestBadCharacters", m_strSource, "-i", m_strINI))
        Assert.Contains("Fail - Null or bad characters detected - Error = 156", ReadLog(m_strHome))
        Assert.Equal(1, File.ReadAllBytes(m_strSource)(Offset(3, 61)))
        Assert.True(File.Exists(Path.Combine(m_strResults, "day1.x937.log")))
    End Sub

    ''' <summary>
    ''' The item, a personal check (its auxiliary on-us is blank), gets the 2.00 x 1.00 in gray TIFF
    ''' as its front image. The INI's minimum widths differ from its minimum heights: the engine is
    ''' given the minimum width, and measures the personal check against its own minimum width.
    ''' </summary>
    <Fact>
    Public Sub TestFileMeasuresImagesAgainstTheMinimumWidthsOfTheSettings()
        Dim aImage() As Byte = File.ReadAllBytes(WriteGrayTiff())
        Dim aData() As Byte = File.ReadAllBytes(m_strSource)
        Dim oRecords As List(Of Byte()) = Enumerable.Range(0, aData.Length \ 84).Select(Function(n) Slice(aData, Offset(n, 1), 80)).ToList()
        oRecords.InsertRange(4, {System.Text.Encoding.ASCII.GetBytes("50".PadRight(80)),
                                 System.Text.Encoding.ASCII.GetBytes("52" & Space(99) & "0000" & "00000" & aImage.Length.ToString("D7")).Concat(aImage).ToArray()})
        WriteRecords(m_strSource, oRecords)
        File.AppendAllLines(m_strINI, {"OpDimensions=Yes", "DimMinWidth=5", "DimMinHeight=2", "PCDimMinWidth=3", "PCDimMinHeight=0.5"})

        Assert.Equal(151, RunProgram(m_strHome, {}, "TestFile", m_strSource, "-i", m_strINI))
        Dim strReport As String = File.ReadAllText(Path.Combine(m_strWork, "day1.x937.xml"))
        Assert.Contains("minWidth=""5.00"" minHeight=""2.00""", strReport)
        Assert.Contains("front image is 2.00 x 1.00 in, outside 3.00-6.25 x 0.50-4.52 in (personal check)", strReport)
    End Sub

    ''' <summary>
    ''' ASCII with big-endian lengths becomes the INI's EBCDIC with Intel lengths, and the bundle
    ''' control gets the items' total; the library's log of the run is copied to the results.
    ''' </summary>
    <Fact>
    Public Sub CorrectFileWritesTheSettingsFormBalanced()
        Assert.Equal(0, RunProgram(m_strHome, {}, "CorrectFile", m_strSource, m_strDest, "-i", m_strINI))

        Dim strLog As String = ReadLog(m_strHome)
        Assert.Contains("Pass - CorrectFile Report", strLog)
        Assert.DoesNotContain("problem copying the log file", strLog)
        Dim aData() As Byte = File.ReadAllBytes(m_strDest)
        Assert.Equal({CByte(80), CByte(0), CByte(0), CByte(0)}, Slice(aData, 0, 4))
        Assert.Equal(Ebcdic("700001000000001000"), Slice(aData, Offset(4, 1), 18))
        Assert.True(File.Exists(Path.Combine(m_strResults, "day1.x937.log")))
    End Sub

    ''' <summary>
    ''' The engine's 156 (bad characters found and converted) is the exit code; the destination
    ''' holds * in place of the bad character.
    ''' </summary>
    <Fact>
    Public Sub CorrectBadCharactersWritesAStarInPlaceOfTheBadCharacter()
        SetSourceByte(3, 61, 1)

        Assert.Equal(156, RunProgram(m_strHome, {}, "CorrectBadCharacters", m_strSource, m_strDest, "-i", m_strINI))
        Assert.Contains("Fail - Returned with error = 156", ReadLog(m_strHome))
        Assert.Equal(AscW("*"c), File.ReadAllBytes(m_strDest)(Offset(3, 61)))
    End Sub

    ''' <summary>
    ''' The routing check digit 5 (123456780 is valid) is found by the MICR test, listed, and
    ''' mended by the correction into the destination.
    ''' </summary>
    <Fact>
    Public Sub CorrectMICRMendsTheListedItem()
        SetSourceByte(3, 27, AscW("5"c))

        Assert.Equal(0, RunProgram(m_strHome, {}, "CorrectMICR", m_strSource, m_strDest, "-i", m_strINI))
        Assert.Contains("Pass - CorrectMICR Report", ReadLog(m_strHome))
        Assert.Equal(AscW("0"c), File.ReadAllBytes(m_strDest)(Offset(3, 27)))
    End Sub

    <Fact>
    Public Sub ConvertToUCDWritesEbcdicWithBigEndianLengths()
        Assert.Equal(0, RunProgram(m_strHome, {}, "ConvertToUCD", m_strSource, m_strDest, "-i", m_strINI))

        Assert.Contains("Pass - ConvertToUCD Report", ReadLog(m_strHome))
        Dim aData() As Byte = File.ReadAllBytes(m_strDest)
        Assert.Equal({CByte(0), CByte(0), CByte(0), CByte(80)}, Slice(aData, 0, 4))
        Assert.Equal(Ebcdic("0103"), Slice(aData, 4, 4))
    End Sub

    ''' <summary>
    ''' With no destination the image goes into the results folder under its own name, bilevel
    ''' Group 4 at its own resolution.
    ''' </summary>
    <Fact>
    Public Sub TIFFCorrectWritesAGroup4TiffIntoTheResultsFolder()
        Dim strSource As String = WriteGrayTiff()

        Assert.Equal(0, RunProgram(m_strHome, {}, "TIFFCorrect", strSource, "-i", m_strINI))
        Assert.Contains("Pass - TIFFCorrect", ReadLog(m_strHome))
        Assert.Equal(New Object() {600, 300, 1, 4, 0, 300, True, False}, ReadTiff(Path.Combine(m_strResults, "check.tif")))
    End Sub

    <Fact>
    Public Sub TIFFImageCorrectWritesAGroup4TiffAt200Dpi()
        Dim strDest As String = Path.Combine(m_strHome, "out.tif")

        Assert.Equal(0, RunProgram(m_strHome, {}, "TIFFImageCorrect", WriteGrayTiff(), strDest, "-i", m_strINI))
        Assert.Contains("Pass - TIFFImageCorrect", ReadLog(m_strHome))
        Assert.Equal(New Object() {400, 200, 1, 4, 0, 200, True, False}, ReadTiff(strDest))
    End Sub

    ''' <summary>
    ''' The logged text is the engine's version as the library reports it. The settings are those
    ''' the GUI writes by default, with no results folder.
    ''' </summary>
    <Fact>
    Public Sub GetVersionLogsTheEngineVersion()
        Dim strVersion As String = ""
        Dim nMajor1, nMajor2, nMinor1, nMinor2 As Integer
        Assert.Equal(MelsaRia.X9Lib.X9Result.Success, New MelsaRia.X9Lib.X9qLib().GetVersion(strVersion, nMajor1, nMajor2, nMinor1, nMinor2))
        Assert.True(New X9Qualifier.VBAX9FileIO(New X9Qualifier.vbax9globals()).F_SaveSettingsFile(m_strINI))

        Assert.Equal(0, RunProgram(m_strHome, {}, "GetVersion", "-i", m_strINI))
        Assert.Contains("GetVersion -i " & m_strINI & vbLf & "     " & strVersion & vbLf, ReadLog(m_strHome))
    End Sub

    ''' <summary>
    ''' Options without a function start the GUI with the INI's settings; a -w working folder is
    ''' carried into it and saved with the settings when the window closes.
    ''' </summary>
    <Fact>
    Public Sub NoFunctionStartsTheGUIWithTheWorkingFolderGiven()
        Dim strWork As String = Path.Combine(m_strHome, "work2")

        Assert.Equal(0, RunProgram(m_strHome, {StartTests.FreeVersionTitle, StartTests.MainTitle}, "-w", strWork, "-i", m_strINI))
        Assert.Contains("No command line function detected - transferring to GUI operation.", ReadLog(m_strHome))
        Assert.Contains("WorkingDirectory=" & strWork, File.ReadAllLines(m_strINI))
    End Sub
End Class
