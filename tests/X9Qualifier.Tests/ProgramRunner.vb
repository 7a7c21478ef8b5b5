Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports Xunit

''' <summary>
''' Runs X9Qualifier.exe as a user would, in its own Mono process on the tests' display, with a
''' fresh home folder so its settings and log go to a folder of the test's own. Windows the program
''' opens are closed the way a window manager closes them (WM_DELETE_WINDOW), which is what a user's
''' click on the window's close box does.
''' </summary>
Friend Module ProgramRunner

    ''' <summary>
    ''' A new empty folder to serve as the program's home.
    ''' </summary>
    Public Function NewHome() As String
        Dim strHome As String = Path.Combine(Path.GetTempPath(), "x9q-test-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strHome)
        Return strHome
    End Function

    ''' <summary>
    ''' Where the program keeps its INI and log under strHome (Mono's ApplicationData).
    ''' </summary>
    Public Function SettingsFolder(ByVal strHome As String) As String
        Return Path.Combine(strHome, ".config", "MelsaRia", "X9Qualifier")
    End Function

    ''' <summary>
    ''' Writes an X9.37 file: each record after its length, 4 bytes big-endian.
    ''' </summary>
    Public Sub WriteRecords(ByVal strPath As String, ByVal aRecords As IEnumerable(Of Byte()))
        Using oFile As FileStream = File.Create(strPath)
            For Each aRecord As Byte() In aRecords
                Dim aLength() As Byte = BitConverter.GetBytes(aRecord.Length)
                Array.Reverse(aLength)
                oFile.Write(aLength, 0, 4)
                oFile.Write(aRecord, 0, aRecord.Length)
            Next
        End Using
    End Sub

    Public Function ReadLog(ByVal strHome As String) As String
        Return File.ReadAllText(Path.Combine(SettingsFolder(strHome), "X9Qualifier.log"))
    End Function

    ''' <summary>
    ''' Runs the program with aArgs, waits for each window in aCloseTitles (a title's beginning) in
    ''' turn and closes it, and returns the exit status. Linux keeps the low 8 bits of an exit code,
    ''' so 5000 is seen as 136: compare with (code And 255).
    ''' </summary>
    Public Function RunProgram(ByVal strHome As String, ByVal aCloseTitles() As String, ByVal ParamArray aArgs() As String) As Integer
        Dim oInfo As New ProcessStartInfo("mono")
        oInfo.Arguments = """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "X9Qualifier.exe") & """"
        For Each strArg As String In aArgs
            oInfo.Arguments &= " """ & strArg & """"
        Next
        oInfo.UseShellExecute = False
        oInfo.EnvironmentVariables("HOME") = strHome
        oInfo.EnvironmentVariables.Remove("XDG_CONFIG_HOME")
        oInfo.EnvironmentVariables("MONO_IOMAP") = "all"
        Using oProcess As Process = Process.Start(oInfo)
            Try
                For Each strTitle As String In aCloseTitles
                    CloseWindow(strTitle, oProcess)
                Next
                Assert.True(oProcess.WaitForExit(60000), "the program did not end")
                Return oProcess.ExitCode
            Finally
                If Not oProcess.HasExited Then
                    oProcess.Kill()
                End If
            End Try
        End Using
    End Function

    <StructLayout(LayoutKind.Explicit, Size:=192)>
    Private Structure XClientMessageEvent
        <FieldOffset(0)> Public nType As Integer
        <FieldOffset(32)> Public hWindow As IntPtr
        <FieldOffset(40)> Public nMessageType As IntPtr
        <FieldOffset(48)> Public nFormat As Integer
        <FieldOffset(56)> Public nData0 As IntPtr
    End Structure

    Private Declare Function XOpenDisplay Lib "libX11" (ByVal pName As IntPtr) As IntPtr
    Private Declare Function XCloseDisplay Lib "libX11" (ByVal hDisplay As IntPtr) As Integer
    Private Declare Function XDefaultRootWindow Lib "libX11" (ByVal hDisplay As IntPtr) As IntPtr
    Private Declare Function XQueryTree Lib "libX11" (ByVal hDisplay As IntPtr, ByVal hWindow As IntPtr, ByRef hRoot As IntPtr, ByRef hParent As IntPtr, ByRef pChildren As IntPtr, ByRef nChildren As Integer) As Integer
    Private Declare Function XFetchName Lib "libX11" (ByVal hDisplay As IntPtr, ByVal hWindow As IntPtr, ByRef pName As IntPtr) As Integer
    Private Declare Function XFree Lib "libX11" (ByVal pData As IntPtr) As Integer
    Private Declare Ansi Function XInternAtom Lib "libX11" (ByVal hDisplay As IntPtr, ByVal strName As String, ByVal nOnlyIfExists As Integer) As IntPtr
    Private Declare Function XSendEvent Lib "libX11" (ByVal hDisplay As IntPtr, ByVal hWindow As IntPtr, ByVal nPropagate As Integer, ByVal nEventMask As IntPtr, ByRef oEvent As XClientMessageEvent) As Integer
    Private Declare Function XFlush Lib "libX11" (ByVal hDisplay As IntPtr) As Integer

    ''' <summary>
    ''' Waits up to 30 seconds for a top-level window whose title begins with strTitle, asks it to
    ''' close, and waits until it is gone.
    ''' </summary>
    Private Sub CloseWindow(ByVal strTitle As String, ByVal oProcess As Process)
        Dim hDisplay As IntPtr = XOpenDisplay(IntPtr.Zero)
        Dim dtEnd As DateTime = DateTime.Now.AddSeconds(30)
        Assert.True(hDisplay <> IntPtr.Zero, "no display")
        Try
            Do
                Dim hWindow As IntPtr = FindWindow(hDisplay, strTitle)
                If hWindow <> IntPtr.Zero Then
                    Dim oEvent As New XClientMessageEvent
                    oEvent.nType = 33 ' ClientMessage
                    oEvent.hWindow = hWindow
                    oEvent.nMessageType = XInternAtom(hDisplay, "WM_PROTOCOLS", 0)
                    oEvent.nFormat = 32
                    oEvent.nData0 = XInternAtom(hDisplay, "WM_DELETE_WINDOW", 0)
                    XSendEvent(hDisplay, hWindow, 0, IntPtr.Zero, oEvent)
                    XFlush(hDisplay)
                    While FindWindow(hDisplay, strTitle) = hWindow And Not oProcess.HasExited
                        Assert.True(DateTime.Now < dtEnd, "the window """ & strTitle & """ did not close")
                        Threading.Thread.Sleep(200)
                    End While
                    Exit Sub
                End If
                Assert.False(oProcess.HasExited, "the program ended before showing """ & strTitle & """")
                Assert.True(DateTime.Now < dtEnd, "no window """ & strTitle & """ appeared")
                Threading.Thread.Sleep(200)
            Loop
        Finally
            XCloseDisplay(hDisplay)
        End Try
    End Sub

    Private Function FindWindow(ByVal hDisplay As IntPtr, ByVal strTitle As String) As IntPtr
        Dim hRoot, hParent, pChildren As IntPtr
        Dim nChildren As Integer
        Dim hFound As IntPtr = IntPtr.Zero
        If XQueryTree(hDisplay, XDefaultRootWindow(hDisplay), hRoot, hParent, pChildren, nChildren) = 0 Then
            Return IntPtr.Zero
        End If
        For nI As Integer = 0 To nChildren - 1
            Dim hChild As IntPtr = Marshal.ReadIntPtr(pChildren, nI * IntPtr.Size)
            Dim pName As IntPtr = IntPtr.Zero
            If XFetchName(hDisplay, hChild, pName) <> 0 AndAlso pName <> IntPtr.Zero Then
                If Marshal.PtrToStringAnsi(pName).StartsWith(strTitle) Then
                    hFound = hChild
                End If
                XFree(pName)
            End If
        Next
        If pChildren <> IntPtr.Zero Then
            XFree(pChildren)
        End If
        Return hFound
    End Function
End Module
