''' <summary>
''' Runs a command-line format analysis of an X9 image file. The constructor splits the command
''' string into tokens, checks them against the options, and checks the license. It then calls Open
''' to load and parse the file and, if asked, write an analysis log; after that it can select items
''' by a rule query and call Save. LogString and UpdateProgress are handed to the library as
''' callbacks for every pass. LogString fills logItems, which Open later writes out. UpdateProgress
''' drives the progress dialog and sets m_nStatus to 3 on a cancel. m_file is created only by Open,
''' so Save and the final Close depend on Open having run first.
''' </summary>
Public Class x9cmd
    Private m_file As x9View.ImageFile
    Private m_lm As x9View.AmpLM
    Private m_analysisLog As IO.StreamWriter
    Private m_hInstance As IntPtr
    Private m_hWnd As IntPtr
    Private strMap As Dictionary(Of x9View.StandardsVersion, String)
    ''' <summary>
    ''' Maps the lowercase version token that follows -v to a standards level. Its keys are
    ''' lowercase because every token is lowercased before lookup.
    ''' </summary>
    Private stdMap As Dictionary(Of String, x9View.StandardsVersion) = New Dictionary(Of String, x9View.StandardsVersion)
    Private x9qobj As MelsaRia.X9Lib.IX9qLib
    ''' <summary>
    ''' Status returned through the constructor's nStatus. UpdateProgress can overwrite it from
    ''' inside library calls, so later steps check for 3 before replacing it.
    ''' </summary>
    Private m_nStatus As Integer
    ''' <summary>
    ''' The token arrays are declared with this upper bound, so they hold 21 tokens, indices 0 to
    ''' 20.
    ''' </summary>
    Public Const MAXCOMMANDLINEARGS As Integer = 20
    Private mySettings As x9View.Settings
    ''' <summary>
    ''' Collects every message that the library reports through LogString during Open, Parse and
    ''' Analyze. Open creates it anew each time it runs.
    ''' </summary>
    Private logItems As List(Of x9View.AnalyzeLogItem)
    ''' <summary>
    ''' Log columns arranged by display index, used for both the header and the rows of the analysis
    ''' log.
    ''' </summary>
    Private ordered As List(Of x9View.LogColumn)

    ''' <summary>
    ''' Runs the whole command inside the constructor. nStatus returns 0 on success, 1 if AmpLM
    ''' cannot start, 2 without a license or with zero items, 3 after a cancel, and 4 if processing
    ''' starts but Open or Save returns False.
    ''' </summary>
    Public Sub New(ByVal CommandLineInput As String, ByVal nArgCount As Integer, ByVal hInstance As IntPtr, ByVal hWnd As IntPtr, ByRef x9qCOMobj As MelsaRia.X9Lib.IX9Lib, ByRef nStatus As Integer)

        Dim vargs As Array
        Dim r As Integer
        Dim arg As String
        Dim argcount As Integer
        Dim TempCommandArray(MAXCOMMANDLINEARGS) As String
        ' Slots that are never filled stay Nothing. The parse loop treats them as empty tokens.
        Dim CommandArray(MAXCOMMANDLINEARGS) As String
        Dim argskip As Integer

        Dim bValid As Boolean = True
        Dim s As Integer = 0
        Dim args As Dictionary(Of String, Object) = New Dictionary(Of String, Object)()

        vargs = System.Environment.GetCommandLineArgs()

        x9qobj = x9qCOMobj
        ' The progress status is set to Go before any work, so the COM object starts in a running
        ' state.
        x9qobj.ProgressStatus = MelsaRia.X9Lib.X9ProgressStatus.Go

        m_hInstance = hInstance
        m_hWnd = hWnd

        m_nStatus = 0

        ' Splitting on double quotes puts quoted text at odd indices. For example, -v ucd -s "x=1"
        ' gives "-v ucd -s ", "x=1" and "". That yields the tokens -v, ucd, -s and x=1.
        TempCommandArray = Split(CommandLineInput, """")
        argcount = nArgCount
        argskip = 0
        For r = 0 To TempCommandArray.Length - 1
            ' Every element is lowercased here, so paths, version tokens and query text all reach
            ' later code in lowercase.
            arg = TempCommandArray(r).ToLower
            s = arg.Length

            ' Elements with a colon, backslash or dot are kept whole as paths. An unquoted stretch
            ' (an even element, or one that starts with a space) is split at its spaces, so
            ' "-v ucd" gives two tokens, and empty pieces are dropped.
            If (arg.Contains(":") Or arg.Contains("\") Or arg.Contains(".")) Then
                CommandArray(argskip) = arg
                argskip += 1
            ElseIf r Mod 2 = 0 OrElse arg.StartsWith(" ") Then
                For Each strToken As String In arg.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                    CommandArray(argskip) = strToken
                    argskip += 1
                Next
            Else
                If s > 0 Then
                    CommandArray(argskip) = arg
                    argskip += 1
                End If
            End If
        Next
        ' From here on, argcount is the number of tokens actually stored in CommandArray.
        argcount = argskip

        stdMap = New Dictionary(Of String, x9View.StandardsVersion)
        stdMap.Add("937", x9View.StandardsVersion.k_DSTU_X9_37_2003)
        stdMap.Add("937w61", x9View.StandardsVersion.k_Wachovia_DSTU_X9_37_2003_With_61)
        stdMap.Add("937w", x9View.StandardsVersion.k_Wachovia_DSTU_X9_37_2003_Without_61)
        stdMap.Add("180", x9View.StandardsVersion.k_X9_100_180_2006)
        stdMap.Add("cdn", x9View.StandardsVersion.k_Canadian_X9_100_180_2006)
        stdMap.Add("ucd", x9View.StandardsVersion.k_UCD_187)
        stdMap.Add("frb", x9View.StandardsVersion.k_UCD_FRB)
        stdMap.Add("vpt", x9View.StandardsVersion.k_UCD_Viewpointe)
        stdMap.Add("ept", x9View.StandardsVersion.k_UCD_Endpoint)
        stdMap.Add("svpco", x9View.StandardsVersion.k_UCD_SVPCO)

        strMap = New Dictionary(Of x9View.StandardsVersion, String)
        strMap.Add(x9View.StandardsVersion.k_DSTU_X9_37_2003, "DSTU X9.37-2003")
        strMap.Add(x9View.StandardsVersion.k_Wachovia_DSTU_X9_37_2003_With_61, "Wachovia DSTU X9.37-2003 With 61")
        strMap.Add(x9View.StandardsVersion.k_Wachovia_DSTU_X9_37_2003_Without_61, "Wachovia DSTU X9.37-2003 Without 61")
        strMap.Add(x9View.StandardsVersion.k_X9_100_180_2006, "X9.100-180-2006")
        strMap.Add(x9View.StandardsVersion.k_Canadian_X9_100_180_2006, "Canadian X9.100-180-2006")
        strMap.Add(x9View.StandardsVersion.k_UCD_187, "UCD 187")
        strMap.Add(x9View.StandardsVersion.k_UCD_FRB, "UCD FRB")
        strMap.Add(x9View.StandardsVersion.k_UCD_Viewpointe, "UCD Viewpointe")
        strMap.Add(x9View.StandardsVersion.k_UCD_Endpoint, "UCD Endpoint")
        strMap.Add(x9View.StandardsVersion.k_UCD_SVPCO, "UCD SVPCO")


        ' The license manager must start before any option is acted on. If it fails, the
        ' constructor leaves before the progress dialog is opened.
        m_lm = New x9View.AmpLM()
        Try
            m_lm.Initialize()
        Catch ex As Exception
            arg = "Format analysis problem accessing AmpLM: " + ex.Message + " "
            x9qobj.LogMessage(arg)
            m_nStatus = 1
            nStatus = (m_nStatus)
            Exit Sub
        End Try

        bValid = True
        ' The loop stops at argcount, so only filled tokens are read. An option that takes a value
        ' advances r once more inside the Select, so the next pass skips that value.
        For r = 0 To argcount
            If r = argcount Then
                Exit For
            End If

            Try
                ' A slot holding Nothing makes ToLower throw; the Catch turns that case into an
                ' empty token.
                arg = CommandArray(r).ToLower()
            Catch
                arg = ""
            End Try
            If bValid Then
                Select Case arg
                    Case "-v", "-version", "-ver"
                        ' In VB string comparison, Nothing equals "", so a missing value after an
                        ' option also marks the command invalid.
                        If CommandArray(r + 1) = "" Then
                            bValid = False
                            Exit Select
                        End If

                        arg = CommandArray(r + 1).ToLower()

                        r += 1
                        ' A version token that is not a key of stdMap makes the whole command
                        ' invalid. For example, "ucd" is accepted and "x9" is not.
                        If stdMap.ContainsKey(arg) = False Then
                            bValid = False
                        Else
                            ' Dictionary.Add throws if the same option key is added twice.
                            args.Add("ver", stdMap(arg))
                        End If
                    Case "-o", "-output", "-out"
                        If CommandArray(r + 1) = "" Then
                            bValid = False
                            Exit Select
                        End If

                        ' The output file must not exist yet, so an existing file is never
                        ' overwritten.
                        If IO.File.Exists(CommandArray(r + 1)) Then
                            bValid = False
                            Exit Select
                        End If
                        args.Add("dst", CommandArray(r + 1))
                        r += 1
                    Case "-s", "-select", "-sel"
                        If CommandArray(r + 1) = "" Then
                            bValid = False
                            Exit Select
                        End If

                        ' The query text is kept as it is here and parsed only later, by
                        ' Rule.ParseRule.
                        args.Add("qry", CommandArray(r + 1))
                        r += 1
                    Case "-a", "-analyze"
                        If CommandArray(r + 1) = "" Then
                            bValid = False
                        ElseIf IO.File.Exists(CommandArray(r + 1)) Then
                            bValid = False
                        Else
                            args.Add("ana", CommandArray(r + 1))
                            r += 1
                        End If
                    Case "-h", "?"
                        ' Help only records a key. Later the run skips straight to cleanup with
                        ' m_nStatus still 0.
                        args.Add("hlp", Nothing)
                    Case Else
                        If arg.Length = 0 Then
                            Continue For
                        End If
                        ' An unknown option starting with - is invalid. Any other token, a path
                        ' starting with / included, must name an existing file and becomes the source.
                        Select Case arg(0)
                            ' An unknown token that begins with "-" invalidates the command. Only
                            ' other tokens are tried as a source path.
                            Case "-"
                                bValid = False
                            Case Else
                                If IO.File.Exists(arg) Then
                                    args.Add("src", arg)
                                Else
                                    bValid = False
                                End If
                        End Select
                End Select
            End If
            ' The first invalid token stops parsing; the remaining tokens are never looked at.
            If bValid = False Then
                Exit For
            End If

        Next

        ' A parsing failure goes to cleanup without changing m_nStatus, so the caller receives 0.
        If bValid = False Then
            arg = "There was a problem during command string parsing. "
            x9qobj.LogMessage(arg)
            GoTo SkipCommands
        End If

        If args.ContainsKey("hlp") Then
            GoTo SkipCommands
        End If

        For Each thing In args.Keys()
            arg = args(thing)
        Next

        If args.ContainsKey("src") = False Then
            arg = "Format analysis source file not specified. "
            x9qobj.LogMessage(arg)
            GoTo SkipCommands
        End If

        ' The license is checked only after a source has been given. This exit also comes before
        ' the progress dialog starts.
        If m_lm.IsFreeVersion Then
            arg = "Format analysis license not present. "
            x9qobj.LogMessage(arg)
            m_nStatus = 2
            nStatus = (m_nStatus)
            Exit Sub
        End If

        arg = "Starting X9 Viewer format analysis. "
        x9qobj.LogMessage(arg)
        ' The status is set to 4 in advance, so a failure inside Open leaves it at 4 unless a
        ' cancel has set it to 3.
        m_nStatus = 4
        ' The dialog has to exist before Open, because UpdateProgress updates it during every
        ' library pass.
        x9qobj.StartProgressDialog(hWnd, hInstance, "Format Analyzer Progress")

        arg = args("src")

        ' Open returns False when the file does not open or opening, parsing or logging throws.
        If Open(args) = False Then
            arg = "There was a problem during format analysis. "
            x9qobj.LogMessage(arg)
        Else
            ' A 3 that UpdateProgress set during Open (a cancel) is kept. Otherwise a zero item count
            ' changes the 0 to 2.
            If m_nStatus <> 3 Then
                m_nStatus = 0
            End If
            arg = m_file.ItemCount.ToString()


            ' ItemCount.ToString() is never empty, so this branch runs exactly when ItemCount is
            ' 0. It sets 2 even if a cancel had set 3.
            If arg.Length = 0 Or m_file.ItemCount = 0 Then
                m_nStatus = 2
                arg = "The operator cancelled format analysis. "
                x9qobj.LogMessage(arg)
            End If
            arg = "Format analysis item count: " + m_file.ItemCount.ToString()
            x9qobj.LogMessage(arg)


            ' The root is deselected so that only items matched by the query end up selected.
            Dim root As x9View.x9Obj = TryCast(m_file.Root, x9View.x9Obj)
            root.IsSelected = False

            Dim nSelected As Integer = 0
            If args.ContainsKey("qry") = True Then
                Dim rule As x9View.Rule = New x9View.Rule()
                ' If the rule does not parse, no item's selection changes and nothing is logged.
                If rule.ParseRule(args("qry")) = True Then
                    For fileCtr As Integer = 0 To m_file.ItemCount - 1
                        Dim x As x9View.x9Item = m_file.GetItem(fileCtr)
                        ' Each item's IsSelected is overwritten with its match result, so items
                        ' that do not match are deselected. For example, with 10 items of which 3
                        ' match, nSelected ends at 3.
                        If InlineAssignHelper(x.IsSelected, rule.IsMatch(x.Components)) Then
                            nSelected += 1
                        End If
                    Next
                    arg = "Format analysis selected: " + nSelected.ToString()
                    x9qobj.LogMessage(arg)
                End If
            End If

            If args.ContainsKey("dst") = True Then
                If Save(args) = False Then
                    arg = "There was a problem writing the format analysis output file. "
                    x9qobj.LogMessage(arg)
                    ' A cancel status of 3 takes priority over the write-failure status of 4.
                    If m_nStatus <> 3 Then
                        m_nStatus = 4
                    End If
                End If
            End If
        End If

' Every path that gets past license initialization ends here, except the no-license exit.
SkipCommands:

        ' m_file is Nothing when Open was never called, for example after help or a parsing error.
        ' The resulting exception is swallowed by the empty Catch.
        Try
            m_file.Close()
        Catch
        End Try

        ' This runs even when the dialog was never started, as happens when processing stops
        ' before Open.
        x9qobj.StopProgressDialog()
        nStatus = (m_nStatus)

    End Sub
    ''' <summary>
    ''' Library callback that turns each reported message into one AnalyzeLogItem. It needs logItems
    ''' to exist, which Open ensures before calling the library.
    ''' </summary>
    Public Sub LogString(ByVal typ As x9View.x9LogMessageType, ByVal obj As x9View.x9Obj, ByVal rec As x9View.BaseRecord, ByVal fld As Integer, ByVal m As x9View.LogMessage, ByVal arg As Object, ByVal warning As Boolean)
        logItems.Add(New x9View.AnalyzeLogItem(typ, obj, rec, fld, m, arg, warning))
    End Sub
    ''' <summary>
    ''' Library callback that shows progress and lets the operator cancel. Any pass that receives it
    ''' (Open, Parse, Analyze or Save) can set status 3.
    ''' </summary>
    Public Sub UpdateProgress(ByVal percentComplete As Integer, ByVal recordsProcessed As Integer, ByVal userContext As Object, ByRef doCancel As Boolean)

        Dim r As Integer
        Dim totalcount As Integer
        Dim curcount As Integer
        Dim arg As String

        If percentComplete > 0 Then
            ' Estimates the total from the rate so far. For example, 50 records at 25% gives 200.
            totalcount = CInt((recordsProcessed * 100) / percentComplete)
            curcount = recordsProcessed
        Else
            totalcount = 100
            curcount = 0
        End If


        arg = curcount.ToString() + " items processed - " + percentComplete.ToString() + "% complete."
        If percentComplete > 0 Then
            ' The dialog receives -100 and the negated percentage, so 40% sends -40. A zero
            ' percentage sends -1.
            r = x9qobj.UpdateProgressDialog(m_hWnd, m_hInstance, -100, -(percentComplete), 1, 1, arg)
        Else
            r = x9qobj.UpdateProgressDialog(m_hWnd, m_hInstance, -100, -1, 1, 1, arg)
        End If


        ' A positive return from the dialog counts as a cancel. doCancel tells the library to
        ' stop, and status 3 is kept by the constructor.
        If r > 0 Then
            doCancel = True
            m_nStatus = 3
        Else
            doCancel = False
        End If

    End Sub
    ''' <summary>
    ''' Returns True only when m_file.Open returns True and nothing throws during parsing or log
    ''' writing. Without a "src" key it returns False and does nothing.
    ''' </summary>
    Public Function Open(ByVal parameters As Dictionary(Of String, Object)) As Boolean
        Dim flag As Boolean = False

        If parameters.ContainsKey("src") = False Then
        Else
            mySettings = New x9View.Settings
            mySettings.Load()

            m_file = New x9View.ImageFile()
            ' Files in the 180 format are accepted only if the license manager allows it.
            m_file.Allow180Files = m_lm.CanProcess180
            m_file.UpdateFields = True

            If parameters.ContainsKey("ver") Then
                ' The file's version is forced only when -v was given; otherwise the library's own
                ' handling applies.
                m_file.SetVersion(parameters("ver"))
            End If

            ' Messages reported while the file is opened and parsed are collected too.
            logItems = New List(Of x9View.AnalyzeLogItem)
            Dim uc As x9View.UserContext = New x9View.UserContext
            Try
                ' will strip ECCs from base, and CheckSum from many...
                flag = m_file.Open(parameters("src"), AddressOf LogString, AddressOf UpdateProgress, uc, False)
                ' The user context is reset before each pass, here and again before Analyze, so
                ' every pass starts with fresh progress state.
                uc.Reset()
                m_file.Parse(AddressOf LogString, AddressOf UpdateProgress, uc, mySettings.UseAbsoluteIndices)

                If parameters.ContainsKey("ana") Then

                    Dim LogFileName As String = parameters("ana")
                    ' The second file's name is the log name plus ".sem". For example, out.csv
                    ' gives out.csv.sem.
                    Dim mapFileName As String = LogFileName + ".sem"
                    m_analysisLog = IO.File.CreateText(LogFileName)

                    ' order the attributes
                    ordered = New List(Of x9View.LogColumn)
                    Dim r As Integer
                    ' For each display index, finds the first column with that index. If that
                    ' column is the type column, the inner search stops and the column is left
                    ' out. For example, with indices 0, 1 and 2 where 1 is the type column,
                    ' ordered holds columns 0 and 2.
                    For r = 0 To mySettings.m_logColumns.Length - 1

                        For Each col As x9View.LogColumn In mySettings.m_logColumns
                            If col.m_displayIndex = r Then
                                If col.m_guid = x9View.LogColumn.m_guidType Then
                                    Exit For
                                End If
                                ordered.Add(col)
                                Exit For
                            End If
                        Next

                    Next r

                    ' write out the titles
                    m_analysisLog.Write("""" + ordered(0).m_title + """")
                    For r = 1 To ordered.Count - 1
                        m_analysisLog.Write(",""" + ordered(r).m_title + """")
                    Next

                    uc.Reset()
                    ' Analyze appends its messages to the ones Open and Parse already added, so
                    ' the count written next covers all three passes.
                    m_file.Analyze(AddressOf LogString, AddressOf UpdateProgress, uc)

                    ' and the total item count
                    m_analysisLog.Write(",""" + logItems.Count.ToString() + """" + vbCrLf)

                    For Each item As x9View.AnalyzeLogItem In logItems

                        ' Embedded quotes are doubled, as CSV requires, so a"b is written as
                        ' "a""b".
                        Dim lineText As String = x9View.LogColumn.GetText(item, ordered(0).m_guid, mySettings.UseAbsoluteIndices).Replace("""", """""")
                        m_analysisLog.Write("""" + lineText + """")
                        For r = 1 To ordered.Count - 1
                            lineText = x9View.LogColumn.GetText(item, ordered(r).m_guid, mySettings.UseAbsoluteIndices).Replace("""", """""")
                            m_analysisLog.Write(",""" + lineText + """" + "")
                        Next

                        m_analysisLog.Write(vbCrLf)

                    Next

                    m_analysisLog.Close()
                    m_analysisLog = Nothing

                    ''''    Open ".sem" file
                    m_analysisLog = IO.File.CreateText(mapFileName)

                    m_analysisLog.Close()
                    m_analysisLog = Nothing

                End If

            Catch exc As Exception
                flag = False
            End Try
        End If
        Return flag
    End Function
    ''' <summary>
    ''' Writes m_file in X9.37 type with native encoding and byte order. It uses the -v standards
    ''' level, or DSTU X9.37-2003 when none was given. Returns True only when m_file.Save succeeds,
    ''' and it needs m_file from a successful Open.
    ''' </summary>
    Public Function Save(ByVal parameters As Dictionary(Of String, Object)) As Boolean
        Dim flag As Boolean = False

        If parameters.ContainsKey("dst") Then
            If m_file Is Nothing = False Then
                Dim uc As x9View.UserContext = New x9View.UserContext()
                m_file.Type = x9View.FileType.k_x9_937
                m_file.Encoding = x9View.CodePage.k_Native
                m_file.Order = x9View.ByteOrder.k_Native_Order
                m_file.FileName = parameters("dst")
                If parameters.ContainsKey("ver") Then
                    m_file.StandardsLevel = CType(parameters("ver"), x9View.StandardsVersion)
                Else
                    m_file.StandardsLevel = x9View.StandardsVersion.k_DSTU_X9_37_2003
                End If

                Dim bExtendedCreditAmounts As Boolean

                If m_file.Save(True, True, Nothing, True, False, AddressOf UpdateProgress, uc, False, bExtendedCreditAmounts) = False Then

#If DEBUG Then
                    ' Only debug builds stop here; in other builds, the failure shows only through
                    ' the False return value.
                    Debug.Fail("Save() failed: " & m_file.ErrorMessage)
#Else
                    ' no debug, so fail silently.
#End If
                Else

                    flag = True
                End If
            End If
        End If

        Return flag
    End Function
    ''' <summary>
    ''' Assigns value to target and returns it, so one expression can both set and test a value.
    ''' Because x.IsSelected is a property passed ByRef, VB copies the assigned value back into it
    ''' after the call.
    ''' </summary>
    Function InlineAssignHelper(Of T)(ByRef target As T, ByVal value As T) As T
        target = value
        Return value
    End Function
End Class

''' <summary>
''' A progress callback shape that takes a total and a current item count and returns an Integer.
''' UpdateProgress uses a different signature.
''' </summary>
Public Delegate Function ProgressCallBack(ByVal nTotalItems As Integer, ByVal nCurrentItems As Integer) As Integer
