Imports System.IO
Imports Xunit

''' <summary>
''' Format analysis through x9cmd.Open with -a, on X9.37 files the tests write. The licence check in
''' the x9cmd constructor stays in force, so each test begins behind it.
''' </summary>
Public Class X9cmdTests

    ''' <summary>
    ''' One cash letter of two bundles with one item each; strBundle2Total is the second bundle's
    ''' control total (the items give 000000001000).
    ''' </summary>
    Private Shared Function Records(ByVal strBundle2Total As String, Optional ByVal strDestination As String = "111000025") As String()
        Dim strDates As String = "2024010520240105"
        Dim strItem As String = "25" & Space(16) & "111000025" & Space(20) & "0000001000" & Space(19) & "00"
        Dim strBundle As String = "2001111000025222000025" & strDates
        Return New String() {
            "0103 " & strDestination & "222000025202401051200",
            "1001111000025222000025" & strDates & "1200",
            strBundle, strItem, "700001" & "000000001000" & New String("0"c, 17),
            strBundle, strItem, "700001" & strBundle2Total & New String("0"c, 17),
            "90" & "000002" & "00000002" & "00000000002000" & "000000000",
            "99" & "000001" & "00000010" & "00000002" & "0000000000002000"}
    End Function

    ''' <summary>
    ''' Runs x9cmd on a command line and returns its status: 2 once the command has parsed and the
    ''' licence check stops it, 0 when the command does not parse.
    ''' </summary>
    Private Shared Function Run(ByVal strCommand As String, ByRef cmd As X9Qualifier.x9cmd) As Integer
        Dim x9lib As MelsaRia.X9Lib.IX9Lib = New MelsaRia.X9Lib.X9qLib()
        Dim nStatus As Integer
        cmd = New X9Qualifier.x9cmd(strCommand, 1, IntPtr.Zero, IntPtr.Zero, x9lib, nStatus)
        Return nStatus
    End Function

    ''' <summary>
    ''' Writes the records (digits and spaces only) in ASCII or EBCDIC, with big- or little-endian
    ''' lengths, runs the analysis (under the standard oVersion, when given) and returns the CSV's
    ''' lines; bOpens is what Open must return.
    ''' </summary>
    Private Shared Function Analyze(ByVal strRecords() As String, ByVal bEbcdic As Boolean, ByVal bIntel As Boolean, Optional ByVal oVersion As Object = Nothing, Optional ByVal bOpens As Boolean = True) As String()
        Dim strSource As String = "x9cmd" & Guid.NewGuid().ToString("N") & ".x9"
        Dim strLog As String = strSource & ".csv"
        Using fs As FileStream = File.Create(strSource)
            For Each strRecord As String In strRecords
                Dim bytes() As Byte = System.Text.Encoding.ASCII.GetBytes(strRecord.PadRight(80))
                For i As Integer = 0 To bytes.Length - 1
                    If bEbcdic Then bytes(i) = If(bytes(i) = &H20, CByte(&H40), CByte(bytes(i) + &HC0))
                Next
                Dim length() As Byte = BitConverter.GetBytes(bytes.Length)
                If Not bIntel Then Array.Reverse(length)
                fs.Write(length, 0, 4)
                fs.Write(bytes, 0, bytes.Length)
            Next
        End Using

        Dim cmd As X9Qualifier.x9cmd = Nothing
        Assert.Equal(2, Run("""" & strSource & """", cmd))
        Dim args As New Dictionary(Of String, Object) From {{"src", strSource}, {"ana", strLog}}
        If oVersion IsNot Nothing Then
            args.Add("ver", oVersion)
        End If
        Assert.Equal(bOpens, cmd.Open(args))
        Assert.True(File.Exists(strLog & ".sem"))
        Dim lines() As String = File.ReadAllLines(strLog)
        For Each strFile As String In {strSource, strLog, strLog & ".sem"}
            File.Delete(strFile)
        Next
        Return lines
    End Function

    <Fact>
    Public Sub AnalyzeWritesTitlesCountAndOneLinePerProblem()
        Dim lines() As String = Analyze(Records("000000009999"), False, False)
        Assert.Equal(2, lines.Length)
        Assert.Equal("""Severity"",""Location"",""Record"",""Field"",""Message"",""Value"",""1""", lines(0))
        Assert.Equal("""Error"",""Cash Letter 1, Bundle 2"",""8 (type 70)"",""Bundle Total Amount"",""The records this covers give 000000001000"",""000000009999""", lines(1))
    End Sub

    <Fact>
    Public Sub AnalyzeReadsEbcdicWithIntelLengthsAndChecksFields()
        Dim lines() As String = Analyze(Records("000000001000", "1110 0025"), True, True)
        Assert.Equal(2, lines.Length)
        Assert.Contains("""Immediate Destination Routing Number"",""The field must hold digits only"",""1110 0025""", lines(1))
    End Sub

    ''' <summary>
    ''' The free version may not open an X9.100-180 file: the message reported while opening is a
    ''' line of the CSV, and Open returns False.
    ''' </summary>
    <Fact>
    Public Sub AnalyzeReportsAFileThatDoesNotOpen()
        Dim lines() As String = Analyze(Records("000000001000"), False, False, x9View.StandardsVersion.k_X9_100_180_2006, False)
        Assert.Equal(2, lines.Length)
        Assert.Equal("""Error"","""","""","""",""X9.100-180 files need a licence"",""""", lines(1))
    End Sub

    ''' <summary>
    ''' An option and its value in one unquoted stretch are two tokens; an output file that exists
    ''' already is refused, so that command does not parse.
    ''' </summary>
    <Fact>
    Public Sub CommandTakesAnUnquotedVersionAndRefusesAnExistingOutput()
        Dim strSource As String = "x9cmd" & Guid.NewGuid().ToString("N") & ".x9"
        Dim cmd As X9Qualifier.x9cmd = Nothing
        File.WriteAllText(strSource, "")
        Try
            Assert.Equal(2, Run(" -v ucd """ & strSource & """", cmd))
            Assert.Equal(0, Run(" -o """ & strSource & """ """ & strSource & """", cmd))
        Finally
            File.Delete(strSource)
        End Try
    End Sub
End Class
