' Drives the main form's Convert to UCD tab and its Setup menu. The convert handler checks the
' inputs and the license, prepares the working and results folders, and deletes any old
' destination. It then runs x9qobj.ConvertToUCD inside the library's progress dialog and turns the
' numeric result into status text and message boxes. The handlers share state in VBG
' (g_ax9workingDir, g_ax9resultsDir, file names), the g_nActive* result flags and
' FIO.s_WorkingDirectory. The working-directory helpers turn the configured folder into a full
' path, or fall back to an X9QTemp folder under g_strINIDirectory. The debug-log items switch
' library tracing to DebugLog.txt in the working directory, open that file in a viewer, or delete
' it.
Imports System.IO
Imports MelsaRia.X9Lib

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region "UCD Conversion Code"

    ''' <summary>
    ''' Order matters here: every guard (activity, empty fields, license, TIFF source) runs before
    ''' any folder or file is touched. The destination is deleted only after the folders are ready,
    ''' and the action buttons stay disabled only around the ConvertToUCD call.
    ''' </summary>
    Private Sub B_ConvertToUCD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B_ConvertToUCD.Click
        Dim nUCDEncodingType As Integer
        Dim nByteOrder As Integer

        ' The combo indexes are zero-based, so adding 1 gives a one-based code: the first entry
        ' (index 0) gives 1 and the second gives 2.
        nUCDEncodingType = C_Encoding.SelectedIndex + 1
        nByteOrder = C_ByteOrder.SelectedIndex + 1
        Dim hInstance As IntPtr

        Dim strMess As String
        Dim strLastDigitMess As String


        Dim nResult As Integer
        Dim bTIFFByteOrder As Boolean
        Dim strSourceFile As String

        Dim nSummaryCount As Integer
        Dim strSummary As String

        Dim strExtension As String

        ' True only when the second entry (index 1) of the TIFF byte-order combo is selected.
        bTIFFByteOrder = (C_TIFFByteOrder.SelectedIndex = 1)

        ' Both start empty. The summary message boxes and the .sum file further down depend on
        ' nSummaryCount being above zero or strSummary being non-empty.
        nSummaryCount = 0
        strSummary = ""

        ' A positive return ends the click before any flag or status is reset, so the state of the
        ' running operation is left alone.
        If CheckForActivity("Convert to UCD") > 0 Then
            Return
        End If

        ' Every result flag is cleared and progress is set to Go, so outcomes from an earlier
        ' operation do not leak into this run.
        g_nActiveOperation = ACT_NONE
        x9qobj.ProgressStatus = X9ProgressStatus.Go
        g_nActiveCorrectorResult = CORRECT_NONE
        g_nActiveQualifierResult = 0
        g_nActiveCorrectTIFFResult = 0
        g_nActiveConversionResult = 0
        g_nActiveAnalysisResult = 0

        T_QualifierStatus.Text = ""
        T_QualifierStatus.BackColor = Color.White
        T_QualifierStatus.ForeColor = Color.Black

        ' Only emptiness is checked here; whether the source file exists is left to the library
        ' call.
        If (T_SourceConvertToUCD.Text.Length = 0) Then
            MessageBox.Show("The source filename has not been selected.", "Convert to UCD")
            Return
        End If
        If (T_DestinationConvertToUCD.Text.Length = 0) Then
            MessageBox.Show("The destination filename has not been selected.", "Convert to UCD")
            Return
        End If

        ' A license flag of 0 shows the demo notice and stops before any file is created or
        ' deleted.
        If (g_nActiveLicenseFlag = 0) Then
            DemoOnlyMessage("Convert to UCD")
            Return
        End If

        ' GetExtension keeps the leading dot and returns an empty string when there is no
        ' extension, so a source with no extension passes this test.
        strExtension = System.IO.Path.GetExtension(T_SourceConvertToUCD.Text)
        ' ".tif" and ".tiff" are refused, in any case.
        If (strExtension.ToUpper = ".TIF") Or (strExtension.ToUpper = ".TIFF") Then
            MessageBox.Show("Convert to UCD cannot be run on TIFF source files.", "Convert to UCD")
            Return
        End If

        '+=============================================================+
        '| Working directory has been specified. Check to see if it   |
        '| exists. If it does not exist, quickly create it.            |
        '+=============================================================+
        Dim strDir As String
        ' With no configured working directory, the library gets an empty WorkingDirectory. strDir
        ' is then the Images folder beside T_Filename (not the UCD source), and it is not created
        ' here.
        If (VBG.g_ax9workingDir.Length() = 0) Then
            strDir = System.IO.Path.GetDirectoryName(T_Filename.Text) & "\Images"
            x9qobj.WorkingDirectory = ""
        Else
            strDir = VBG.g_ax9workingDir
            x9qobj.WorkingDirectory = strDir
        End If
        ' Only a configured working directory is created on demand. If that fails, the click ends
        ' with a warning before anything is deleted.
        If (VBG.g_ax9workingDir.Length() > 0) Then
            strDir = VBG.g_ax9workingDir
            If (System.IO.Directory.Exists(strDir) = False) Then
                Try
                    System.IO.Directory.CreateDirectory(strDir)
                Catch
                    strMess = String.Format("The working directory specified does not exist. Reenter a new value in the Files Setup tab and try again.")
                    MessageBox.Show(strMess, "Convert To UCD", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return
                End Try
            End If
        End If

        ' The default is stored in VBG, so it persists for later operations. For a source
        ' C:\data\in.x937 it becomes C:\data\Results.
        If (VBG.g_ax9resultsDir.Length = 0) Then
            VBG.g_ax9resultsDir = System.IO.Path.GetDirectoryName(T_SourceConvertToUCD.Text) & "\Results"
        End If

        Dim strDir1 As String
        If (VBG.g_ax9resultsDir.Length() > 0) Then
            strDir1 = VBG.g_ax9resultsDir
            If (System.IO.Directory.Exists(strDir1) = False) Then
                Try
                    System.IO.Directory.CreateDirectory(strDir1)
                Catch
                    strMess = String.Format("The results directory specified does not exist. Reenter a new value in the Files Setup tab and try again.")
                    MessageBox.Show(strMess, "Convert To UCD", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return
                End Try
            End If
        End If

        ' An existing destination is removed first. If the delete fails (for example, the file is
        ' open elsewhere), the click ends while the buttons are still enabled.
        If (System.IO.File.Exists(T_DestinationConvertToUCD.Text)) Then
            Try
                System.IO.File.Delete(T_DestinationConvertToUCD.Text)
            Catch
                strMess = String.Format("Unable to delete UCD destination filename: ") & T_DestinationConvertToUCD.Text & ". The file may be in use by another program."
                MessageBox.Show(strMess, "Convert To UCD", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End Try
        End If

        strMess = "Converting X9.37 File to UCD 187 ..."
        T_QualifierStatus.Text = strMess
        T_QualifierStatus.BackColor = Color.White
        T_QualifierStatus.ForeColor = Color.Black

        strSourceFile = Me.T_SourceConvertToUCD.Text

        ' The other action buttons are disabled for the whole synchronous conversion and
        ' re-enabled right after ConvertToUCD returns.
        CorrectorGo.Enabled = False
        QualifierGo.Enabled = False
        CorrectorGoAll.Enabled = False
        CorrectorGoBadChar.Enabled = False

        ' ACT_CONVERT stays set until the reset to ACT_NONE at the end of this handler.
        g_nActiveOperation = ACT_CONVERT

        ' If the library rejects the destination path, it gets an empty string instead.
        Try
            x9qobj.DestinationFile = T_DestinationConvertToUCD.Text
        Catch
            x9qobj.DestinationFile = ""
        End Try

        ' These rebuild the suspects and report names in VBG before they are copied to the
        ' library. AnalysisFile takes whatever VBG.g_AnalysisFile already holds, because
        ' BuildAnalysisFilename is not called here.
        BuildSuspectsFilename()
        BuildReportFilename()

        x9qobj.PickFile = VBG.g_PickFile
        x9qobj.ReportFile = VBG.g_ReportFile
        x9qobj.AnalysisFile = VBG.g_AnalysisFile

        ' The form handle and the instance handle of this assembly's first module go to the
        ' library's progress dialog. The handle is passed as a 32-bit Integer.
        hInstance = System.Runtime.InteropServices.Marshal.GetHINSTANCE(System.Reflection.Assembly.GetExecutingAssembly.GetModules()(0))
        x9qobj.StartProgressDialog(Me.Handle, hInstance.ToInt32, "Convert to UCD 187")
        Me.Cursor = Cursors.WaitCursor

        ' The call blocks until conversion ends. 0 means success; 138, 150, 151 and 152 mean
        ' success with warnings; any other value is a failure.
        nResult = x9qobj.ConvertToUCD(strSourceFile)

        Me.Cursor = Cursors.Default
        x9qobj.StopProgressDialog()

        CorrectorGo.Enabled = True
        CorrectorGoAll.Enabled = True
        QualifierGo.Enabled = True
        CorrectorGoBadChar.Enabled = True

        If (nResult = 0) Then
            strMess = "Conversion was successful."
            T_QualifierStatus.Text = strMess
            T_QualifierStatus.BackColor = Color.LightGreen
            MessageBox.Show("Completed successfully.", "Convert To UCD")
            If (nSummaryCount > 0) Then
                MessageBox.Show(strSummary, "Convert To UCD Report")
            End If
        ElseIf ((nResult = 138) Or (nResult = 150) Or (nResult = 151) Or nResult = 152) Then
            strMess = "Conversion was successful with some issues."
            If (nResult = 151) Then
                strMess = "Conversion was successful but destination file may not conform."
            ElseIf (nResult = 138) Then
                strMess = "Conversion was successful but destination file may not balance."
            ElseIf (nResult = 152) Then
                strMess = "Conversion was successful but destination file may not balance."
            ElseIf (nResult = 150) Then
                strMess = "Conversion was successful but destination file may not print."
            End If
            T_QualifierStatus.Text = strMess
            T_QualifierStatus.BackColor = Color.LightYellow
            ' GetMessage fills strMess by reference with the library's text for the code. For 151
            ' that text is then replaced with the Annex F wording before the message box is shown.
            x9qobj.GetMessage(nResult, strMess)
            If (nResult = 151) Then
                strMess = "May not conform to Annex F and/or X9.100-181."
            End If
            strLastDigitMess = "Completed successfully. " & strMess
            MessageBox.Show(strLastDigitMess, "Convert To UCD")
            If (nSummaryCount > 0) Then
                MessageBox.Show(strSummary, "Convert to UCD Report")
            End If
        Else
            ' On failure the library's message is shown twice: in the status box, left black on
            ' white, and in a warning box.
            x9qobj.GetMessage(nResult, strMess)
            T_QualifierStatus.Text = strMess
            T_QualifierStatus.BackColor = Color.White
            T_QualifierStatus.ForeColor = Color.Black
            strLastDigitMess = "The Convert to UCD operation experienced the following AX9Lib problem: " & strMess
            MessageBox.Show(strLastDigitMess, "Convert To UCD Failed", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            If (strSummary.Length > 0) Then
                MessageBox.Show(strSummary, "Convert To UCD Failed")
            End If
        End If

        ' The conversion flag becomes 1 after any outcome, failure included, and the other results
        ' are cleared, so the form treats conversion as the last operation run.
        g_nActiveConversionResult = 1
        g_nActiveCorrectorResult = CORRECT_NONE
        g_nLastNonConformingCount = 0
        g_nActiveQualifierResult = 0
        g_nActiveCorrectTIFFResult = 0
        g_nActiveAnalysisResult = 0

        ' A license flag of 0 already returned near the top, so the Else branch is reached only
        ' when the flag is negative.
        If (g_nActiveLicenseFlag > 0) Then
            CopyResultsFiles()
        Else
            g_nActiveConversionResult = 0
        End If

        ' Target folder for the .sum file: the results directory if one is set. Otherwise it is
        ' the working directory, or the Images folder beside T_Filename, and g_ax9resultsDir is
        ' then set to Results beside T_Filename. For check.x937 the file name becomes
        ' check.x937.sum.
        If (nSummaryCount > 0) Then
            Dim strDirectory As String
            Dim strFilename As String
            If (VBG.g_ax9resultsDir.Length() = 0) Then
                If (VBG.g_ax9workingDir.Length() = 0) Then
                    strDirectory = System.IO.Path.GetDirectoryName(T_Filename.Text) & "\Images"
                Else
                    strDirectory = VBG.g_ax9workingDir
                End If
                VBG.g_ax9resultsDir = System.IO.Path.GetDirectoryName(T_Filename.Text) & "\Results"
            Else
                strDirectory = VBG.g_ax9resultsDir
            End If
            strFilename = strDirectory & "\" & System.IO.Path.GetFileName(T_Filename.Text) & ".sum"
            Try

                ' The legacy VB file I/O uses the fixed file number 1 in Binary mode. FileClose
                ' releases that number for later use.
                FileOpen(1, strFilename, OpenMode.Binary)
                FilePut(1, strSummary)
                FileClose(1)
            Catch
                MessageBox.Show("There was a problem creating the summary file.", "Convert To UCD")
            End Try
        End If
        ' Every early return after the reset near the top happens before ACT_CONVERT is set, so
        ' each exit past that point leaves the marker at ACT_NONE.
        g_nActiveOperation = ACT_NONE
    End Sub

    ''' <summary>
    ''' The dialog is prefilled from the current text. GetDirectoryName throws on malformed text,
    ''' and the Try then keeps the dialog's earlier folder and name. Both filter entries match every
    ''' file.
    ''' </summary>
    Private Sub SourceConvertToUCD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B_SourceConvertToUCD.Click
        Dim strTemp As String

        strTemp = ""
        g_ofdSelectSourceDialog.Title = "Select Source File"
        g_ofdSelectSourceDialog.Filter = "937 Files|*.*|All Files|*.*"
        Try
            strTemp = System.IO.Path.GetDirectoryName(T_SourceConvertToUCD.Text)
            g_ofdSelectSourceDialog.InitialDirectory = strTemp
            strTemp = System.IO.Path.GetFileName(T_SourceConvertToUCD.Text)
            g_ofdSelectSourceDialog.FileName = strTemp
        Catch
            strTemp = ""
        End Try

        If g_ofdSelectSourceDialog.ShowDialog() = DialogResult.OK Then
            T_SourceConvertToUCD.Text = g_ofdSelectSourceDialog.FileName
        End If

        ' This runs whether the dialog was accepted or cancelled, so browsing for a source always
        ' clears earlier results and the status box.
        g_nActiveQualifierResult = 0
        g_nActiveCorrectorResult = CORRECT_NONE
        g_nActiveCorrectTIFFResult = 0
        g_nActiveConversionResult = 0
        g_nActiveAnalysisResult = 0

        T_QualifierStatus.Text = ""
        T_QualifierStatus.BackColor = Color.White
        T_QualifierStatus.ForeColor = Color.Black
    End Sub

    ''' <summary>
    ''' Only an accepted save dialog updates the destination text. Unlike the source browse, no
    ''' result flags or status are reset here.
    ''' </summary>
    Private Sub DestinationConvertToUCD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B_DestinationConvertToUCD.Click
        Dim strDir As String
        strDir = ""

        g_sfdSelectCorrectorDialog.Title = "Select UCD Destination File"
        ' All three filter entries use *.*, so the selected type does not restrict which files are
        ' listed.
        g_sfdSelectCorrectorDialog.Filter = "937 Files|*.*|CSV Files|*.*|All Files|*.*"
        g_sfdSelectCorrectorDialog.CreatePrompt = True
        g_sfdSelectCorrectorDialog.OverwritePrompt = True
        Try
            strDir = System.IO.Path.GetDirectoryName(T_DestinationConvertToUCD.Text)
            g_sfdSelectCorrectorDialog.InitialDirectory = strDir
            strDir = System.IO.Path.GetFileName(T_DestinationConvertToUCD.Text)
            g_sfdSelectCorrectorDialog.FileName = strDir
        Catch
            strDir = ""
        End Try

        If g_sfdSelectCorrectorDialog.ShowDialog() = DialogResult.OK Then
            T_DestinationConvertToUCD.Text = g_sfdSelectCorrectorDialog.FileName
        End If

    End Sub

