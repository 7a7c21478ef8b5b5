' Handles the Correct MICR button. It checks that source and destination names are set, that the
' source is not TIFF, that the license levels allow it and that a qualifier run with MICR match
' enabled has left results. It then prepares the working directory, results directory, pick list
' copy and destination, and hands the source and copied pick list to x9qobj.MicrCorrection behind
' a progress dialog. State moves through form globals (the g_nActive result flags,
' g_nLastNonConformingCount, g_nActiveOperation) and the VBG settings. After a run the qualifier
' flag is cleared, so Test File must run before the next correction. vbax9globals holds shared
' path and viewer settings and appends messages to a log file.
Imports System.IO

Imports System.Runtime.InteropServices
Imports MelsaRia

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form
    '----------------------------------------------------------------
    'X9Logger global system object reference
    '----------------------------------------------------------------


    '----------------------------------------------------------------
    'X9Qualifier Globals
    '----------------------------------------------------------------

    Public Enum ThemeAppProperties
        ''' <summary>
        ''' Each member is a single distinct bit (1, 2, 4), so members can be combined with Or into
        ''' one flag value.
        ''' </summary>
        STAP_ALLOW_NONCLIENT = (1 << 0)
        STAP_ALLOW_CONTROLS = (1 << 1)
        STAP_ALLOW_WEBCONTENT = (1 << 2)
    End Enum


    '----------------------------------------------------------------------------------------------------------------------
    '----------------------------------------------------------------------------------------------------------------------
    'Simple Correct MICR from suspect records concurrent with qualifier credentials
    '----------------------------------------------------------------------------------------------------------------------
    '----------------------------------------------------------------------------------------------------------------------
    Private Sub CorrectorMicrGo_Click(ByVal sender As System.Object, _
     ByVal e As System.EventArgs) Handles CorrectorMicrGo.Click
        ' SelectedIndex is zero-based, so the first list entry gives 1; with nothing selected (-1)
        ' the result is 0.
        Dim nEncoding As Int32 = C_Encoding.SelectedIndex + 1
        Dim nByteOrder As Int32 = C_ByteOrder.SelectedIndex + 1
        ' True only when the second entry of the TIFF byte order list is selected.
        Dim nTIFFOrder As Boolean = C_TIFFByteOrder.SelectedIndex = 1

        Dim strResults As String = ""
        Dim strMessage As String = ""
        Dim strSubMessage As String = ""
        Dim strExt As String = ""
        Dim strSourceFile As String = ""
        Dim strTemp As String = ""
        Dim strFullMICRPickFile As String = ""
        Dim strDetailFile As String = ""
        Dim strWorkingDir As String = ""
        Dim strResultsDir As String = ""
        Dim nErrorCount As Int32 = 0
        Dim nErrorloopcount As Int32 = 0
        Dim bTempBool As Boolean
        Dim nIntReturnCode As Int32

        ' A positive count from CheckForActivity ends the handler before any global or control is
        ' changed.
        If (CheckForActivity("X9.37 Correct Subset") > 0) Then
            Exit Sub
        End If

        ' The marker is cleared during validation and only set to ACT_CORRECTMICR just before the
        ' library call; it is cleared again at the end.
        g_nActiveOperation = ACT_NONE
        x9qobj.ProgressStatus = X9Lib.X9ProgressStatus.Go
        ' A missing name clears every g_nActive result flag and the status box, so the
        ' g_nActiveQualifierResult check below fails until Test File runs again.
        If (T_Filename.Text.Length = 0 Or T_CorrectMicrDest.Text.Length = 0) Then
            If (T_Filename.Text.Length = 0) Then
                MessageBox.Show("The source filename has not been selected", "X9.37 Correct MICR")
            ElseIf (T_CorrectMicrDest.Text.Length = 0) Then
                MessageBox.Show("The destination filename has not been selected", "X9.37 Correct MICR")
            End If
            g_nActiveCorrectorResult = CORRECT_NONE
            g_nActiveQualifierResult = 0
            g_nActiveCorrectTIFFResult = 0
            g_nActiveConversionResult = 0
            g_nActiveAnalysisResult = 0
            T_QualifierStatus.Text = ""
            T_QualifierStatus.BackColor = Color.White
            T_QualifierStatus.ForeColor = Color.Black
            Exit Sub
        End If

        strExt = System.IO.Path.GetExtension(T_Filename.Text)
        ' The comparison is case-sensitive, so only these two spellings of the extension are
        ' rejected here.
        If (strExt = ".TIF" Or strExt = ".tif") Then
            MessageBox.Show("Correct MICR cannot be run on TIFF source files.", "X9.37 Correct MICR")
            Exit Sub
        End If

        ' The license checks run in order: 0 gives the demo message, below 2 refuses correction,
        ' below 16 refuses MICR correction; a flag of 8 passes the first two and stops at the
        ' third.
        If (g_nActiveLicenseFlag = 0) Then
            Call DemoOnlyMessage("X9.37 Correct MICR")
            Exit Sub
        End If
        If (g_nAMPLibLicenseFlag < 2) Then
            strTemp = String.Format("This computer is not licensed for X9.37 correction. Please contact All My Paper sales for additional licenses.")
            MessageBox.Show(strTemp, "X9.37 Correct MICR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        If (g_nAMPLibLicenseFlag < 16) Then
            strTemp = String.Format("This computer is not licensed for X9.37 MICR correction. Please contact All My Paper sales for additional licenses.")
            MessageBox.Show(strTemp, "X9.37 Correct MICR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ' Correction needs a qualifier pass with MICR match on and bad-character testing off, and
        ' a nonzero qualifier result from that pass.
        If (B_OpMICRMismatch.Checked = False) Then
            MessageBox.Show("Select the Qualifier Presets MICR Match option, press Test File to run the qualifier and then try Correct MICR again.", "X9.37 Correct MICR")
            Exit Sub
        End If
        If (g_nActiveQualifierResult = 0) Then
            MessageBox.Show("Please press Test File to run the qualifier and then try" & " Correct MICR again.", "X9.37 Correct MICR")
            Exit Sub
        End If
        If (B_OpBadChars.Checked = True) Then
            MessageBox.Show("Please uncheck the Bad Character Test Option, press Test File to run the qualifier and then try" & " Correct MICR again.", "X9.37 Correct MICR")
            Exit Sub
        End If

        '-----------------------------------------------------------------------------
        'make sure our working directory exists
        '-----------------------------------------------------------------------------
        If (VBG.g_ax9workingDir.Length > 0) Then
            ' A configured but missing working directory is created; if creation throws, the user
            ' is sent back to Files Setup.
            strWorkingDir = VBG.g_ax9workingDir
            If (Directory.Exists(strWorkingDir) = False) Then
                Try
                    System.IO.Directory.CreateDirectory(strWorkingDir)
                Catch
                    strTemp = String.Format("The working directory specified does not exist. Enter a new value in the Files Setup tab and try again.")
                    MessageBox.Show(strTemp, "X9.37 Correct MICR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End Try
            End If
        End If

        '-----------------------------------------------------------------------------
        'Make sure we have a pick list either from prior qualifer operation or 
        'from the open file dialog on the Report tab
        '-----------------------------------------------------------------------------
        If (g_nActiveQualifierResult = 0 And VBG.g_PickFile.Length = 0) Then
            MessageBox.Show("There is no pick list file to use for MICR correction.", "X9.37 Correct MICR")
            Exit Sub
        End If
        '--------------------------------------------------------------------------------
        'Setup the temporary pick list file with summary first three party groups
        'as input to the correct MICR function
        '--------------------------------------------------------------------------------
        strFullMICRPickFile = VBG.g_PickFile & ".txt"
        If (File.Exists(strFullMICRPickFile)) Then
            Try
                File.Delete(strFullMICRPickFile)
            Catch
                strTemp = String.Format("Unable to delete the temporary input pick list file: ") & strFullMICRPickFile & _
                 ". The file may be in use by another program."
                MessageBox.Show(strTemp, "X9.37 Correct MICR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End Try
        End If
        Try
            My.Computer.FileSystem.CopyFile(VBG.g_PickFile, strFullMICRPickFile)
        Catch ex As Exception
            strTemp = String.Format("There was a problem creating a copy of the input pick list file: ") & strFullMICRPickFile & _
             ". The file may be in use by another program."
            MessageBox.Show(strTemp, "X9.37 Correct MICR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End Try

        ' With no configured working directory, the default becomes an Images folder beside the
        ' source file, stored back into VBG for later steps.
        If (VBG.g_ax9workingDir.Length = 0) Then
            VBG.g_ax9workingDir = System.IO.Path.GetDirectoryName(T_Filename.Text) & "\" & "Images"
        End If

        '-----------------------------------------------------------------------------
        'Make sure the report and results directory is valid selection
        '-----------------------------------------------------------------------------
        If (VBG.g_ax9resultsDir.Length > 0) Then
            ' Same create-or-abort rule as the working directory, applied to the results
            ' directory.
            strResultsDir = VBG.g_ax9resultsDir
            If (Directory.Exists(strResultsDir) = False) Then
                Try
                    System.IO.Directory.CreateDirectory(strResultsDir)
                Catch
                    strTemp = String.Format("The results directory specified does not exist. Reenter a new value in the Files Setup tab and try again.")
                    MessageBox.Show(strTemp, "X9.37 Correct MICR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End Try
            End If
        End If

        '--------------------------------------------------------------------------------
        'Make sure the destination file is not in the way
        '--------------------------------------------------------------------------------
        If (File.Exists(T_CorrectMicrDest.Text) = True) Then
            Try
                File.Delete(T_CorrectMicrDest.Text)
            Catch
                strTemp = String.Format("Unable to delete destination filename: ") & T_CorrectMicrDest.Text & _
                 ". The file may be in use by another program."
                MessageBox.Show(strTemp, "X9.37 Correct MICR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End Try
        End If
        ' With no nonconforming items from the last qualifier run, the source is copied unchanged
        ' to the destination and MicrCorrection is never called; a failed copy only turns the
        ' status yellow.
        If (g_nLastNonConformingCount = 0) Then
            Try
                My.Computer.FileSystem.CopyFile(T_Filename.Text, T_CorrectMicrDest.Text)
                strMessage = "MICR correction was successful."
                T_QualifierStatus.Text = strMessage
                T_QualifierStatus.BackColor = Color.LightGreen
            Catch ex As Exception
                strMessage = "MICR correction was successful but there was a problem creating the destination file."
                T_QualifierStatus.Text = strMessage
                T_QualifierStatus.BackColor = Color.LightYellow
            End Try
            MessageBox.Show("There were no MICR mismatches in the source X9.37 file.", "X9.37 Correct MICR")
            Exit Sub
        End If

        '-----------------------------------------------------------------------------
        'setup the results directory now that we're past the quiet box if it is needed at all
        '-----------------------------------------------------------------------------
        If (VBG.g_ax9resultsDir.Length = 0) Then
            ' The default results directory is a Results folder beside the source, set only when
            ' correction will actually run.
            VBG.g_ax9resultsDir = System.IO.Path.GetDirectoryName(T_Filename.Text) & "\" & "Results"
        End If

        '-----------------------------------------------------------------------------
        'what is the sound of one data file?
        '-----------------------------------------------------------------------------
        If (VBG.g_ax9workingDir.Length = 0) Then
            strWorkingDir = System.IO.Path.GetDirectoryName(T_Filename.Text) & "\" & "Images"
            x9qobj.WorkingDirectory = ""
        Else
            strWorkingDir = VBG.g_ax9workingDir
            x9qobj.WorkingDirectory = strWorkingDir
        End If
        '-----------------------------------------------------------------------------
        'Correcting MICR. Now what?
        '-----------------------------------------------------------------------------
        strMessage = "Starting X9.37 MICR Correction ..."
        T_QualifierStatus.Text = strMessage
        T_QualifierStatus.BackColor = Color.White
        T_QualifierStatus.ForeColor = Color.Black
        strSourceFile = T_Filename.Text
        ' These buttons stay disabled during the library call and are enabled again whatever code
        ' it returns.
        CorrectorGo.Enabled = False
        QualifierGo.Enabled = False
        CorrectorGoAll.Enabled = False
        CorrectorGoBadChar.Enabled = False

        g_nActiveOperation = ACT_CORRECTMICR
        ' Cleared before the run, so the no-mismatch shortcut above is not taken on a later click
        ' unless something sets the count again.
        g_nLastNonConformingCount = 0
        nErrorloopcount = 0
        ' Image repair is turned off because this pass changes only MICR data.
        x9qobj.RepairImages = False
        bTempBool = x9qobj.RepairImages
        nEncoding = 1
        ' The working directory is re-read from VBG, which by now holds either the configured path
        ' or the Images default.
        If (VBG.g_ax9workingDir.Length = 0) Then
            strWorkingDir = ""
        Else
            strWorkingDir = VBG.g_ax9workingDir
        End If
        x9qobj.WorkingDirectory = strWorkingDir
        x9qobj.DestinationFile = ""

        ' If the property rejects the destination name, it falls back to empty rather than
        ' aborting.
        Try
            x9qobj.DestinationFile = T_CorrectMicrDest.Text
        Catch
            x9qobj.DestinationFile = ""
        End Try

        ' These run before the VBG pick, report and analysis names are passed to x9qobj, so any
        ' names they build are the ones the library uses.
        Call BuildSuspectsFilename()
        Call BuildReportFilename()
        x9qobj.PickFile = VBG.g_PickFile
        x9qobj.ReportFile = VBG.g_ReportFile
        x9qobj.AnalysisFile = VBG.g_AnalysisFile
        Call nInitObjectRec61and68Settings()
        'display a progress indicator 

        Dim intPtr As IntPtr =
            Marshal.GetHINSTANCE(
                Reflection.Assembly.GetExecutingAssembly.GetModules()(0))
        ' The form handle and the module instance handle from Marshal.GetHINSTANCE are passed to
        ' the library's progress dialog.
        x9qobj.StartProgressDialog(Me.Handle, intPtr, "Correct MICR Progress")
        Me.Cursor = Cursors.WaitCursor
        ' The source and the ".txt" pick list copy go in; 0 means success, and the dialog is
        ' stopped and the cursor restored after the call returns.
        nIntReturnCode = x9qobj.MicrCorrection(strSourceFile, strFullMICRPickFile)
        Me.Cursor = Cursors.Default
        x9qobj.StopProgressDialog()

        CorrectorGo.Enabled = True
        QualifierGo.Enabled = True
        CorrectorGoAll.Enabled = True
        CorrectorGoBadChar.Enabled = True
        If (nIntReturnCode = 0) Then
            strMessage = "MICR correction was successful."
            T_QualifierStatus.Text = strMessage
            T_QualifierStatus.BackColor = Color.LightGreen
            MessageBox.Show("Completed successfully.", "X9.37 Correct MICR")
            If (nErrorCount > 0) Then
                MessageBox.Show(strResults, "X9.37 Correct MICR Report")
            End If
        ElseIf (nIntReturnCode = 138 Or nIntReturnCode = 150 Or nIntReturnCode = 151 Or nIntReturnCode = 152) Then
            '------------------------------------------------------------------------------------
            'MICR correction was performed so reformat the message and reflect possible conform, balance issues
            'All other 150 and 151 message logic dynamically assigned by most recent x9.37 correction operation
            '------------------------------------------------------------------------------------
            strMessage = "MICR correction was successful with some issues."
            ' Codes 138, 150, 151 and 152 count as correction done with issues: 151 may not
            ' conform, 138 and 152 may not balance, 150 may not print; the status turns yellow.
            If (nIntReturnCode = 151) Then
                strMessage = "MICR correction was successful but destination file may not conform."
            ElseIf (nIntReturnCode = 138) Then
                strMessage = "MICR correction was successful but destination file may not balance."
            ElseIf (nIntReturnCode = 152) Then
                strMessage = "MICR correction was successful but destination file may not balance."
            ElseIf (nIntReturnCode = 150) Then
                strMessage = "MICR correction was successful but destination file may not print."
            End If
            T_QualifierStatus.Text = strMessage
            T_QualifierStatus.BackColor = Color.LightYellow
            ' The library text for the code is fetched into strMessage, then replaced with fixed
            ' text for 151.
            x9qobj.GetMessage(nIntReturnCode, strMessage)
            'reset the string to override the generic message
            If (nIntReturnCode = 151) Then
                strMessage = "May not conform to Annex F and/or X9.100-181."
            End If
            strSubMessage = "Completed successfully."
            MessageBox.Show(strSubMessage, "X9.37 Correct MICR")
            If (nErrorCount > 0) Then
                MessageBox.Show(strResults, "X9.37 Correct MICR")
            End If
        Else
            ' Any other code is failure: the library's text for that code appears in both the
            ' status box and the alert.
            x9qobj.GetMessage(nIntReturnCode, strMessage)
            T_QualifierStatus.Text = strMessage
            T_QualifierStatus.BackColor = Color.White
            T_QualifierStatus.ForeColor = Color.Black
            strSubMessage = "The Correct MICR operation experienced the following AX9Lib problem: " & strMessage
            MessageBox.Show(strSubMessage, "X9.37 Correct MICR Failed", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            If (strResults.Length > 0) Then
                MessageBox.Show(strResults, "X9.37 Correct MICR Failed")
            End If
        End If

        '--------------------------------------------------------------------------------
        'Record active file reset the prior indications
        '--------------------------------------------------------------------------------
        If (g_nActiveLicenseFlag > 0) Then
            g_nActiveCorrectorResult = 1
            g_nActiveQualifierResult = 0
            g_nActiveCorrectTIFFResult = 0
            g_nActiveConversionResult = 0
            g_nActiveAnalysisResult = 0
            Call CopyResultsFiles()
        Else
            g_nActiveCorrectorResult = CORRECT_NONE
            g_nActiveQualifierResult = 0
            g_nActiveCorrectTIFFResult = 0
            g_nActiveConversionResult = 0
            g_nActiveAnalysisResult = 0
        End If


        '-----------------------------------------------------------------------------
        'Create the summary file if there are any results
        '-----------------------------------------------------------------------------

        If (nErrorCount > 0) Then
            ' The summary goes to the results directory, or, if none is set, to the working
            ' directory or the Images default, while VBG still gets the Results default.
            If (VBG.g_ax9resultsDir.Length = 0) Then
                If (VBG.g_ax9workingDir.Length = 0) Then
                    strResultsDir = System.IO.Path.GetDirectoryName(T_Filename.Text) & "\" & "Images"
                Else
                    strResultsDir = VBG.g_ax9workingDir
                End If
                VBG.g_ax9resultsDir = System.IO.Path.GetDirectoryName(T_Filename.Text) & "\" & "Results"
            Else
                strResultsDir = VBG.g_ax9resultsDir
            End If
            ' The summary name is the source file name plus ".sum", so in.x937 becomes
            ' in.x937.sum.
            strTemp = strResultsDir & "\" & System.IO.Path.GetFileName(T_Filename.Text) & ".sum"
            Try
                ' File number 1 is opened in Binary mode, so FilePut writes the string's
                ' characters with no length prefix.
                FileOpen(1, strTemp, OpenMode.Binary)
                FilePut(1, strResults)
                FileClose(1)
            Catch
                MessageBox.Show("There was a problem creating the summary file.", "X9.37 Correct MICR")
            End Try
        End If

        If (nErrorloopcount > 0) Then
            My.Computer.FileSystem.DeleteFile(strSourceFile)
            My.Computer.FileSystem.DeleteDirectory(strDetailFile, FileIO.DeleteDirectoryOption.DeleteAllContents)
        End If
        ' The operation marker is cleared last, after results are copied and the summary is
        ' written.
        g_nActiveOperation = ACT_NONE
    End Sub


End Class

''' <summary>
''' Shared settings for paths, viewers, logging and modes, plus the log writer that resolves
''' g_LogFile against g_originalDir.
''' </summary>
Public Class vbax9globals
    ''' <summary>
    ''' Base directory for relative log file names in logMessage.
    ''' </summary>
    Public g_originalDir As String 'used to log the original working directory at startup
    Public g_ax9workingDir As String 'store image files during a process
    Public g_ax9resultsDir As String 'save report files for later review
    Public g_ReportFile As String 'Qualifier summary report output
    Public g_PickFile As String
    Public g_AnalysisFile As String
    Public g_strX9Viewer As String 'x9.37 image file viewer selection - contains compare viewer as well
    Public g_strXMLViewer As String 'x9.37 xml file viewer selection for future expansion
    Public g_strTextViewer As String 'Text file viewer selection for future expansion
    ''' <summary>
    ''' Either a full path (drive colon then backslash) or a name relative to g_originalDir; empty
    ''' turns logging off.
    ''' </summary>
    Public g_LogFile As String  'Application Log File Name
    Public g_LogEnable As Boolean 'Application Log File Enable
    Public g_GUIMode As Int32
    Public g_DebugMode As Int32 = 0
    Public g_AlternateINI As String
    Public g_defaultSettings As Int32
    ''' <summary>
    ''' Appends msg to the log. It resolves the path first, then writes each line of msg indented by
    ''' five spaces.
    ''' </summary>
    Public Sub logMessage(ByVal msg As String)
        Dim LOG_FILE_NAME As String = ""
        Dim sr As StreamWriter
        Dim sFile As FileStream
        Dim i As Int32
        Dim linelength As Int32
        'check for full path name in g_LogFile
        linelength = Len(g_LogFile)
        Dim j As Int32 = linelength
        If linelength > 3 Then
            For i = 0 To linelength - 1
                ' Only the first colon is examined: followed by a backslash, the name is used as
                ' is; either way setting i to linelength ends the loop.
                If g_LogFile(i) = ":" Then
                    If g_LogFile(i + 1) = "\" Then
                        LOG_FILE_NAME = g_LogFile
                    Else
                        j = i + 1
                    End If
                    i = linelength
                End If
            Next
        End If
        ' A relative name is joined to g_originalDir with exactly one backslash, so "app.log" with
        ' "C:\Prog" or "C:\Prog\" gives "C:\Prog\app.log"; an empty g_originalDir leaves no path,
        ' and nothing is logged.
        If LOG_FILE_NAME = "" And linelength > 0 Then
            linelength = Len(g_originalDir)
            If linelength > 0 Then
                If g_originalDir(linelength - 1) = "\" Then
                    LOG_FILE_NAME = g_originalDir + g_LogFile
                Else
                    LOG_FILE_NAME = g_originalDir + "\" + g_LogFile
                End If
            End If
        End If
        If g_LogEnable And LOG_FILE_NAME <> "" Then
            Try  'to avoid a crash when someone has the log file open.
                ' Append mode creates the file if it is absent and otherwise adds to its end.
                sFile = New FileStream(LOG_FILE_NAME, FileMode.Append)
                sr = New StreamWriter(sFile)
                ' Splitting on line feed alone keeps any carriage return at the end of each piece;
                ' every piece, even an empty one, becomes an indented line.
                Dim msg_lines As Array = msg.Split(Chr(10))
                For i = 0 To msg_lines.GetLength(0) - 1
                    sr.WriteLine("     " + msg_lines.GetValue(i))
                Next
                sr.Close()
                sFile.Close()
            Catch ex As FileNotFoundException
                MessageBox.Show("Log File Creation Failure: " & LOG_FILE_NAME, "X9Qualifier Log Message Error")
            Catch ioE As IOException
                MessageBox.Show("General I/O Exception with log file: " & LOG_FILE_NAME, "X9Qualifier Log Message Error")
            End Try
        End If
    End Sub 'logMessage
End Class
