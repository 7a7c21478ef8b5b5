Imports System.Runtime.InteropServices
Imports System.IO
Imports MelsaRia.X9Lib


Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the last analysis log from the working directory in the configured text viewer. It
    ''' needs a full license, the UCD tab selected and a nonzero analysis result.
    ''' </summary>
    Private Sub MenuViewICLFormat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuViewICLFormat.Click
        Dim strcmd As String
        Dim strMsg As String
        Dim strAnalysis As String
        Dim nRet As Integer
        If g_nActiveLicenseFlag = 0 Then
            DemoOnlyMessage("View Analysis")
            Exit Sub
        End If
        If (Me.MainX9QTab.SelectedTab.Name <> "UCDTab") Then
            MessageBox.Show("There is no recent ICL format analysis from the UCD tab to view.", "View Analysis")
        Else
            If g_nActiveAnalysisResult = 0 Then
                MessageBox.Show("There is no recent ICL format analysis to view.", "View Analysis")
            Else
                If g_nActiveAnalysisResult = ACTIVE_ANALYSIS_SOURCE Then
                    strAnalysis = "sourceanalysis.log"
                Else
                    strAnalysis = "destanalysis.log"
                End If
                Dim strpath As String
                strpath = My.Computer.FileSystem.CombinePath(VBG.g_ax9workingDir, strAnalysis)
                ' Both the viewer path and the log path are quoted so paths with spaces stay
                ' single arguments.
                strcmd = """" & VBG.g_strTextViewer & """ """ & strpath & """"
                strMsg = "Now calling the text file viewer using the following options" + vbCrLf
                x9qobj.LogMessage(strMsg)
                x9qobj.LogMessage(strcmd)

                Try
                    ' Shell raises an exception when the viewer cannot be started; that case only
                    ' shows a message.
                    nRet = Shell(strcmd, AppWinStyle.NormalFocus)
                Catch ex As Exception
                    Windows.Forms.MessageBox.Show("The text viewer application was not available.", "View Analysis")
                End Try
            End If

        End If
    End Sub
    ''' <summary>
    ''' Returns 0 when no operation is active. Otherwise it shows a warning naming the running
    ''' operation and returns 1, and callers must exit.
    ''' </summary>
    Private Function CheckForActivity(ByVal strTitle As String) As Integer
        Dim strMsg As String
        strMsg = ""
        If g_nActiveOperation = ACT_NONE Then Return (0)
        If (g_nActiveOperation = ACT_QUALIFY) Then
            strMsg = "There is already a qualify operation in progress. Please cancel or wait for the operation to complete."
        ElseIf (g_nActiveOperation = ACT_CORRECT) Then
            strMsg = "There is already a correction operation in progress. Please cancel or wait for the operation to complete."
        ElseIf (g_nActiveOperation = ACT_CORRECTMICR) Then
            strMsg = "There is already a MICR correction operation in progress. Please cancel or wait for the operation to complete."
        ElseIf (g_nActiveOperation = ACT_CONVERT) Then
            strMsg = "There is already a conversion operation in progress. Please cancel or wait for the operation to complete."
        ElseIf (g_nActiveOperation = ACT_ANALYSIS) Then
            strMsg = "There is already an analysis operation in progress. Please cancel or wait for the operation to complete."
        Else
            strMsg = "There is already an operation in progress. Please cancel or wait for the operation to complete."
        End If
        MessageBox.Show(strMsg, strTitle, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
        Return (1)
    End Function
    ''' <summary>
    ''' Runs bad character correction from T_Filename to T_CorrectorDest. Checks come in this order:
    ''' activity, both names present, licenses, prior qualify, non-TIFF source, folders, old
    ''' destination removed. Only then is the library called.
    ''' </summary>
    Private Sub CorrectorGoBadChar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CorrectorGoBadChar.Click
        Dim nx9CorrectCode As Integer
        Dim strSrcFile As String
        Dim strFileExtension As String
        Dim strMsg As String
        Dim straResultMessage As String
        Dim nx9Encoding As Integer
        Dim nx9ByteOrder As Integer
        Dim straResultsDir As String
        Dim straWorkingDir As String
        Dim strPickFile As String
        Dim bByteOrderIsMotorola As Boolean
        Dim nLenBadCharReport As Integer
        Dim strBadCharReport As String
        ' Combo indexes are zero-based and the library codes start at 1, e.g. index 0 gives code
        ' 1. No selection (-1) gives 0.
        nx9Encoding = C_Encoding.SelectedIndex + 1
        nx9ByteOrder = C_ByteOrder.SelectedIndex + 1
        ' The TIFF byte order is Motorola only when the second entry is selected.
        bByteOrderIsMotorola = (C_TIFFByteOrder.SelectedIndex = 1)
        nLenBadCharReport = 0
        strBadCharReport = ""
        straResultMessage = ""
        strFileExtension = ""
        strSrcFile = ""
        strMsg = ""
        nx9CorrectCode = 0

        ' Cause an early exit on on this command because there's already a qualify in progress
        If CheckForActivity("X9.37 Correct Bad Characters") > 0 Then Exit Sub
        ' Set status values to overall result (i.e. good flag and empty message) 
        ' and clear the operation status
        g_nActiveOperation = ACT_NONE
        ' The status box and library progress are reset before any check, so a rejected request
        ' leaves a blank status.
        x9qobj.ProgressStatus = X9ProgressStatus.Go
        Me.T_QualifierStatus.Text = ""
        Me.T_QualifierStatus.BackColor = System.Drawing.Color.White
        Me.T_QualifierStatus.ForeColor = System.Drawing.Color.Black
        ' Verify the source and destination filenames are specified
        If ((Me.T_Filename.Text.Length > 0) And (Me.T_CorrectorDest.Text.Length > 0)) Then
            ' source and destinations files are listed so process the correct bad characters request
            If g_nActiveLicenseFlag = 0 Then
                DemoOnlyMessage("X9.37 Correct Bad Characters")
                Exit Sub
            End If
            ' License levels: below 2 blocks all correction. Below 8 blocks only runs with Image
            ' Convert or Image Repair checked.
            If (g_nAMPLibLicenseFlag < 2) Then
                strMsg = System.String.Format("This computer is not licensed for X9.37 correction. Please contact GaldaLin sales for additional licenses.")
                MessageBox.Show(strMsg, "X9.37 Correct Bad Characters", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
                Exit Sub

            End If
            If (g_nAMPLibLicenseFlag < 8 And Me.B_ConvertImages.Checked) Then
                strMsg = System.String.Format("This computer is not licensed for the AMPLib Image Convert function. Please contact GaldaLin sales for additional licenses or turn off Image Convert in the Correct Options tab.")
                MessageBox.Show(strMsg, "X9.37 Correct Bad Characters", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
                Exit Sub
            End If
            If (g_nAMPLibLicenseFlag < 8 And Me.B_RepairImages.Checked) Then
                strMsg = System.String.Format("This computer is not licensed for the AMPLib Image Repair function. Please contact GaldaLin sales for additional licenses or turn off Image Repair in the Correct Options tab.")
                MessageBox.Show(strMsg, "X9.37 Correct Bad Characters", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
                Exit Sub
            End If
            ' Insure that the prequalification test was run against the current selected file
            ' We no longer insure that the qualify was successful since its possible the 
            ' error detected in qualify validation can be fixed by the desired correct 
            ' mode operation.
            If (g_nActiveQualifierResult = 0) Then
                ' Correction needs a prior qualifier run on the current file, though not a passing
                ' one.
                MessageBox.Show("Please press Test File to run the qualifier and then try Correct Bad Characters again.", "X9.37 Correct Bad Characters")
                Exit Sub
            End If
            ' Check that the source file isn't an unsupported format (such as TIFF)
            strFileExtension = Path.GetExtension(Me.T_Filename.Text)
            ' TIFF sources are rejected by extension, .tif or .tiff in any case.
            If ((strFileExtension.ToUpper = ".TIF") Or (strFileExtension.ToUpper = ".TIFF")) Then
                Windows.Forms.MessageBox.Show("Correct Bad Characters cannot be run on TIFF source files.", "X9.37 Correct Bad Characters")
                Exit Sub
            End If
            ' Insure that the working directory exists. If not, create it
            If VBG.g_ax9workingDir.Length = 0 Then
                ' With no working directory set, it defaults to an Images folder beside the source
                ' and is kept in VBG for later runs, e.g. C:\data\in.x9 gives C:\data\Images.
                VBG.g_ax9workingDir = Path.GetDirectoryName(Me.T_Filename.Text) + "\Images"
            End If
            If VBG.g_ax9workingDir.Length > 0 Then
                straWorkingDir = VBG.g_ax9workingDir
                If Not Directory.Exists(straWorkingDir) Then
                    Try
                        ' If the working directory cannot be created the method returns before
                        ' anything is deleted, disabled or flagged as active.
                        Directory.CreateDirectory(straWorkingDir)
                    Catch
                        strMsg = System.String.Format("The working directory specified does not exist. Enter a new value in the Files Setup tab and try again.")
                        MessageBox.Show(strMsg, "X9.37 Correct Bad Characters", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
                        Return
                    End Try
                End If
            End If
            ' Since corrector creates destination from scratch, delete it if its there
            If System.IO.File.Exists(Me.T_CorrectorDest.Text) Then
                Try
                    ' The delete happens before the results directory check and the library call,
                    ' so an existing destination is already gone if a later step stops.
                    System.IO.File.Delete(Me.T_CorrectorDest.Text)
                Catch
                    strMsg = System.String.Format("Unable to delete destination filename: ") & Me.T_CorrectorDest.Text & ". The file may be in use by another program."
                    MessageBox.Show(strMsg, "X9.37 Correct Bad Characters", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
                    Exit Sub
                End Try
            End If

            ' Insure that the results directory exists. If not, create it
            If VBG.g_ax9resultsDir.Length = 0 Then
                ' Same rule for results: e.g. C:\data\in.x9 gives C:\data\Results, stored in VBG.
                VBG.g_ax9resultsDir = Path.GetDirectoryName(Me.T_Filename.Text) + "\Results"
            End If
            If VBG.g_ax9resultsDir.Length > 0 Then
                straResultsDir = VBG.g_ax9resultsDir
                If Not Directory.Exists(straResultsDir) Then
                    Try
                        ' A failure here only warns; unlike the working directory case, processing
                        ' continues.
                        Directory.CreateDirectory(straResultsDir)
                    Catch
                        strMsg = System.String.Format("The results directory specified does not exist. Reenter a new value in the Files Setup tab and try again.")
                        MessageBox.Show(strMsg, "X9.37 Correct Bad Characters", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
                    End Try
                End If
            End If
            ' Set the parameters for calling Correct Bad Characters
            ' Set up the mode so caller gets some progress indicator
            ' Set up variables for calling qualify
            If VBG.g_ax9workingDir.Length = 0 Then
                ' The library gets an empty working directory when none is configured, even though
                ' a local default path is computed.
                straWorkingDir = System.IO.Path.GetDirectoryName(Me.T_Filename.Text) + "\Images"
                x9qobj.WorkingDirectory = ""
            Else
                straWorkingDir = VBG.g_ax9workingDir
                x9qobj.WorkingDirectory = straWorkingDir
            End If
            strFileExtension = "Correcting X9.37 File Bad Characters ..."
            Me.T_QualifierStatus.Text = strFileExtension
            Me.T_QualifierStatus.BackColor = System.Drawing.Color.White
            Me.T_QualifierStatus.ForeColor = System.Drawing.Color.Black
            strSrcFile = Me.T_Filename.Text
            ' All four run buttons are disabled for the duration of the library call and
            ' re-enabled right after StopProgressDialog.
            Me.CorrectorGo.Enabled = False
            Me.QualifierGo.Enabled = False
            Me.CorrectorGoAll.Enabled = False
        Me.CorrectorGoBadChar.Enabled = False
            ' Following g_nActiveOperation flag gets set in ComboByteOrder_SelectedIndexChanged when
            ' it is tripped by the display of the status message, so we set here to our current operation
            ' so the conflict check will work as expected (i.e. reject running two qualify concurrently
            g_nActiveOperation = ACT_CORRECT
            If (VBG.g_ax9resultsDir.Length = 0) Then
                If (VBG.g_ax9workingDir.Length = 0) Then
                    straResultsDir = System.IO.Path.GetDirectoryName(Me.T_Filename.Text) + "\Images"
                Else
                    straResultsDir = VBG.g_ax9workingDir
                End If
                VBG.g_ax9resultsDir = Path.GetDirectoryName(Me.T_Filename.Text) + "\Results"
            Else
                straResultsDir = VBG.g_ax9resultsDir
            End If
            ' Set source, destination and pick file parameters
            strSrcFile = Me.T_Filename.Text
            strPickFile = VBG.g_PickFile
            x9qobj.WorkingDirectory = straWorkingDir
            Try
                ' If the library rejects the destination path, an empty destination is set instead
                ' of stopping.
                x9qobj.DestinationFile = Me.T_CorrectorDest.Text
            Catch
                x9qobj.DestinationFile = ""
            End Try
            x9qobj.PickFile = strPickFile
            ' Set up the results and working file paths
            x9qobj.ReportFile = ""
            x9qobj.AnalysisFile = ""

            ' Load Records 61 and 68 control settings
            nInitObjectRec61and68Settings()

            ' Pop up the progress dialog to let the user know that we are in 
            ' fact working on the file qualification
            Dim dwInstance As New IntPtr
            ' Passes the form handle and this module's instance handle so the library's progress
            ' dialog is shown over this window; it stays up until StopProgressDialog below.
            dwInstance = Marshal.GetHINSTANCE(System.Reflection.Assembly.GetExecutingAssembly.GetModules()(0))
            x9qobj.StartProgressDialog(Me.Handle, CType(dwInstance, Integer), "Correct Bad Characters Progress")
            ' Start the progress bar and execute singleton function call to accomplish qualification
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            ' The correction runs synchronously on the UI thread, so the wait cursor stays until
            ' it returns. The result code picks one of the status branches below.
            nx9CorrectCode = x9qobj.BadCharCorrection(strSrcFile)
            Me.Cursor = System.Windows.Forms.Cursors.Default

            ' The progress dialog is closed before the buttons come back, so a new run cannot
            ' start while it is shown.
            x9qobj.StopProgressDialog()
            Me.CorrectorGo.Enabled = True
            Me.CorrectorGoAll.Enabled = True
            Me.QualifierGo.Enabled = True
            Me.CorrectorGoBadChar.Enabled = True
            ' Set the UI status based on the completion status
            'Check for special correct status values for various "successful" conditions
            If nx9CorrectCode = 0 Then
                ' (X9_SUCCESS) Process completed successfully with no corrections and no errors.
                strFileExtension = "There were no bad characters to correct."
                Me.T_QualifierStatus.Text = strFileExtension
                Me.T_QualifierStatus.BackColor = System.Drawing.Color.LightGreen
                MessageBox.Show("Completed successfully.", "X9.37 Correct Bad Characters")
                If (nLenBadCharReport > 0) Then
                    MessageBox.Show(strBadCharReport, "X9.37 Correct Bad Characters Report")
                End If
                ' A clean run marks both results present so the next command does not ask for
                ' requalification.
                g_nActiveQualifierResult = 1
                g_nActiveCorrectorResult = 1
            ElseIf (nx9CorrectCode = 156) Then
                ' (X9_POSSIBLE_BAD_CHARACTERS_CONVERTED) Bad characters found on decoding and will be modified to asterisks. 
                strFileExtension = "All bad characters were converted to asterisks."
                Me.T_QualifierStatus.Text = strFileExtension
                Me.T_QualifierStatus.BackColor = System.Drawing.Color.LightGreen
                MessageBox.Show("Completed successfully.", "X9.37 Correct Bad Characters")
                If (nLenBadCharReport > 0) Then
                    MessageBox.Show(strBadCharReport, "X9.37 Correct Bad Characters Report")
                End If
            ElseIf ((nx9CorrectCode = 138) Or (nx9CorrectCode = 150) Or (nx9CorrectCode = 151) Or (nx9CorrectCode = 152)) Then
                ' Correction may have been successful but field is not the correct length 
                ' (X9_MALFORMED_RECORD), line may not print (X9_MAY_NOT_PRINT)  
                strFileExtension = "Correction was successful with some issues."
                ' Codes 138 and 152 give the same balance warning; 151 also gets a fixed
                ' conformance message below.
                If (nx9CorrectCode = 151) Then
                    strFileExtension = "Conversion was successful but destination file may not conform."
                ElseIf (nx9CorrectCode = 138) Then
                    strFileExtension = "Conversion was successful but destination file may not balance."
                ElseIf (nx9CorrectCode = 152) Then
                    strFileExtension = "Conversion was successful but destination file may not balance."
                ElseIf (nx9CorrectCode = 150) Then
                    strFileExtension = "Conversion was successful but destination file may not print."
                End If
                Me.T_QualifierStatus.Text = strFileExtension
                Me.T_QualifierStatus.BackColor = System.Drawing.Color.LightYellow
                'get the message on the status field
                x9qobj.GetMessage(nx9CorrectCode, straResultMessage)

                If (nx9CorrectCode = 151) Then
                    straResultMessage = "May not conform to Annex F and/or X9.100-181."
                End If
                strMsg = "Completed successfully. " & straResultMessage
                MessageBox.Show(strMsg, "X9.37 Correct All")
                If (nLenBadCharReport > 0) Then
                    MessageBox.Show(strBadCharReport, "X9.37 Correct Bad Characters")
                End If

                'Bad offsets or improper field lengths or numeric field content, etc.
            Else
                ' Any code not handled above is a failure, and the library's text for it goes into
                ' the status box.
                x9qobj.GetMessage(nx9CorrectCode, straResultMessage)
                Me.T_QualifierStatus.Text = straResultMessage
                Me.T_QualifierStatus.BackColor = System.Drawing.Color.White
                Me.T_QualifierStatus.ForeColor = System.Drawing.Color.Black
                strMsg = "The Correct Bad Characters operation experienced the following AX9Lib problem: " & straResultMessage
                MessageBox.Show(strMsg, "X9.37 Correct Bad Characters Failed", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
                If (strBadCharReport.Length > 0) Then
                    MessageBox.Show(strBadCharReport, "X9.37 Correct Bad Characters Failed")
                End If
            End If
            ' After any library result, the qualifier and corrector results are marked present and
            ' the TIFF correction result is cleared.
            g_nActiveQualifierResult = 1
            g_nActiveCorrectorResult = 1
            g_nActiveCorrectTIFFResult = 0
        Else
            ' The selected source file didn't exist, so throw the corrector status message at the user
            If (Me.T_Filename.Text.Length = 0) Then
                MessageBox.Show("The source filename has not been selected", "X9.37 Correct Bad Characters")
            ElseIf (Me.T_CorrectorDest.Text.Length = 0) Then
                MessageBox.Show("The destination filename has not been selected", "X9.37 Correct Bad Characters")
            End If
            ' Clearing the qualifier result means the next correction attempt asks for Test File
            ' to be run first.
            g_nActiveCorrectorResult = CORRECT_NONE
            g_nActiveQualifierResult = 0
            g_nActiveCorrectTIFFResult = 0
            Me.T_QualifierStatus.Text = ""
            Me.T_QualifierStatus.BackColor = System.Drawing.Color.White
            Me.T_QualifierStatus.ForeColor = System.Drawing.Color.Black
        End If
        ' Reset the operation flag in progress to invite new activity
        g_nActiveOperation = ACT_NONE
    End Sub
    ''' <summary>
    ''' On right-click, when help is enabled, opens X9QHelp.chm from the startup folder at the
    ''' Correct Bad Characters keyword. Left clicks do nothing here.
    ''' </summary>
    Private Sub CorrectorGoBadChar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CorrectorGoBadChar.MouseDown
        Dim strTitle As String
        Dim chmHelp As New System.Windows.Forms.HelpProvider
        Dim strPath As String

        strTitle = ""
        If (g_nActiveHelpEnable = 0) Then
            Exit Sub
        End If

        If e.Button = MouseButtons.Right Then
            strPath = Application.StartupPath.ToString
            chmHelp.HelpNamespace = strPath & "\X9QHelp.chm"

            Help.ShowHelp(Me, chmHelp.HelpNamespace, HelpNavigator.KeywordIndex, "Correct Bad Characters")

        End If
    End Sub
    ''' <summary>
    ''' Same right-click help as above, opened at the Correct MICR keyword.
    ''' </summary>
    Private Sub CorrectMICR_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CorrectorMicrGo.MouseDown
        Dim strTitle As String
        Dim chmHelp As New System.Windows.Forms.HelpProvider
        Dim strPath As String

        strTitle = ""
        If (g_nActiveHelpEnable = 0) Then
            Exit Sub
        End If

        If e.Button = MouseButtons.Right Then
            strPath = Application.StartupPath.ToString
            chmHelp.HelpNamespace = strPath & "\X9QHelp.chm"

            Help.ShowHelp(Me, chmHelp.HelpNamespace, HelpNavigator.KeywordIndex, "Correct MICR")

        End If
    End Sub
    ''' <summary>
    ''' Lets the user choose the MICR correction output file. The text box changes only when the
    ''' dialog returns OK.
    ''' </summary>
    Private Sub DestinationCorrectMicrFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DestinationCorrectMicrFile.Click
        Dim strFilePath As String     ' Stores the file path to show the user

        strFilePath = ""
        ' Set up parameters of the dialog box
        g_sfdSelectCorrectorMicrDialog.Title = "Select Destination File"
        ' All three filters use *.*, so the choice of filter does not limit which files are
        ' listed.
        g_sfdSelectCorrectorMicrDialog.Filter = "937 Files|*.*|CSV Files|*.*|All Files|*.*"
        ' The user confirms both creating a new file and replacing an existing one.
        g_sfdSelectCorrectorMicrDialog.CreatePrompt = True
        g_sfdSelectCorrectorMicrDialog.OverwritePrompt = True
        ' Try to obtain the original directory so we can initialize it to that value
        ' We'll ignore error indications in case the text box is empty or the file has been deleted
        Try
            ' GetDirectoryName throws on an empty or malformed path; in that case the dialog keeps
            ' its previous initial directory.
            strFilePath = System.IO.Path.GetDirectoryName(Me.T_CorrectMicrDest.Text)
            g_sfdSelectCorrectorMicrDialog.InitialDirectory = strFilePath
        Catch
            strFilePath = ""
        End Try
        ' Extract the file title
        strFilePath = System.IO.Path.GetFileName(Me.T_CorrectMicrDest.Text)
        g_sfdSelectCorrectorMicrDialog.FileName = strFilePath
        ' Let the user select the destination file and set it to 
        ' the appropriate text box on the dialog box
        If (g_sfdSelectCorrectorMicrDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
            Me.T_CorrectMicrDest.Text = g_sfdSelectCorrectorMicrDialog.FileName
        End If
    End Sub
End Class 'MainForm