#End Region

#Region " X9 Qualifier Setup Menu Code"


    ''' <summary>
    ''' Creates a ViewFileSetupDialog and hands the shared VBG settings to its setlayenscale method;
    ''' nothing is read back here.
    ''' </summary>
    Private Sub MenuSetupViewerApplications_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSetupViewerApplications.Click
        Dim strMess As String
        strMess = ""
        Dim x9ViewFileSetupDialog As ViewFileSetupDialog

        x9ViewFileSetupDialog = New ViewFileSetupDialog
        x9ViewFileSetupDialog.setlayenscale(VBG)

    End Sub

    Private Sub MenuSetupFolderFileDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSetupFolderFileDefault.Click
        Dim x9DefaultSettingsDialog As DefaultSettingsDialog
        Dim strFolder As String
        strFolder = ""

        x9DefaultSettingsDialog = New DefaultSettingsDialog()
        ' The folder is captured before ViewDialog runs, so a change made through the dialog to
        ' VBG.g_ax9workingDir can be detected by the comparison below.
        strFolder = VBG.g_ax9workingDir
        x9DefaultSettingsDialog.ViewDialog(VBG)
        ' If the folder changed it is very likely this is a new folder and not the same folder
        If (strFolder = VBG.g_ax9workingDir) Then
            'No need to change the suspect and report filename.
            Exit Sub
        End If
        BuildSuspectsFilename()
        BuildReportFilename()
        BuildAnalysisFilename()

    End Sub

    ''' <summary>
    ''' Returns 0 when a usable working directory exists or the X9QTemp fallback is set up. Returns
    ''' 1 when the user cancels the prompt, or when creating the fallback fails while messages are
    ''' enabled. A nonzero nDisableMessages skips the prompt and accepts the fallback without
    ''' asking.
    ''' </summary>
    Private Function CheckWorkingDirectory(ByVal nDisableMessages As Integer) As Integer
        Dim nResult As Integer
        Dim strMess As String

        Dim strWorkingDirectory As String
        Dim strNewTempDir As String

        Dim strApplicationDataDirectory As String

        Dim nWorkingDirectoryLength As Integer
        '+=============================================================+
        '| The filename is still unidentified. Let's try to make one. |
        '+=============================================================+
        strWorkingDirectory = ""
        nResult = 0
        strApplicationDataDirectory = ""
        nWorkingDirectoryLength = 0
        Try
            ' GetFullPath throws on an empty or invalid path. The Catch then sets the length to 0,
            ' which sends control to the fallback folder below.
            strWorkingDirectory = System.IO.Path.GetFullPath(VBG.g_ax9workingDir)
            nWorkingDirectoryLength = strWorkingDirectory.Length()
        Catch
            nWorkingDirectoryLength = 0
        End Try
        If (((VBG.g_ax9workingDir.Length() > 0) And (nWorkingDirectoryLength > 0))) Then
            ' The full path is stored only when its length differs from the configured text. For
            ' example, a relative ".\work" becomes "C:\app\work", while a path that is already
            ' absolute is left as it is.
            If (nWorkingDirectoryLength <> VBG.g_ax9workingDir.Length()) Then
                VBG.g_ax9workingDir = strWorkingDirectory
            End If
            Return 0
        End If

        strApplicationDataDirectory = g_strINIDirectory
        strNewTempDir = My.Computer.FileSystem.CombinePath(strApplicationDataDirectory, "X9QTemp")

        strMess = "It is required that a working directory be specified within the Setup menu - Folder and File Defaults dialog. "
        strMess = strMess & "X9 Qualifier uses the working directory to hold intermediate and result files during operations." & vbCrLf & vbCrLf
        strMess = strMess & "Press OK if you would like X9 Qualifier to use the following working directory: "
        strMess = strMess & strNewTempDir
        ' MessageBox.Show returns a DialogResult whose OK value equals vbOK. Any other answer,
        ' such as Cancel, returns 1 without changing the working directory.
        If (nDisableMessages = 0) Then
            nResult = MessageBox.Show(strMess, "X9 Qualifier - Working Directory", MessageBoxButtons.OKCancel)
            If (nResult <> vbOK) Then
                Return (1)
            End If
        End If

        If (Not System.IO.Directory.Exists(strNewTempDir)) Then
            Try
                System.IO.Directory.CreateDirectory(strNewTempDir)
            Catch
                If (nDisableMessages = 0) Then
                    strMess = String.Format("There was a problem creating the working directory. Reenter a new value using the " & _
                                    "Setup menu and try again.")
                    MessageBox.Show(strMess, "X9 Qualifier", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return (1)
                End If
                Return 0
            End Try
        End If

        ' The fallback is written both to VBG and to FIO.s_WorkingDirectory, so both hold the same
        ' folder.
        VBG.g_ax9workingDir = strNewTempDir
        FIO.s_WorkingDirectory = VBG.g_ax9workingDir

        Return (0)

    End Function

    ''' <summary>
    ''' strTitle is only read, as the caption for every box. If the configured folder resolves, the
    ''' user may wipe it, which deletes it recursively and creates it again empty. Otherwise X9QTemp
    ''' under g_strINIDirectory is created or offered for wiping, and then becomes the working
    ''' directory.
    ''' </summary>
    Private Sub CleanWorkingDirectory(ByRef strTitle As String)
        Dim strFilename As String

        Dim nResult As Integer

        Dim strTempDir As String
        Dim strWorkingDirectory As String
        Dim strNewTempDir As String
        Dim strApplicationDataDirectory As String

        Dim nWorkingDirectoryLength As Integer
        '+=============================================================+
        '| The filename is still unidentified. Let's try to make one. |
        '+=============================================================+
        strFilename = ""
        strWorkingDirectory = ""
        nResult = 0
        strApplicationDataDirectory = ""
        nWorkingDirectoryLength = 0
        Try
            strWorkingDirectory = System.IO.Path.GetFullPath(VBG.g_ax9workingDir)
            nWorkingDirectoryLength = strWorkingDirectory.Length()
        Catch
            nWorkingDirectoryLength = 0
        End Try
        If (nWorkingDirectoryLength > 0) Then
            If (nWorkingDirectoryLength <> VBG.g_ax9workingDir.Length()) Then
                VBG.g_ax9workingDir = strWorkingDirectory
            End If
            strTempDir = VBG.g_ax9workingDir
            strWorkingDirectory = "Do you want to erase the contents of the working directory: " & vbCr & strTempDir & "?"
            nResult = MessageBox.Show(strWorkingDirectory, strTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If (nResult = vbYes) Then
                strTempDir = VBG.g_ax9workingDir
                ' Directory.Delete with True removes the folder itself along with its contents.
                ' That is why it is created again right after, so the configured path still
                ' exists.
                If (System.IO.Directory.Exists(strTempDir)) Then
                    Try
                        System.IO.Directory.Delete(strTempDir, True)
                    Catch
                        strFilename = String.Format("Unable to delete main working directory.")
                        MessageBox.Show(strFilename, strTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return
                    End Try
                End If
                If (Not System.IO.Directory.Exists(strTempDir)) Then
                    Try
                        System.IO.Directory.CreateDirectory(strTempDir)
                    Catch
                        strFilename = String.Format("Unable to recreate the main working directory.")
                        MessageBox.Show(strFilename, strTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End Try
                End If
            End If
            ' Returns here after either Yes or No. The fallback below is reached only when the
            ' configured path could not be resolved, meaning it was empty or invalid.
            Return
        End If

        '+=============================================================+
        '| We couldn't find the folder. Just use the parent            |
        '+=============================================================+
        strApplicationDataDirectory = g_strINIDirectory
        strNewTempDir = My.Computer.FileSystem.CombinePath(strApplicationDataDirectory, "X9QTemp")
        ' A newly created X9QTemp is empty, so the wipe prompt is offered only when the folder
        ' already existed.
        If (Not System.IO.Directory.Exists(strNewTempDir)) Then
            Try
                System.IO.Directory.CreateDirectory(strNewTempDir)
            Catch
                strFilename = String.Format("There was a problem creating the working directory. Reenter a new value using the Setup tab and try again.")
                MessageBox.Show(strFilename, strTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End Try
        Else

            strFilename = "Do you want to erase the contents of the working directory: " & vbCr & strNewTempDir & "?"
            nResult = MessageBox.Show(strFilename, strTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If (nResult = vbYes) Then
                Try
                    System.IO.Directory.Delete(strNewTempDir, True)
                Catch
                    strFilename = String.Format("Unable to delete the existing working directory.")
                    MessageBox.Show(strFilename, strTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return
                End Try
                Try
                    System.IO.Directory.CreateDirectory(strNewTempDir)
                Catch
                    strFilename = String.Format("Unable to recreate the main working directory.")
                    MessageBox.Show(strFilename, strTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return
                End Try
            End If
        End If

        ' Reached after the fallback folder was created or wiped; VBG and FIO are both pointed at
        ' it.
        VBG.g_ax9workingDir = strNewTempDir
        FIO.s_WorkingDirectory = VBG.g_ax9workingDir

    End Sub

    ''' <summary>
    ''' Supplies a fixed caption to CleanWorkingDirectory.
    ''' </summary>
    Private Sub MenuSetupCleanWorkingDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSetupCleanWorkingDir.Click
        Dim strTitle As String
        strTitle = ""

        strTitle = "Clean Working Directory"
        CleanWorkingDirectory(strTitle)

    End Sub

    ''' <summary>
    ''' Tracing needs a configured working directory that already exists on disk. When either check
    ''' fails, the two menu checks are forced to the disabled state, so they never both show as
    ''' checked.
    ''' </summary>
    Private Sub MenuEnableDebugLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuEnableDebugLog.Click
        Dim strTrace As String

        If (VBG.g_ax9workingDir.Length = 0) Then
            MessageBox.Show("There is no working directory specified. Use the Setup->Folder File Defaults menu item.", "Enable Debug Log")
            MenuEnableDebugLog.Checked = False
            MenuDisableDebugLog.Checked = True
            Return
        End If
        If (System.IO.Directory.Exists(VBG.g_ax9workingDir) = False) Then
            MessageBox.Show("The working directory does not exist. Perform an operation and try again.", "Enable Debug Log", MessageBoxButtons.OK, MessageBoxIcon.Stop)
            MenuEnableDebugLog.Checked = False
            MenuDisableDebugLog.Checked = True
            Return
        End If

        ' The log always lives at DebugLog.txt in the working directory. View and Clear build the
        ' same path, so all three stay in step.
        strTrace = My.Computer.FileSystem.CombinePath(VBG.g_ax9workingDir, "DebugLog.txt")
        x9qobj.LogFile = strTrace
        x9qobj.EnableTrace(strTrace, True)
        x9qobj.EnableVerboseLogging = True
        MenuEnableDebugLog.Checked = True
        MenuDisableDebugLog.Checked = False
    End Sub

    ''' <summary>
    ''' Mirrors the enable handler. Even when the checks fail, the menus end in the disabled state;
    ''' on success the library's log file is cleared and tracing and verbose logging are turned off.
    ''' </summary>
    Private Sub MenuDisableDebugLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDisableDebugLog.Click
        Dim strTrace As String

        If (VBG.g_ax9workingDir.Length = 0) Then
            MessageBox.Show("There is no working directory specified. Use the Setup->Folder File Defaults menu item.", "Disable Debug Log")
            MenuEnableDebugLog.Checked = False
            MenuDisableDebugLog.Checked = True
            Return
        End If
        If (System.IO.Directory.Exists(VBG.g_ax9workingDir) = False) Then
            MessageBox.Show("The working directory does not exist. Perform an operation and try again.", "Disable Debug Log", MessageBoxButtons.OK, MessageBoxIcon.Stop)
            MenuEnableDebugLog.Checked = False
            MenuDisableDebugLog.Checked = True
            Return
        End If

        strTrace = My.Computer.FileSystem.CombinePath(VBG.g_ax9workingDir, "DebugLog.txt")
        x9qobj.LogFile = ""
        x9qobj.EnableTrace(strTrace, False)
        x9qobj.EnableVerboseLogging = False
        MenuEnableDebugLog.Checked = False
        MenuDisableDebugLog.Checked = True
    End Sub

    Private Sub MenuViewDebugLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuViewDebugLog.Click
        Dim strLogFile As String
        Dim strExecute As String
        Dim strMess As String
        Dim retval As Integer

        ' Viewing depends on the Enable menu check rather than on asking the library, so the check
        ' marks must stay in step with the trace calls above.
        If (MenuEnableDebugLog.Checked = False) Then
            MessageBox.Show("The Debug Log is not enabled. Enable the log and try again.", "View Debug Log", MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return
        End If
        If VBG.g_ax9workingDir.Length = 0 Then
            MessageBox.Show("There is no working directory specified. Use the Setup->Folder File Defaults menu item.", "View Debug Log")
            Return
        End If
        strLogFile = My.Computer.FileSystem.CombinePath(VBG.g_ax9workingDir, "DebugLog.txt")
        If (System.IO.File.Exists(strLogFile) = False) Then
            MessageBox.Show("The Debug Log does not have any data. Perform an operation and try again.", "View Debug Log", MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return
        End If
        ' Both the viewer path and the log path are wrapped in quotes so spaces survive the
        ' command line, giving "C:\Tools\viewer.exe" "C:\work\DebugLog.txt".
        strExecute = """" & VBG.g_strTextViewer & """ """ & strLogFile & """"
        strMess = "Now calling the text file viewer using the following options" & vbCrLf
        x9qobj.LogMessage(strMess)
        x9qobj.LogMessage(strExecute)
        Try
            ' With Wait set to False, Shell returns as soon as the viewer starts. A missing viewer
            ' program raises an exception, which is reported here.
            retval = Shell(strExecute, vbNormalFocus, False)
        Catch ex As Exception
            MessageBox.Show("The Debug Log viewer application was not available.", "View Debug Log")
        End Try

    End Sub

    ''' <summary>
    ''' Deletes DebugLog.txt from the working directory. A missing file is ignored quietly, and the
    ''' trace settings and menu checks are left unchanged.
    ''' </summary>
    Private Sub MenuClearDebugLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuClearDebugLog.Click
        If VBG.g_ax9workingDir.Length = 0 Then
            MessageBox.Show("There is no working directory specified. Use the Setup->Folder File Defaults menu item.", "View Debug Log")
            Return
        End If

        Dim strLogFile As String
        Dim strMess As String

        strLogFile = My.Computer.FileSystem.CombinePath(VBG.g_ax9workingDir, "DebugLog.txt")
        If (System.IO.File.Exists(strLogFile) = False) Then
            Exit Sub
        End If
        Try
            System.IO.File.Delete(strLogFile)
        Catch
            strMess = String.Format("There was a problem deleting the Debug Log file.")
            MessageBox.Show(strMess, "Clear Debug Log File Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Reads only the first line and splits it on commas into at most 20 parts. It strips double
    ''' quotes from the last part and parses that part as the count. For the line "a","b","37" it
    ''' returns 37. A missing or empty file, or a last field that is not numeric, returns -1.
    ''' </summary>
    Private Function nGetAnalysisFileErrorCount(ByVal strFile As String) As Integer
        '+=============================================================+
        '| This operation will open the specified analysis file and    |
        '| extract the number of errors contained in the results file. |
        '+=============================================================+
        Dim oStreamReader As StreamReader = Nothing
        Dim chArray As Char()
        Dim strArray() As String
        Dim strItem As String
        Dim nCount As Integer
        Dim nFinal As Integer
        ' A one-element array that holds the comma used as the only separator.
        Dim chArray1(0) As Char
        chArray1(0) = ","c
        chArray = chArray1
        nFinal = -1
        Try
            oStreamReader = New StreamReader(strFile)
            strItem = oStreamReader.ReadLine()
            ' With a limit of 20, a line with more than 20 fields keeps its remaining commas in
            ' the last part, so the parse fails and -1 is returned.
            strArray = strItem.Split((chArray), 20)
            nCount = strArray.Length
            ' Integer.Parse accepts leading and trailing whitespace, so a value such as "37 "
            ' still parses.
            nFinal = Integer.Parse(strArray(strArray.Length - 1).Replace("""", ""))
        Catch
            If (oStreamReader IsNot Nothing) Then
                oStreamReader.Close()
            End If
            Return (-1)
        End Try
        ' Errors while closing are ignored, so a count that was read successfully is still
        ' returned.
        Try
            oStreamReader.Close()
        Catch
        End Try
        Return (nFinal)
    End Function

#End Region '' End of X9 Qualifier Setup Menu Code

End Class
