Imports System.IO
Imports System.Reflection
Imports System.Reflection.Emit
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Runs a test inside the program's own main window. MainForm's start reads the command line, and
''' a test runner's arguments would send it to command-line mode, so the test is run again in a
''' process of its own with no arguments: MenuHost.exe, made here with Reflection.Emit, whose Main
''' is FormHost.RunTest, on a display of its own. There the form is built by its own constructor
''' (splash, free-version dialog, settings from a fresh home folder), and the test method runs on
''' the form's thread.
''' Dialogs the program opens are closed by a timer, which keeps what each one said.
''' </summary>
Public Module FormHost

    Private ReadOnly m_oHostLock As New Object()

    ''' <summary>The program's main window, in the test's own process.</summary>
    Public Property Form As X9Qualifier.MainForm

    ''' <summary>The home folder of the process, holding the settings.</summary>
    Public Property Home As String

    ''' <summary>Title and text of each dialog closed since the test began, in order.</summary>
    Public ReadOnly Property Dialogs As New List(Of String)

    ''' <summary>
    ''' What to do with a dialog before it is closed (read its labels, for example). It may keep
    ''' the dialog open by returning False.
    ''' </summary>
    Public Property OnDialog As Func(Of Form, Boolean)

    ''' <summary>
    ''' In the test runner: runs the calling test in MenuHost.exe and fails with its output when it
    ''' fails; returns False, and the caller returns. In MenuHost.exe: returns True, and the caller
    ''' goes on with Form built.
    ''' </summary>
    Public Function InProgram(ByVal oTest As Object, <CallerMemberName> Optional ByVal strMethod As String = "") As Boolean
        If Form IsNot Nothing Then
            Return True
        End If
        ' A display of its own, so that no other test's windows are taken for the program's.
        Dim oInfo As New ProcessStartInfo("xvfb-run", "-a mono """ & HostExe() & """")
        oInfo.UseShellExecute = False
        oInfo.RedirectStandardOutput = True
        oInfo.RedirectStandardError = True
        Dim strHome As String = ProgramRunner.NewHome()
        oInfo.EnvironmentVariables("HOME") = strHome
        oInfo.EnvironmentVariables.Remove("XDG_CONFIG_HOME")
        oInfo.EnvironmentVariables("MONO_IOMAP") = "all"
        oInfo.EnvironmentVariables("X9Q_TEST") = oTest.GetType().FullName & "|" & strMethod
        Using oProcess As Process = Process.Start(oInfo)
            Dim oOut = oProcess.StandardOutput.ReadToEndAsync()
            Dim oError = oProcess.StandardError.ReadToEndAsync()
            Dim bEnded As Boolean = oProcess.WaitForExit(120000)
            If Not bEnded Then
                oProcess.Kill()
            End If
            Directory.Delete(strHome, True)
            Assert.True(bEnded, "the test did not end in the program's window")
            Assert.True(oProcess.ExitCode = 0, oOut.Result & oError.Result)
        End Using
        Return False
    End Function

    ''' <summary>
    ''' MenuHost.exe beside the program, made once per run.
    ''' </summary>
    Private Function HostExe() As String
        Dim strDir As String = AppDomain.CurrentDomain.BaseDirectory
        Dim strExe As String = Path.Combine(strDir, "MenuHost.exe")
        SyncLock m_oHostLock
            If Not File.Exists(strExe) OrElse File.GetLastWriteTimeUtc(strExe) < File.GetLastWriteTimeUtc(GetType(FormHost).Assembly.Location) Then
                Dim oAssembly As AssemblyBuilder = AppDomain.CurrentDomain.DefineDynamicAssembly(New AssemblyName("MenuHost"), AssemblyBuilderAccess.Save, strDir)
                Dim oType As TypeBuilder = oAssembly.DefineDynamicModule("MenuHost", "MenuHost.exe").DefineType("MenuHost", TypeAttributes.Public)
                Dim oMain As MethodBuilder = oType.DefineMethod("Main", MethodAttributes.Public Or MethodAttributes.Static, GetType(Integer), Type.EmptyTypes)
                oMain.SetCustomAttribute(New CustomAttributeBuilder(GetType(STAThreadAttribute).GetConstructor(Type.EmptyTypes), New Object() {}))
                Dim oCode As ILGenerator = oMain.GetILGenerator()
                oCode.Emit(OpCodes.Call, GetType(FormHost).GetMethod("RunTest"))
                oCode.Emit(OpCodes.Ret)
                oType.CreateType()
                oAssembly.SetEntryPoint(oMain, PEFileKinds.WindowApplication)
                oAssembly.Save("MenuHost.exe")
            End If
        End SyncLock
        Return strExe
    End Function

    ''' <summary>
    ''' MenuHost.exe's Main: builds the main window as Sub Main does, then runs the test named by
    ''' X9Q_TEST. The exit code is 0 when the test passed; otherwise what failed is printed.
    ''' </summary>
    Public Function RunTest() As Integer
        Dim aTest() As String = Environment.GetEnvironmentVariable("X9Q_TEST").Split("|"c)
        Dim oTimer As New Timer()
        Home = Environment.GetEnvironmentVariable("HOME")
        AddHandler oTimer.Tick, AddressOf CloseDialogs
        oTimer.Interval = 100
        oTimer.Start()
        Try
            Application.EnableVisualStyles()
            Form = New X9Qualifier.MainForm()
            Form.Show()
            Application.DoEvents()
            Dialogs.Clear()
            Dim oType As Type = GetType(FormHost).Assembly.GetType(aTest(0))
            oType.GetMethod(aTest(1)).Invoke(Activator.CreateInstance(oType), Nothing)
            Return 0
        Catch ex As TargetInvocationException
            Console.WriteLine(ex.InnerException.ToString())
        Catch ex As Exception
            Console.WriteLine(ex.ToString())
        End Try
        Console.WriteLine("Dialogs: " & String.Join(" / ", Dialogs))
        Return 1
    End Function

    Private Sub CloseDialogs(ByVal sender As Object, ByVal e As EventArgs)
        For Each oDialog As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If oDialog IsNot Form AndAlso oDialog.Visible AndAlso oDialog.Modal Then
                If OnDialog Is Nothing OrElse OnDialog(oDialog) Then
                    Dialogs.Add(oDialog.Text & ": " & DialogText(oDialog))
                    oDialog.Close()
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' The words a dialog shows: its labels, or a message box's message.
    ''' </summary>
    Private Function DialogText(ByVal oDialog As Form) As String
        Dim oMessage As FieldInfo = oDialog.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
        If oMessage IsNot Nothing Then
            Return CStr(oMessage.GetValue(oDialog))
        End If
        Return String.Join(" | ", oDialog.Controls.OfType(Of System.Windows.Forms.Label)().Select(Function(oLabel) oLabel.Text))
    End Function

    ''' <summary>
    ''' Waits, with the window handling its messages, until bDone says so or 20 seconds pass.
    ''' </summary>
    Public Function WaitFor(ByVal bDone As Func(Of Boolean)) As Boolean
        Dim dtEnd As DateTime = DateTime.Now.AddSeconds(20)
        While Not bDone() AndAlso DateTime.Now < dtEnd
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return bDone()
    End Function

    ''' <summary>
    ''' A member of the form that the program keeps to itself (a field, or a control's property).
    ''' </summary>
    Public Function Member(ByVal strName As String) As Object
        Dim nFlags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        Dim oProperty As PropertyInfo = GetType(X9Qualifier.MainForm).GetProperty(strName, nFlags)
        If oProperty IsNot Nothing Then
            Return oProperty.GetValue(Form)
        End If
        Return GetType(X9Qualifier.MainForm).GetField(strName, nFlags).GetValue(Form)
    End Function

    Public Sub SetMember(ByVal strName As String, ByVal oValue As Object)
        GetType(X9Qualifier.MainForm).GetField(strName, BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(Form, oValue)
    End Sub

    ''' <summary>The user's click on a menu entry.</summary>
    Public Sub Click(ByVal strMenuItem As String)
        CType(Member(strMenuItem), MenuItem).PerformClick()
        Application.DoEvents()
    End Sub
End Module
