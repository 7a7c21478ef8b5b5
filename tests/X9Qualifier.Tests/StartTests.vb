Imports System.IO
Imports Xunit

''' <summary>
''' The GUI start: splash, free-version dialog, main window with the settings in its fields, and
''' the settings written when the window is closed.
''' </summary>
Public Class StartTests
    Private Shared ReadOnly FreeVersionTitle As String = "X9 Qualifier - Free Version"
    Private Shared ReadOnly MainTitle As String = "X9 Qualifier" & If(IntPtr.Size = 8, " x64", "") & " V3.27 Basic Edition"

    <Fact>
    Public Sub NewUserSeesFreeVersionDialogAndClosingSavesTheSettings()
        Dim strHome As String = NewHome()

        Assert.Equal(0, RunProgram(strHome, {FreeVersionTitle, MainTitle}))

        Dim strINI As String = File.ReadAllText(Path.Combine(SettingsFolder(strHome), "X9Qualifier.ini"))
        Assert.Contains("DimMinWidth=4.2" & vbLf, strINI)
        Assert.Contains("entering GUI operation of free version", ReadLog(strHome))
    End Sub

    ''' <summary>
    ''' Values pass through the form's fields on their way back to the file: a field the start did
    ''' not fill would be saved as the form's own "0" or "".
    ''' </summary>
    <Fact>
    Public Sub NextStartReadsTheSavedSettingsBack()
        Dim strHome As String = NewHome()
        Dim strINI As String = Path.Combine(SettingsFolder(strHome), "X9Qualifier.ini")
        Directory.CreateDirectory(SettingsFolder(strHome))
        File.WriteAllLines(strINI, {"[X9Qualifier]", "DimMinWidth=5.25", "CompMaxBackSize=90000", "TestAllItems=Yes",
                                    "FileName=/data/day1.x937", "InputFilename1=/data/day1.x937", "DestinationFile=/data/out.x937"})

        Assert.Equal(0, RunProgram(strHome, {FreeVersionTitle, MainTitle}))

        Dim aLines() As String = File.ReadAllLines(strINI)
        For Each strSetting As String In {"DimMinWidth=5.25", "CompMaxBackSize=90000", "TestAllItems=Yes",
                                          "FileName=/data/day1.x937", "InputFilename1=/data/day1.x937", "DestinationFile=/data/out.x937"}
            Assert.Contains(strSetting, aLines)
        Next
    End Sub
End Class
