' Runs an X9 image cash letter file through an external analyzer and reports how many errors it
' found, for either the source or the destination file named on the form. Each click handler
' checks that no other operation is running and that the file exists and has a readable header. It
' then maps the format combo choice to a format code and either opens the file in the viewer or
' runs a full analysis. The analysis first tries the in-process x9cmd through AnalyzeICLFile and,
' if that does not yield a semaphore file, launches x9Cmd.exe and polls for the semaphore under a
' progress dialog before reading the error count from the log. The remaining handlers open the
' help file at a topic when a button is right-clicked.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Imports System.Math

Imports MelsaRia.X9Lib

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Source analysis runs in this order: guards, header check, working-directory check,
    ''' format-code choice, then either viewer launch or analysis. Each guard exits early, so no log
    ''' or semaphore is touched unless all of them pass.
    ''' </summary>
    Private Sub B_AnalyzeSource_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles B_AnalyzeSource.Click

        Dim aPath As String = ""
        Dim ax9workingDir As String = ""

        Dim strArgs As String = ""
        Dim strX9qExe As String = ""
        Dim nErrorCount As Integer = 0
        Dim nResult As Integer = 0
        Dim nChecks As Integer = 0
        Dim nConverted As Integer = 0
        Dim nSource0Type As Integer = 0

        Dim strTitle As String = ""
        Dim strWorkingLog As String = ""
        Dim strSourceCvtLog As String = ""
        Dim strSourceFileName As String = ""
        Dim strPathName As String = ""
        Dim strAppName As String = ""
        Dim strArgString As String = ""
        Dim strLogFile As String = ""
        Dim strCodeString As String = ""
        Dim strImageFileName As String = ""
        Dim strImgSemFile As String = ""

        ' The file name set here is replaced by the full path to x9Cmd.exe before the process is
        ' started.
        Dim x9SourceCmd As ProcessStartInfo = New ProcessStartInfo("x9Cmd.exe")
        Dim oAnalyzer As Process = Nothing

        ' A result above zero means another operation is active, and the handler stops without
        ' changing any state.
        nResult = CheckForActivity("Analyze Source")
        If nResult > 0 Then
            Exit Sub
        End If
        g_nActiveOperation = ACT_NONE

        ' An empty path is rejected here, before any file-system call.
        If Me.T_SourceConvertToUCD.Text.Length = 0 Then
            MessageBox.Show("A source file has not been selected.", "Analyze Source")
            Exit Sub
        End If

        Try
            If System.IO.File.Exists(Me.T_SourceConvertToUCD.Text) = False Then
                System.Windows.Forms.MessageBox.Show("The source file does not exist.", "Analyze Source")
                Exit Sub
            Else
                ' Only the return code is used; a non-zero result rejects the file as not X9.37.
                ' The strCodeString output is overwritten below by the combo choice.
                nResult = x9qobj.GetHeaderInFile(Me.T_SourceConvertToUCD.Text, strPathName, strImageFileName, strAppName, strTitle, strSourceFileName, strSourceCvtLog, strCodeString)
                If nResult <> 0 Then
                    MessageBox.Show("Error - the source file is not compatible with standard X9.37 formatting.", "Analyze Source")
                    Exit Sub
                End If
            End If
        Catch
            MessageBox.Show("There was a problem accessing the source file.", "Analyze Source")
            Exit Sub
        End Try


        ' A non-zero result means the working directory that holds the analysis log is not usable,
        ' so nothing is run.
        nResult = CheckWorkingDirectory(0)
        If (nResult <> 0) Then
            Exit Sub
        End If

        ' SelectedIndex is -1 with nothing selected, which gives 0 and falls through to "ucd". The
        ' order of the combo items must match this chain, where each constant stands for the item
        ' at that position (UCD187 is the 1st, Wells_Fargo_936 the 11th).
        nSource0Type = C_AnalyzerICLFormat.SelectedIndex() + 1

        If nSource0Type = MainForm.UCD187 Then
            strCodeString = "ucd"
        ElseIf nSource0Type = MainForm.UCDFRB Then
            strCodeString = "frb"
        ElseIf nSource0Type = MainForm.UCDViewPointe Then
            strCodeString = "vpt"
        ElseIf nSource0Type = MainForm.UCDEndpoint Then
            strCodeString = "ept"
        ElseIf nSource0Type = MainForm.UCDSVPCO Then
            strCodeString = "svpco"
        ElseIf nSource0Type = MainForm.UCDFRB Then
            strCodeString = "frb"
        ElseIf nSource0Type = MainForm.DSTU_X937_2003 Then
            strCodeString = "937"
        ElseIf nSource0Type = MainForm.Wachovia_DSTU_X937with61 Then
            strCodeString = "937w61"
        ElseIf nSource0Type = MainForm.Wachovia_DSTU_X937without61 Then
            strCodeString = "937w"
        ElseIf nSource0Type = MainForm.X9_100_180_2006 Then
            strCodeString = "180"
        ElseIf nSource0Type = MainForm.Canadian_X9_100_180_2006 Then
            strCodeString = "cdn"
        ElseIf nSource0Type = MainForm.Wells_Fargo_936 Then
            strCodeString = "wfb"
        Else
            strCodeString = "ucd"
        End If

        ' When checked, the file is only opened in the viewer, and no log is produced or counted.
        If CB_OpenAnalysis.Checked Then

            strArgs = """" & VBG.g_strX9Viewer & """ -v """ & strCodeString & """ """ & Me.T_SourceConvertToUCD.Text & """"
            strLogFile = "Now calling the X9 file viewer using the following options" & vbCrLf
            x9qobj.LogMessage(strLogFile)
            x9qobj.LogMessage(strArgs)
            Try
                ' With Wait set to False, Shell starts the viewer and returns at once; the
                ' returned process ID is not used.
                nResult = Shell(strArgs, AppWinStyle.NormalFocus, False, -1)
            Catch excpt As Exception
                System.Windows.Forms.MessageBox.Show("The X9 Viewer/Format Analyzer application was not available.", "Analyze Source", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try

        Else
            ' x9Cmd.exe is looked for in the same folder as the viewer, and that folder is also
            ' the process working directory.
            aPath = System.IO.Path.GetDirectoryName(VBG.g_strX9Viewer)

            ' run the command and get the result.
            ax9workingDir = System.IO.Path.GetDirectoryName(VBG.g_strX9Viewer)

            strX9qExe = My.Computer.FileSystem.CombinePath(ax9workingDir, "x9Cmd.exe")   ' x9q folder
            ' The log always goes into the shared working directory under a fixed name, so each
            ' source analysis replaces the last one.
            strWorkingLog = My.Computer.FileSystem.CombinePath(VBG.g_ax9workingDir, "sourceanalysis.log")
            ' The old log is removed first, so a log found afterwards can only come from this run.
            If System.IO.File.Exists(strWorkingLog) Then
                Try
                    System.IO.File.Delete(strWorkingLog)
                Catch excpt As System.IO.IOException
                    MessageBox.Show("There was a problem deleting the previous analysis file in the working directory.", "Analyze Source", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                Catch
                    MessageBox.Show("There was a problem deleting the analysis file in the working directory.", "Analyze Source", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End Try
            End If

            ' The analyzer is treated as finished once this file exists, for example <working
            ' dir>\sourceanalysis.log.sem. A leftover file from an earlier run would be taken as
            ' instant success, which is why it is deleted first.
            strImgSemFile = strWorkingLog & ".sem"
            If System.IO.File.Exists(strImgSemFile) Then
                Try
                    System.IO.File.Delete(strImgSemFile)
                Catch
                    MessageBox.Show("There was a problem deleting the semaphore file in the working directory.", "Analyze Source", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End Try
            End If

            ' The command line is built from five tokens, -a, log path, -v, format code and file
            ' path, which matches the count of 5 passed to AnalyzeICLFile.
            strArgs = " -a " & """" & strWorkingLog & """" & " -v """ & strCodeString & """ """ & Me.T_SourceConvertToUCD.Text & """"
            strArgString = strArgs

            nConverted = 0
            ' The operation is marked active for the whole analysis and is reset to ACT_NONE once
            ' the run ends.
            g_nActiveOperation = ACT_ANALYSIS

            ' When the setting is 0, the in-process analyzer is tried first; any other value goes
            ' straight to the external process.
            If (g_nUCDAnalysis_UseCommandLine = 0) Then
                strLogFile = "Accessing X9 Viewer Assembly directly using the following command string: "
                x9qobj.LogMessage(strLogFile)
                x9qobj.LogMessage(strArgString)
                ' This call runs synchronously and returns its status through nResult.
                AnalyzeICLFile(strArgString, 5, nResult)
                ' The run is first assumed to have failed (2). It counts as a success (1) only
                ' when the status is 0 and the semaphore file exists, so a zero status without a
                ' semaphore still leads to the command-line fallback.
                nConverted = 2
                If (nResult = 0) AndAlso System.IO.File.Exists(strImgSemFile) Then
                    nConverted = 1
                End If
            End If

            ' This branch runs in command-line mode, and also as a fallback whenever the
            ' in-process attempt did not reach state 1.
            If (g_nUCDAnalysis_UseCommandLine > 0) Or (nConverted <> 1) Then

                strLogFile = "Accessing X9 Viewer using the following command line options: "
                x9qobj.LogMessage(strLogFile)
                x9qobj.LogMessage(strArgString)
                x9SourceCmd.Arguments = strArgString
                x9SourceCmd.WorkingDirectory = aPath
                x9SourceCmd.FileName = strX9qExe
                ' With UseShellExecute on, the executable is started through the Windows shell,
                ' using the viewer folder as its working directory.
                x9SourceCmd.UseShellExecute = True

                ' The status is set to Go before the dialog opens, so a cancel left over from an
                ' earlier run cannot end this loop at once.
                x9qobj.ProgressStatus = X9ProgressStatus.Go
                Dim nDLLHandle As IntPtr = Marshal.GetHINSTANCE(System.Reflection.Assembly.GetExecutingAssembly.GetModules()(0))
                ' The module handle of this assembly is passed to the progress dialog together
                ' with the form handle.
                x9qobj.StartProgressDialog(Me.Handle, CInt(nDLLHandle), "Format Analyzer Progress")

                nConverted = 0
                nChecks = 0
                ' nConverted holds the outcome: 0 still waiting, 1 semaphore found, 2 cancelled or
                ' failed, 3 timed out, 4 process could not start. The loop runs until it is
                ' non-zero.
                While nConverted = 0

                    ' The first pass only shows the dialog and starts the process. It does not
                    ' wait, so a start failure (state 4) ends the loop on the first pass.
                    If nChecks = 0 Then
                        nResult = x9qobj.UpdateProgressDialog(Me.Handle, CInt(nDLLHandle), 100, nChecks, 1, 1, "")
                        Try
                            oAnalyzer = Process.Start(x9SourceCmd)
                        Catch excpt As System.Exception
                            nConverted = 4
                        End Try
                        nChecks = nChecks + 1
                    Else
                        ' Every later pass waits, advances the check counter, refreshes the dialog
                        ' and then tests cancel, completion and timeout in that order.
                        WaitUpTo30Seconds(1)
                        nChecks = nChecks + 1
                        ' The value passed to the dialog is 100 for checks 1 to 90 and 200 from
                        ' check 91 onward.
                        If nChecks <= 90 Then
                            nResult = x9qobj.UpdateProgressDialog(Me.Handle, CInt(nDLLHandle), 100, nChecks, 1, 1, "")
                        Else
                            nResult = x9qobj.UpdateProgressDialog(Me.Handle, CInt(nDLLHandle), 200, nChecks, 1, 1, "")
                        End If
                        ' A positive result from the dialog update marks the run as cancelled.
                        If nResult > 0 Then
                            nConverted = 2
                        End If
                        ' This test comes after the cancel test, so a semaphore seen on the same
                        ' pass turns a cancel into a success.
                        If System.IO.File.Exists(strImgSemFile) Then
                            nConverted = 1
                        End If
                        ' The counter reaches 150 after 149 waits. Because this test comes last, a
                        ' semaphore that appears on that same pass is still reported as a timeout.
                        If nChecks = 150 Then
                            nConverted = 3
                        End If
                    End If
                End While
                x9qobj.StopProgressDialog()
                ' A cancelled or timed-out analyzer is ended (unless it has ended by itself), so it
                ' writes no log or semaphore that a later run would read.
                Try
                    If nConverted = 2 Or nConverted = 3 Then oAnalyzer?.Kill()
                Catch
                End Try
            End If


            ' The active flag is cleared before any result message, so the operation is no longer
            ' active while a message is on screen.
            g_nActiveOperation = ACT_NONE
            ' Outcome messages are checked in order, and each failure exits before the log is
            ' read.
            If (nConverted = 4) Then
                MessageBox.Show("The X9 Viewer/Format Analyzer application was not available.", "Analyze Source", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            If nConverted = 2 Then
                MessageBox.Show("The analyze operation was terminated. No result is available for viewing.", "Analyze Source", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            If nConverted = 3 Then
                MessageBox.Show("The analyze operation timed-out before a result was obtained.", "Analyze Source", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            If nConverted = 5 Then
                MessageBox.Show("There was a problem during the analyze operation.", "Analyze Source", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            ' The error count is only read when the analyzer wrote a log.
            If System.IO.File.Exists(strWorkingLog) Then

                ' The count is 0 for a pass, -1 when the log could not be parsed, and otherwise
                ' the number of errors or nonconforming items.
                nErrorCount = nGetAnalysisFileErrorCount(strWorkingLog)
                ' The source analysis is recorded as the current result only after a log has been
                ' read.
                g_nActiveAnalysisResult = ACTIVE_ANALYSIS_SOURCE
                If nErrorCount = 0 Then
                    MsgBox("Pass - no errors or non-conforming items were found in the ICL file.", , "Analyze Source")
                Else
                    ' A count of -1 is reported as a malformed log rather than as a count.
                    If nErrorCount = -1 Then
                        MsgBox("The resulting analysis log file had formatting errors. No error count is available.", , "Analyze Source")
                    Else
                        ' A count of 1 gets the singular wording; any other positive count is put
                        ' into the plural message, for example "Fail - 3 errors or nonconforming
                        ' items were found in the ICL file."
                        If nErrorCount = 1 Then
                            MsgBox("Fail - 1 error or nonconforming item was found in the ICL file.", , "Analyze Source")
                        Else
                            strLogFile = "Fail - " + nErrorCount.ToString() + " errors or nonconforming items were found in the ICL file."
                            MsgBox(strLogFile, , "Analyze Source")
                        End If
                    End If
                End If

            End If
            g_nActiveOperation = ACT_NONE
        End If

    End Sub

    ''' <summary>
    ''' This mirrors the source analysis step for step, but takes the destination text box, writes
    ''' destanalysis.log, records ACTIVE_ANALYSIS_DEST and warns when no log was produced.
    ''' </summary>
    Private Sub B_AnalyzeDestination_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles B_AnalyzeDestination.Click

        Dim aPath As String = ""
        Dim ax9workingDir As String = ""

        Dim strArgs As String = ""
        Dim strX9qExe As String = ""
        Dim nErrorCount As Integer = 0
        Dim nResult As Integer = 0
        Dim nChecks As Integer = 0
        Dim nConverted As Integer = 0
        Dim nDest0Type As Integer = 0

        Dim strTitle As String = ""
        Dim strWorkingLog As String = ""
        Dim strSourceCvtLog As String = ""
        Dim strSourceFileName As String = ""
        Dim strPathName As String = ""
        Dim strAppName As String = ""
        Dim strArgString As String = ""
        Dim strLogFile As String = ""
        Dim strCodeString As String = ""
        Dim strImageFileName As String = ""
        Dim strImgSemFile As String = ""

        Dim x9DestCmd As ProcessStartInfo = New ProcessStartInfo("x9Cmd.exe")
        Dim oAnalyzer As Process = Nothing

        nResult = CheckForActivity("Analyze Destination")
        If nResult > 0 Then
            Exit Sub
        End If
        ' The flag is reset only after CheckForActivity has found no running operation, the same
        ' as on the source side.
        g_nActiveOperation = ACT_NONE

        If Me.T_DestinationConvertToUCD.Text.Length = 0 Then
            MessageBox.Show("A destination file has not been selected.", "Analyze Destination")
            Exit Sub
        End If

        Try
            If System.IO.File.Exists(Me.T_DestinationConvertToUCD.Text) = False Then
                System.Windows.Forms.MessageBox.Show("The destination file does not exist.", "Analyze Destination")
                Exit Sub
            Else
                ' Only the return code is checked, as in the source analysis, and the format code
                ' it returns is replaced by the combo choice.
                nResult = x9qobj.GetHeaderInFile(Me.T_DestinationConvertToUCD.Text, strPathName, strImageFileName, strAppName, strTitle, strSourceFileName, strSourceCvtLog, strCodeString)
                If nResult <> 0 Then
                    MessageBox.Show("Error - the destination file is not compatible with standard X9.37 formatting.", "Analyze Destination")
                    Exit Sub
                End If
            End If
        Catch
            MessageBox.Show("There was a problem accessing the destination file.", "Analyze Destination")
            Exit Sub
        End Try


        nResult = CheckWorkingDirectory(0)
        If (nResult <> 0) Then
            Exit Sub
        End If

        ' The format is read from the same combo as the source analysis, so both analyses use
        ' whichever format is selected at the time.
        nDest0Type = C_AnalyzerICLFormat.SelectedIndex() + 1

        If nDest0Type = MainForm.UCD187 Then
            strCodeString = "ucd"
        ElseIf nDest0Type = MainForm.UCDFRB Then
            strCodeString = "frb"
        ElseIf nDest0Type = MainForm.UCDViewPointe Then
            strCodeString = "vpt"
        ElseIf nDest0Type = MainForm.UCDEndpoint Then
            strCodeString = "ept"
        ElseIf nDest0Type = MainForm.UCDSVPCO Then
            strCodeString = "svpco"
        ElseIf nDest0Type = MainForm.UCDFRB Then
            strCodeString = "frb"
        ElseIf nDest0Type = MainForm.DSTU_X937_2003 Then
            strCodeString = "937"
        ElseIf nDest0Type = MainForm.Wachovia_DSTU_X937with61 Then
            strCodeString = "937w61"
        ElseIf nDest0Type = MainForm.Wachovia_DSTU_X937without61 Then
            strCodeString = "937w"
        ElseIf nDest0Type = MainForm.X9_100_180_2006 Then
            strCodeString = "180"
        ElseIf nDest0Type = MainForm.Canadian_X9_100_180_2006 Then
            strCodeString = "cdn"
        ElseIf nDest0Type = MainForm.Wells_Fargo_936 Then
            strCodeString = "wfb"
        Else
            strCodeString = "ucd"
        End If

        If CB_OpenAnalysis.Checked Then

            ' Viewer-only mode: no -a option is given, so no log is written and no count is shown.
            strArgs = """" & VBG.g_strX9Viewer & """ -v """ & strCodeString & """ """ & Me.T_DestinationConvertToUCD.Text & """"
            strLogFile = "Now calling the X9 file viewer using the following options" & vbCrLf
            x9qobj.LogMessage(strLogFile)
            x9qobj.LogMessage(strArgs)
            Try
                nResult = Shell(strArgs, AppWinStyle.NormalFocus, False, -1)
            Catch excpt As Exception
                System.Windows.Forms.MessageBox.Show("The X9 Viewer/Format Analyzer application was not available.", "Analyze Destination", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try

        Else
            aPath = System.IO.Path.GetDirectoryName(VBG.g_strX9Viewer)

            ' run the command and get the result.
            ax9workingDir = System.IO.Path.GetDirectoryName(VBG.g_strX9Viewer)

            strX9qExe = My.Computer.FileSystem.CombinePath(ax9workingDir, "x9Cmd.exe")   ' x9q folder
            ' The destination log has its own fixed name, so it never overwrites the source
            ' analysis log in the shared working directory.
            strWorkingLog = My.Computer.FileSystem.CombinePath(VBG.g_ax9workingDir, "destanalysis.log")
            If System.IO.File.Exists(strWorkingLog) Then
                Try
                    System.IO.File.Delete(strWorkingLog)
                Catch excpt As System.IO.IOException
                    MessageBox.Show("There was a problem deleting the previous analysis file in the working directory.", "Analyze Destination", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                Catch
                    MessageBox.Show("There was a problem deleting the analysis file in the working directory.", "Analyze Destination", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End Try
            End If

            strImgSemFile = strWorkingLog & ".sem"
            If System.IO.File.Exists(strImgSemFile) Then
                Try
                    System.IO.File.Delete(strImgSemFile)
                Catch
                    MessageBox.Show("There was a problem deleting the semaphore file in the working directory.", "Analyze Destination", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End Try
            End If

            ' The five tokens are laid out as in the source analysis, with the destination file as
            ' the last one.
            strArgs = " -a " & """" & strWorkingLog & """" & " -v """ & strCodeString & """ """ & Me.T_DestinationConvertToUCD.Text & """"

            strArgString = strArgs
            nConverted = 0
            g_nActiveOperation = ACT_ANALYSIS

            ' The in-process attempt is ruled by the same setting as the source analysis, with the
            ' same semaphore test for success.
            If (g_nUCDAnalysis_UseCommandLine = 0) Then

                strLogFile = "Accessing X9 Viewer Assembly directly using the following command string: "
                x9qobj.LogMessage(strLogFile)
                x9qobj.LogMessage(strArgString)
                AnalyzeICLFile(strArgString, 5, nResult)
                nConverted = 2
                If (nResult = 0) AndAlso System.IO.File.Exists(strImgSemFile) Then
                    nConverted = 1
                End If
            End If

            ' This is the fallback to x9Cmd.exe, used in command-line mode or when the in-process
            ' run did not produce a semaphore.
            If (g_nUCDAnalysis_UseCommandLine > 0) Or (nConverted <> 1) Then

                strLogFile = "Accessing X9 Viewer using the following command line options: "
                x9qobj.LogMessage(strLogFile)
                x9qobj.LogMessage(strArgString)
                x9DestCmd.Arguments = strArgString
                x9DestCmd.WorkingDirectory = aPath
                x9DestCmd.FileName = strX9qExe
                x9DestCmd.UseShellExecute = True

                x9qobj.ProgressStatus = X9ProgressStatus.Go
                Dim nDLLHandle As IntPtr = Marshal.GetHINSTANCE(System.Reflection.Assembly.GetExecutingAssembly.GetModules()(0))
                x9qobj.StartProgressDialog(Me.Handle, CInt(nDLLHandle), "Format Analyzer Progress")


                nConverted = 0
                nChecks = 0
                ' The states and check limits are the same as in the source loop: 150 checks give
                ' a timeout, and a semaphore gives a success.
                While nConverted = 0

                    If nChecks = 0 Then
                        nResult = x9qobj.UpdateProgressDialog(Me.Handle, CInt(nDLLHandle), 100, nChecks, 1, 1, "")
                        Try
                            oAnalyzer = Process.Start(x9DestCmd)
                        Catch excpt As System.Exception
                            nConverted = 4
                        End Try
                        nChecks = nChecks + 1
                    Else
                        WaitUpTo30Seconds(1)
                        nChecks = nChecks + 1
                        If nChecks <= 90 Then
                            nResult = x9qobj.UpdateProgressDialog(Me.Handle, CInt(nDLLHandle), 100, nChecks, 1, 1, "")
                        Else
                            nResult = x9qobj.UpdateProgressDialog(Me.Handle, CInt(nDLLHandle), 200, nChecks, 1, 1, "")
                        End If
                        If nResult > 0 Then
                            nConverted = 2
                        End If
                        If System.IO.File.Exists(strImgSemFile) Then
                            nConverted = 1
                        End If
                        ' A timeout on check 150 is set after the semaphore test, so it takes
                        ' precedence on that pass.
                        If nChecks = 150 Then
                            nConverted = 3
                        End If
                    End If
                End While
                x9qobj.StopProgressDialog()
                ' As in the source analysis, a cancelled or timed-out analyzer is ended.
                Try
                    If nConverted = 2 Or nConverted = 3 Then oAnalyzer?.Kill()
                Catch
                End Try
            End If

            g_nActiveOperation = ACT_NONE
            If (nConverted = 4) Then
                MessageBox.Show("The X9 Viewer/Format Analyzer application was not available.", "Analyze Destination", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            If nConverted = 2 Then
                MessageBox.Show("The analyze operation was terminated. No result is available for viewing.", "Analyze Destination", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            If nConverted = 3 Then
                MessageBox.Show("The analyze operation timed-out before a result was obtained.", "Analyze Destination", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            If nConverted = 5 Then
                MessageBox.Show("There was a problem during the analyze operation.", "Analyze Destination", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            ' Unlike the source analysis, a missing log here gives a warning and an exit.
            If System.IO.File.Exists(strWorkingLog) Then

                nErrorCount = nGetAnalysisFileErrorCount(strWorkingLog)
                ' The destination analysis is recorded as the current result, so it replaces any
                ' source result that was current before.
                g_nActiveAnalysisResult = ACTIVE_ANALYSIS_DEST
                If nErrorCount = 0 Then
                    MsgBox("Pass - no errors or non-conforming items were found in the ICL file.", , "Analyze Destination")
                Else
                    If nErrorCount = -1 Then
                        MsgBox("The resulting analysis log file had formatting errors. No error count is available.", , "Analyze Destination")
                    Else
                        If nErrorCount = 1 Then
                            MsgBox("Fail - 1 error or nonconforming item was found in the ICL file.", , "Analyze Destination")
                        Else
                            strLogFile = "Fail - " + nErrorCount.ToString() + " errors or nonconforming items were found in the ICL file."
                            MsgBox(strLogFile, , "Analyze Destination")
                        End If
                    End If
                End If

            Else
                ' A missing log means the run ended (semaphore or otherwise) without writing a log
                ' file, so no count can be shown.
                MessageBox.Show("There was a problem generating the analysis file. No error count is available.", "Analyze Destination", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            g_nActiveOperation = ACT_NONE
        End If

    End Sub

    ''' <summary>
    ''' Runs the analysis in-process by constructing an x9cmd from the command line and its token
    ''' count; the constructor does the work. The status written to nReturnValue is what the caller
    ''' tests together with the semaphore file.
    ''' </summary>
    Private Sub AnalyzeICLFile(ByVal strCommandLine As String, ByVal nArgCount As Integer, ByRef nReturnValue As Integer)

        Dim x9Command As x9cmd
        ' The module handle of the executing assembly is passed to x9cmd along with the form
        ' handle and the shared x9qobj.
        Dim hInstance As IntPtr = Marshal.GetHINSTANCE(System.Reflection.Assembly.GetExecutingAssembly.GetModules()(0))
        Dim nResult As Integer
        Dim strLogMessage As String

        Try
            ' nResult is passed to the constructor, and whatever value it holds after the call is
            ' returned.
            x9Command = New x9cmd(strCommandLine, nArgCount, hInstance, Me.Handle, x9qobj, nResult)
        Catch e As Exception
            ' On failure, the progress dialog is closed and the status is set back to Go, so the
            ' command-line fallback can open a fresh dialog. The failure is only logged, not shown
            ' to the user.
            x9qobj.StopProgressDialog()
            x9qobj.ProgressStatus = X9ProgressStatus.Go
            strLogMessage = "Unable to instantiate the X9Cmd: " + e.Message + " "
            x9qobj.LogMessage(strLogMessage)
        End Try
        ' The x9cmd object is not kept between calls.
        x9Command = Nothing
        ' nResult is a local that starts at 0. If construction throws before it is set, 0 is
        ' returned, and the caller then relies on the semaphore file to decide whether the run
        ' succeeded.
        nReturnValue = nResult

    End Sub

    ''' <summary>
    ''' A right-click opens the help file at the "Test File" keyword, but only while help is
    ''' enabled; left clicks are ignored here.
    ''' </summary>
    Private Sub QualifierGo_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles QualifierGo.MouseDown

        Dim strApplicationStartupPath As String = ""
        ' The HelpProvider only holds the help file path and is not attached to any control.
        Dim hpControlHelp As HelpProvider = New HelpProvider

        If g_nActiveHelpEnable = 0 Then
            Exit Sub
        End If

        ' Only the right button opens help, so normal left-click handling on the button is
        ' unaffected.
        If e.Button = MouseButtons.Right Then
            strApplicationStartupPath = Application.StartupPath().ToString()
            ' The help file is expected in the application's startup folder under the fixed name
            ' X9QHelp.chm.
            hpControlHelp.HelpNamespace = strApplicationStartupPath & "\X9QHelp.chm"
            ' KeywordIndex opens the help index at the given keyword, not at a topic file.
            Help.ShowHelp(Me, hpControlHelp.HelpNamespace, HelpNavigator.KeywordIndex, "Test File")
        End If

    End Sub

    ''' <summary>
    ''' Works the same as QualifierGo_MouseDown, but opens the "Correct Subset" keyword.
    ''' </summary>
    Private Sub CorrectorGo_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CorrectorGo.MouseDown

        Dim strApplicationStartupPath As String = ""
        Dim hpControlHelp As HelpProvider = New HelpProvider

        If g_nActiveHelpEnable = 0 Then
            Exit Sub
        End If

        If e.Button = MouseButtons.Right Then
            strApplicationStartupPath = Application.StartupPath().ToString()
            hpControlHelp.HelpNamespace = strApplicationStartupPath & "\X9QHelp.chm"
            Help.ShowHelp(Me, hpControlHelp.HelpNamespace, HelpNavigator.KeywordIndex, "Correct Subset")
        End If

    End Sub

    ''' <summary>
    ''' A right-click, while help is enabled, opens the "Correct All" keyword in the same help file.
    ''' </summary>
    Private Sub CorrectorGoAll_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CorrectorGoAll.MouseDown

        Dim strApplicationStartupPath As String = ""
        Dim hpControlHelp As HelpProvider = New HelpProvider

        If g_nActiveHelpEnable = 0 Then
            Exit Sub
        End If

        If e.Button = MouseButtons.Right Then
            strApplicationStartupPath = Application.StartupPath().ToString()
            hpControlHelp.HelpNamespace = strApplicationStartupPath & "\X9QHelp.chm"
            Help.ShowHelp(Me, hpControlHelp.HelpNamespace, HelpNavigator.KeywordIndex, "Correct All")
        End If

    End Sub

    ''' <summary>
    ''' A right-click, while help is enabled, opens the "Convert To UCD 187" keyword.
    ''' </summary>
    Private Sub B_ConvertToUCD_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles B_ConvertToUCD.MouseDown

        Dim strApplicationStartupPath As String = ""
        Dim hpControlHelp As HelpProvider = New HelpProvider

        If g_nActiveHelpEnable = 0 Then
            Exit Sub
        End If

        If e.Button = MouseButtons.Right Then
            strApplicationStartupPath = Application.StartupPath().ToString()
            hpControlHelp.HelpNamespace = strApplicationStartupPath & "\X9QHelp.chm"
            Help.ShowHelp(Me, hpControlHelp.HelpNamespace, HelpNavigator.KeywordIndex, "Convert To UCD 187")
        End If

    End Sub
    ''' <summary>
    ''' This handles MouseDown on the same button whose Click starts the source analysis. A
    ''' right-click therefore only opens the "Analyze Source" help, because Click follows the left
    ''' button.
    ''' </summary>
    Private Sub B_AnalyzeSource_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles B_AnalyzeSource.MouseDown

        Dim strApplicationStartupPath As String = ""
        Dim hpControlHelp As HelpProvider = New HelpProvider

        If g_nActiveHelpEnable = 0 Then
            Exit Sub
        End If

        If e.Button = MouseButtons.Right Then
            strApplicationStartupPath = Application.StartupPath().ToString()
            hpControlHelp.HelpNamespace = strApplicationStartupPath & "\X9QHelp.chm"
            Help.ShowHelp(Me, hpControlHelp.HelpNamespace, HelpNavigator.KeywordIndex, "Analyze Source")
        End If

    End Sub

    ''' <summary>
    ''' This handles MouseDown on the destination analysis button; a right-click opens the "Analyze
    ''' Destination" keyword while help is enabled.
    ''' </summary>
    Private Sub B_AnalyzeDestination_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles B_AnalyzeDestination.MouseDown

        Dim strApplicationStartupPath As String = ""
        Dim hpControlHelp As HelpProvider = New HelpProvider

        If g_nActiveHelpEnable = 0 Then
            Exit Sub
        End If

        If e.Button = MouseButtons.Right Then
            strApplicationStartupPath = Application.StartupPath().ToString()
            hpControlHelp.HelpNamespace = strApplicationStartupPath & "\X9QHelp.chm"
            Help.ShowHelp(Me, hpControlHelp.HelpNamespace, HelpNavigator.KeywordIndex, "Analyze Destination")
        End If

    End Sub

    ''' <summary>
    ''' A right-click, while help is enabled, opens the "Correct Image Files" keyword in
    ''' X9QHelp.chm.
    ''' </summary>
    Private Sub TIFFCorrectFiles_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TIFFCorrectFiles.MouseDown

        Dim strApplicationStartupPath As String = ""
        Dim hpControlHelp As HelpProvider = New HelpProvider

        If g_nActiveHelpEnable = 0 Then
            Exit Sub
        End If

        If e.Button = MouseButtons.Right Then
            strApplicationStartupPath = Application.StartupPath().ToString()
            hpControlHelp.HelpNamespace = strApplicationStartupPath & "\X9QHelp.chm"
            Help.ShowHelp(Me, hpControlHelp.HelpNamespace, HelpNavigator.KeywordIndex, "Correct Image Files")
        End If

    End Sub

End Class
