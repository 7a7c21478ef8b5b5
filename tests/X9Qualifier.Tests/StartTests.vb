Imports System.IO
Imports Xunit

''' <summary>
''' The GUI start: splash, free-version dialog, main window with the settings in its fields, and
''' the settings written when the window is closed.
''' </summary>
Public Class StartTests
    Implements IDisposable

    Private ReadOnly m_strHome As String = NewHome()

    Friend Shared ReadOnly FreeVersionTitle As String = "X9 Qualifier - Free Version"
    Friend Shared ReadOnly MainTitle As String = "X9 Qualifier" & If(IntPtr.Size = 8, " x64", "") & " V3.27 Basic Edition"

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(m_strHome, True)
    End Sub

    <Fact>
    Public Sub NewUserSeesFreeVersionDialogAndClosingSavesTheSettings()
        Assert.Equal(0, RunProgram(m_strHome, {FreeVersionTitle, MainTitle}))

        Dim strINI As String = File.ReadAllText(Path.Combine(SettingsFolder(m_strHome), "X9Qualifier.ini"))
        Assert.Contains("DimMinWidth=4.2" & vbLf, strINI)
        Assert.Contains("entering GUI operation of free version", ReadLog(m_strHome))
    End Sub

    ''' <summary>
    ''' Values pass through the form's fields on their way back to the file: a field the start did
    ''' not fill would be saved as the form's own "0" or "".
    ''' </summary>
    <Fact>
    Public Sub NextStartReadsTheSavedSettingsBack()
        Dim strINI As String = Path.Combine(SettingsFolder(m_strHome), "X9Qualifier.ini")
        Directory.CreateDirectory(SettingsFolder(m_strHome))
        File.WriteAllLines(strINI, {"[X9Qualifier]", "DimMinWidth=5.25", "CompMaxBackSize=90000", "TestAllItems=Yes",
                                    "FileName=/data/day1.x937", "InputFilename1=/data/day1.x937", "DestinationFile=/data/out.x937"})

        Assert.Equal(0, RunProgram(m_strHome, {FreeVersionTitle, MainTitle}))

        Dim aLines() As String = File.ReadAllLines(strINI)
        For Each strSetting As String In {"DimMinWidth=5.25", "CompMaxBackSize=90000", "TestAllItems=Yes",
                                          "FileName=/data/day1.x937", "InputFilename1=/data/day1.x937", "DestinationFile=/data/out.x937"}
            Assert.Contains(strSetting, aLines)
        Next
    End Sub
End Class
