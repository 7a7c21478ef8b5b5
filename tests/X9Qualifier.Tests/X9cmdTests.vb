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
    ''' Writes the records (digits and spaces only) in ASCII or EBCDIC, with big- or little-endian
    ''' lengths, runs the analysis and returns the CSV's lines.
    ''' </summary>
    Private Shared Function Analyze(ByVal strRecords() As String, ByVal bEbcdic As Boolean, ByVal bIntel As Boolean) As String()
        ' A relative name: x9cmd takes a token that starts with "/" for an option.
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

        Dim x9lib As MelsaRia.X9Lib.IX9Lib = New MelsaRia.X9Lib.X9qLib()
        Dim nStatus As Integer
        Dim cmd As New X9Qualifier.x9cmd("""" & strSource & """", 1, IntPtr.Zero, IntPtr.Zero, x9lib, nStatus)
        Assert.Equal(2, nStatus)
        Dim args As New Dictionary(Of String, Object) From {{"src", strSource}, {"ana", strLog}}
        Assert.True(cmd.Open(args))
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
End Class
