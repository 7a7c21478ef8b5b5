' Runs the "Correct All" step on the selected file and opens the source file in an outside viewer.
' The correct handler checks the form, the license levels and that a qualifier run has happened.
' It then prepares the image and results folders. When the qualifier's pick file shows
' non-conforming items, it can build a filtered copy without the non-correctable items. Finally it
' sets up the library object x9qobj, runs ConvertFrom937Ex under a progress dialog, reports the
' result and writes a summary file. Both handlers share state through the VBG settings and the g_n
' result flags: a correct needs g_nActiveQualifierResult set by an earlier Test File, and clears
' it again afterwards.
Imports System.IO
Imports System.Runtime.InteropServices.Marshal

Imports MelsaRia.X9Lib

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Global Parameters"
#End Region

#Region "Form Controls"

#End Region

#Region "CorrectorGoAll"

    Private Sub CorrectorGoAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CorrectorGoAll.Click
        '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////
        '//
        '//  CorrectorGOAll OPERATION SUMMARY
        '//  ICL will check that the user has input a source and destination filename.
        '//  ICL will create a summary file of the correction process in the results directory.
        '//
        '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////

        Dim nSourceEncoding As Integer
        Dim nSourceOrder As Integer
        Dim strMessage As String
        Dim strErrorMessage As String
        Dim nMethodCvtWithImages As Integer
        Dim nDestEncoding As Integer
        Dim nFileCorrectableResult As Integer
        Dim strSourceFilename As String
        Dim strWorkDirNoCorrect As String
        Dim nVBReturnValue As Integer
        Dim nX9Result As Integer
        Dim strSummary As String
        Dim nResultCount As Integer
        Dim strMethodOriginalFilename As String
        Dim strMethodPickFilename As String
        Dim strMethodSourceFile As String
        Dim strMethodResultsDir As String
        Dim strSummaryDir As String
        Dim strSummaryFileDir As String
        Dim strMethodResultsFilename As String
        Dim strWorkDir As String
        Dim strOriginalFileDir As String
        Dim strDestFilename As String
        Dim nDoRepairImages As Boolean
        Dim bMethodBigEndianCorrection As Boolean
        Dim fi As FileInfo
        Dim strSourceFileNoCorrect As String
        Dim strLookaheadFilename As String

        'Read the source encoding and byte order selected on the form.
        nSourceEncoding = C_Encoding.SelectedIndex + 1
        nSourceOrder = C_ByteOrder.SelectedIndex + 1

        ' The TIFF byte-order flag is True only when the second entry (index 1) is selected; every
        ' other index, including -1, gives False.
        bMethodBigEndianCorrection = (C_TIFFByteOrder.SelectedIndex = 1)

        ' Every string and counter starts empty or zero, so branches that are skipped still leave
        ' defined values. The later checks on strSummary.Length and nResultCount rely on this.
        nResultCount = 0
        strSummary = ""
        strDestFilename = ""
        strMessage = ""
        strWorkDir = ""
        strSummaryDir = ""
        strSourceFilename = ""
        strWorkDirNoCorrect = ""
        strSourceFileNoCorrect = ""
        strLookaheadFilename = ""
        strMethodPickFilename = ""
        strMethodOriginalFilename = ""
        strMethodSourceFile = ""

        nFileCorrectableResult = 0
        nVBReturnValue = 0

        ' A positive result from CheckForActivity ends the handler before any state or control is
        ' changed.
        If (CheckForActivity("X9.37 Correct All") > 0) Then
            Exit Sub
        End If

        ' The operation marker is cleared and the library progress status is set to Go before any
        ' checks, so a run that stopped earlier does not leave a stale status.
        g_nActiveOperation = ACT_NONE
        x9qobj.ProgressStatus = X9ProgressStatus.Go

        ' Both the source and destination boxes must hold text; otherwise the Else branch near the
        ' end names the missing one and clears the result flags.
        If (T_Filename.Text.Length > 0 And T_CorrectorDest.Text.Length > 0) Then
            ' A zero license flag only shows the demo message; nothing has been created or deleted
            ' yet.
            If (g_nActiveLicenseFlag = 0) Then
                Call DemoOnlyMessage("X9.37 Correct All")
                Exit Sub
            End If
            'If the library license does not allow correction then show a message
            'using the message box and exit this sub.
            If (g_nAMPLibLicenseFlag < 2) Then
                strErrorMessage = System.String.Format("This computer is not licensed for X9.37 correction. " + _
                    "Please contact All My Paper sales for additional licenses.")
                System.Windows.Forms.MessageBox.Show(strErrorMessage, "X9.37 Correct All", System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            If (g_nAMPLibLicenseFlag < 8 And B_ConvertImages.Checked = True) Then
                strErrorMessage = System.String.Format("This computer is not licensed for the AMPLib Image Convert function. " + _
                    "Please contact All My Paper sales for additional licenses or turn off Image Convert in the Correct Options tab.")
                System.Windows.Forms.MessageBox.Show(strErrorMessage, "X9.37 Correct All", System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            If (g_nAMPLibLicenseFlag < 8 And B_RepairImages.Checked = True) Then
                strErrorMessage = System.String.Format("This computer is not licensed for the AMPLib Image Repair function. " + _
                    "Please contact All My Paper sales for additional licenses or turn off Image Repair in the Correct Options tab.")
                System.Windows.Forms.MessageBox.Show(strErrorMessage, "X9.37 Correct All", System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            ' A qualifier result of 0 means Test File has not run since the last correction. The
            ' flags are reset to 0 after every run further down, so each Correct All needs a fresh
            ' test.
            If (g_nActiveQualifierResult = 0) Then
                System.Windows.Forms.MessageBox.Show("Please press Test File to run the qualifier and then try Correct All again.", "X9.37 Correct All")
                Exit Sub
            End If
            ' The bad character test option must be off before the run continues.
            If B_OpBadChars.Checked Then
                System.Windows.Forms.MessageBox.Show("Please uncheck the Bad Character Test Option, press Test File to run the qualifier and then try Correct Subset again.", "X9.37 Correct Subset")
                Exit Sub
            End If
            'TIFF source files cannot be corrected here.
            strMessage = Path.GetExtension(T_Filename.Text)
            ' The extensions ".tif" and ".tiff" are rejected here, in any case.
            If (strMessage.ToUpper = ".TIF" Or strMessage.ToUpper = ".TIFF") Then
                System.Windows.Forms.MessageBox.Show("Correct All cannot be run on TIFF source files.", "X9.37 Correct All")
                Exit Sub
            End If
            ' Create the working directory for the images if it does not exist
            If (VBG.g_ax9workingDir.Length = 0) Then
                VBG.g_ax9workingDir = Path.GetDirectoryName(T_Filename.Text) + "\Images"
            End If
            ' Any exception from CreateDirectory, not only a missing path, is reported as an
            ' invalid working folder and ends the run.
            If (VBG.g_ax9workingDir.Length > 0) Then
                strOriginalFileDir = VBG.g_ax9workingDir
                If (Not Directory.Exists(strOriginalFileDir)) Then
                    Try
                        System.IO.Directory.CreateDirectory(strOriginalFileDir)
                    Catch
                        strErrorMessage = System.String.Format("The working directory specified does not exist. " + _
                            "Enter a new value in the Files Setup tab and try again.")
                        System.Windows.Forms.MessageBox.Show(strErrorMessage, "X9.37 Correct All", System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End Try
                End If
            End If
            'remove the corrector destination file if it exists.
            If (System.IO.File.Exists(T_CorrectorDest.Text)) Then
                Try
                    System.IO.File.Delete(T_CorrectorDest.Text)
                Catch
                    strErrorMessage = String.Format("Unable to delete destination filename: ") + _
                    T_CorrectorDest.Text + ". The file may be in use by another program."
                    System.Windows.Forms.MessageBox.Show(strErrorMessage, "X9.37 Correct All", System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End Try
            End If
            ' create the destination for the summaries if it does not exist
            If (VBG.g_ax9resultsDir.Length = 0) Then
                VBG.g_ax9resultsDir = Path.GetDirectoryName(T_Filename.Text) + "\Results"
            End If
            If (VBG.g_ax9resultsDir.Length > 0) Then
                strMethodResultsDir = VBG.g_ax9resultsDir
                If (Not Directory.Exists(strMethodResultsDir)) Then
                    Try
                        System.IO.Directory.CreateDirectory(strMethodResultsDir)
                    Catch
                        strErrorMessage = System.String.Format("The results directory specified does not exist. " + _
                            "Reenter a new value in the Files Setup tab and try again.")
                        System.Windows.Forms.MessageBox.Show(strErrorMessage, "X9.37 Correct All", System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End Try
                End If
            End If
            ' The library's working folder follows the VBG setting. The filtering step below also
            ' builds its pick-list and copy paths from strOriginalFileDir.
            If (VBG.g_ax9workingDir.Length = 0) Then
                strOriginalFileDir = Path.GetDirectoryName(T_Filename.Text) + "\Images"
                x9qobj.WorkingDirectory = ""
            Else
                strOriginalFileDir = VBG.g_ax9workingDir
                x9qobj.WorkingDirectory = strOriginalFileDir
            End If
            'Show the status of the conversion.
            strMessage = "Converting X9.37 File ..."
            T_QualifierStatus.Text = strMessage
            T_QualifierStatus.BackColor = Drawing.Color.White
            T_QualifierStatus.ForeColor = Drawing.Color.Black
            strSourceFilename = T_Filename.Text
            ' The four action buttons are disabled so a second operation cannot start mid-run. The
            ' cancel exit, the ListDelete failure exit and the end of the conversion each turn
            ' them back on.
            CorrectorGo.Enabled = False
            QualifierGo.Enabled = False
            CorrectorGoAll.Enabled = False
            CorrectorGoBadChar.Enabled = False
            g_nActiveOperation = ACT_CORRECT
            ' Filtering is only considered when the qualifier left a pick file and reported a
            ' nonzero count of non-conforming items.
            If (VBG.g_PickFile <> "" And g_nLastNonConformingCount <> 0) Then

                If (VBG.g_ax9resultsDir.Length = 0) Then
                    If (VBG.g_ax9workingDir.Length = 0) Then
                        strSummaryDir = Path.GetDirectoryName(T_Filename.Text) + "\Images"
                    Else
                        strSummaryDir = VBG.g_ax9workingDir
                    End If
                    VBG.g_ax9resultsDir = Path.GetDirectoryName(T_Filename.Text) + "\Results"
                Else
                    strSummaryDir = VBG.g_ax9resultsDir
                End If

                ' The list is named after the source file inside the working folder. For example,
                ' in.937 gives <working>\in.937_nc.lst.
                strMethodOriginalFilename = Path.GetFileName(T_Filename.Text)
                strMethodSourceFile = VBG.g_PickFile
                x9qobj.WorkingDirectory = strOriginalFileDir
                x9qobj.DestinationFile = ""
                strMethodPickFilename = strOriginalFileDir + "\" + strMethodOriginalFilename + "_nc.lst"
                ' PickFile is pointed at the _nc.lst path before CreateNotCorrectableList is given
                ' the qualifier's pick file, and the result is then checked at that same path.
                x9qobj.PickFile = strMethodPickFilename
                'create the not correctable list
                nVBReturnValue = x9qobj.CreateNotCorrectableList(strMethodSourceFile)
                fi = My.Computer.FileSystem.GetFileInfo(strMethodPickFilename)
                ' A list the library failed to make, or one of 3 bytes or fewer, counts as having no
                ' entries, so nothing is removed.
                If (nVBReturnValue = 0) AndAlso (fi.Length > 3) Then
                    nFileCorrectableResult = 1
                End If
            End If
            ' Only in debug mode is the user asked. Outside debug mode nFileCorrectableResult is
            ' reset to 0, so no items are removed. Yes keeps filtering on, No turns it off, and
            ' Cancel restores the cursor, status, flags and buttons and leaves.
            If (nFileCorrectableResult > 0) Then
                If (VBG.g_DebugMode > 0) Then
                    nVBReturnValue = MsgBox("The input X9.37 file may have non-correctable items. Would you like to delete all questionable items from the output file?", MsgBoxStyle.YesNoCancel, "X9.37 Correct All")
                    If (nVBReturnValue = MsgBoxResult.No) Then
                        nFileCorrectableResult = 0
                    ElseIf (nVBReturnValue = MsgBoxResult.Cancel) Then
                        Me.Cursor = Cursors.Default
                        g_nActiveCorrectorResult = CORRECT_NONE
                        T_QualifierStatus.Text = "Correct All operation canceled"
                        T_QualifierStatus.BackColor = Drawing.Color.White
                        T_QualifierStatus.ForeColor = Drawing.Color.Black
                        g_nActiveOperation = ACT_NONE
                        CorrectorGo.Enabled = True
                        CorrectorGoAll.Enabled = True
                        QualifierGo.Enabled = True
                        CorrectorGoBadChar.Enabled = True
                        Exit Sub
                    End If
                Else
                    nFileCorrectableResult = 0
                End If
            End If
            'If the file is not completely cleanable then remove the not conforming
            'lines from the input file prior to running the correct all
            'the library function
            If (nFileCorrectableResult > 0) Then
                ' The filtering pass works in a WorkDir subfolder of the working folder. An
                ' existing folder is fine, and errors from CreateDirectory are ignored.
                Me.Cursor = Cursors.WaitCursor
                strWorkDirNoCorrect = strOriginalFileDir + "\WorkDir"
                Try
                    My.Computer.FileSystem.CreateDirectory(strWorkDirNoCorrect)
                Catch ex As Exception
                End Try
                'This is a new correct all, reset the correct item deleted result.
                g_nCorrectorDeletedItemResult = 0
                ' The deleted-items file sits beside the destination with "_del" before the
                ' extension. For example, out.x9 gives out_del.x9 in the same folder.
                g_strCorrectorDeletedItemFilename = Path.GetDirectoryName(T_CorrectorDest.Text) + "\" + _
                Path.GetFileNameWithoutExtension(T_CorrectorDest.Text) + "_del" + _
                Path.GetExtension(T_CorrectorDest.Text)
                ' With WorkDir as the working folder, a successful ListCopy is followed by reading
                ' <source name>_COPY.937 from WorkDir, and that file is kept as the deleted-items
                ' file.
                x9qobj.WorkingDirectory = strWorkDirNoCorrect
                x9qobj.DestinationFile = ""
                nX9Result = x9qobj.ListCopy(T_Filename.Text, strMethodPickFilename)
                If (nX9Result = 0) Then
                    strMessage = strWorkDirNoCorrect + "\" + strMethodOriginalFilename + "_COPY.937"
                    ' Any old deleted-items file is removed first, with errors ignored, because
                    ' CopyFile without overwrite fails if the target exists.
                    Try
                        My.Computer.FileSystem.DeleteFile(g_strCorrectorDeletedItemFilename)
                    Catch ex As Exception
                    End Try
                    My.Computer.FileSystem.CopyFile(strMessage, g_strCorrectorDeletedItemFilename)
                    ' After a successful copy the deleted-items result is marked, the
                    ' non-conforming count is set, and the qualifier and TIFF results are cleared.
                    g_nCorrectorDeletedItemResult = 1
                    g_nLastNonConformingCount = 1
                    g_nActiveQualifierResult = 0
                    g_nActiveCorrectTIFFResult = 0
                Else
                    ' If ListCopy fails, the deleted-items name is cleared and the corrector
                    ' result is set to none. The run still goes on to the ListDelete step.
                    g_strCorrectorDeletedItemFilename = ""
                    g_nActiveCorrectorResult = CORRECT_NONE
                    g_nActiveQualifierResult = 0
                    g_nActiveCorrectTIFFResult = 0
                End If
                strMethodOriginalFilename = Path.GetFileName(T_Filename.Text)
                ' ListDelete is given a copy of the source inside WorkDir, so the user's original
                ' file is not modified.
                strSourceFileNoCorrect = strWorkDirNoCorrect + "\" + strMethodOriginalFilename
                Try
                    My.Computer.FileSystem.DeleteFile(strSourceFileNoCorrect)
                Catch ex As Exception
                End Try
                My.Computer.FileSystem.CopyFile(T_Filename.Text, strSourceFileNoCorrect)
                x9qobj.WorkingDirectory = strOriginalFileDir
                nX9Result = x9qobj.ListDelete(strSourceFileNoCorrect, strMethodPickFilename)
                ' Without the filtered file there is nothing to correct: the run stops with the
                ' library's message and turns the buttons back on.
                If (nX9Result <> 0) Then
                    x9qobj.GetMessage(nX9Result, strMessage)
                    Me.Cursor = Cursors.Default
                    T_QualifierStatus.Text = strMessage
                    MessageBox.Show("The Correct All operation experienced the following AX9Lib problem: " + strMessage, "X9.37 Correct All Failed", System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    g_nActiveOperation = ACT_NONE
                    CorrectorGo.Enabled = True
                    CorrectorGoAll.Enabled = True
                    QualifierGo.Enabled = True
                    CorrectorGoBadChar.Enabled = True
                    Exit Sub
                End If
                ' The filtered file is copied into WorkDir and becomes the conversion source.
                ' Without filtering, strSourceFilename stays the original T_Filename path.
                strLookaheadFilename = strOriginalFileDir + "\" + strMethodOriginalFilename + "_COPY.937"
                strSourceFilename = strWorkDirNoCorrect + "\" + strMethodOriginalFilename + "_COPY.937"
                Try
                    My.Computer.FileSystem.DeleteFile(strSourceFilename)
                Catch ex As Exception
                End Try
                My.Computer.FileSystem.CopyFile(strLookaheadFilename, strSourceFilename)
                Me.Cursor = Cursors.Default
            End If
            ' The non-conforming count is cleared here whether or not filtering ran.
            g_nLastNonConformingCount = 0
            'Set the encoding, file type and thread (max images)
            Call nInitObjectRec61and68Settings()
            ' The image convert checkbox is held as 1 or 0 and turned into a Boolean when
            ' ConvertFrom937Ex is called.
            If (B_ConvertImages.Checked) Then
                nMethodCvtWithImages = 1
            Else
                nMethodCvtWithImages = 0
            End If
            If (B_RepairImages.Checked) Then
                x9qobj.RepairImages = True
            Else
                x9qobj.RepairImages = False
            End If
            ' Text that is not a number falls back to a repair threshold of 6 and a maximum image
            ' size of 140000.
            Try
                x9qobj.RepairThreshold = Convert.ToInt32(T_RepairThresh.Text)
            Catch ex As FormatException
                x9qobj.RepairThreshold = 6
            End Try
            Try
                x9qobj.MaxImageSize = Convert.ToInt32(T_MaxImageSize.Text)
            Catch ex As FormatException
                x9qobj.MaxImageSize = 140000
            End Try
            nDoRepairImages = x9qobj.RepairImages
            'Call the actual corrector passing the decoded information
            nDestEncoding = 1
            ' For the conversion itself the working folder is the VBG setting as stored, or an
            ' empty string when that setting is empty.
            If (VBG.g_ax9workingDir.Length = 0) Then
                strOriginalFileDir = ""
            Else
                strOriginalFileDir = VBG.g_ax9workingDir
            End If
            x9qobj.WorkingDirectory = strOriginalFileDir
            'set the destination file for the corrector parameter to the correct destination file other wise
            'the repair images and bad characters will not see the correct destination file if the dest
            'file is *. 
            x9qobj.DestinationFile = ""
            Try
                x9qobj.DestinationFile = T_CorrectorDest.Text
            Catch ex As Exception
                x9qobj.DestinationFile = ""
            End Try
            ' The VBG pick, report and analysis names are read only after the two Build calls run,
            ' so these calls must stay first.
            Call BuildSuspectsFilename()
            Call BuildReportFilename()
            x9qobj.PickFile = VBG.g_PickFile
            x9qobj.ReportFile = VBG.g_ReportFile
            x9qobj.AnalysisFile = VBG.g_AnalysisFile
            'This must be done when the X9Lib is locally located at the start up of the apps
            'and before the progress dialog class is called
            Dim hInstance As IntPtr = GetHINSTANCE(System.Reflection.Assembly.GetExecutingAssembly.GetModules()(0))
            x9qobj.StartProgressDialog(Handle, CInt(hInstance), "Correct All Progress")

            Me.Cursor = Cursors.WaitCursor
            ' The conversion reads either the filtered WorkDir copy or the original file.
            ' Destination encoding 1 is passed as True, and strSummary and nResultCount are read
            ' afterwards as the run's report.
            nX9Result = x9qobj.ConvertFrom937Ex(strSourceFilename, CType(nSourceEncoding, X9CharType), CType(nSourceOrder, X9ByteOrder), CType(bMethodBigEndianCorrection, X9ByteOrder), nMethodCvtWithImages <> 0, nDestEncoding <> 0, strDestFilename, strSummary, nResultCount)
            Me.Cursor = Cursors.Default
            x9qobj.StopProgressDialog()

            'Enable the buttons
            CorrectorGo.Enabled = True
            CorrectorGoAll.Enabled = True
            QualifierGo.Enabled = True
            CorrectorGoBadChar.Enabled = True

            ' Results fall into three groups: 0 is shown in green. 138, 150, 151 and 152 are shown
            ' in yellow as a success with issues. Any other code is shown as a failure with the
            ' library's message.
            If (nX9Result = 0) Then
                strMessage = "Conversion was successful."
                T_QualifierStatus.Text = strMessage
                T_QualifierStatus.BackColor = System.Drawing.Color.LightGreen
                MessageBox.Show("Completed successfully.", "X9.37 Correct All")

                If (nResultCount > 0) Then
                    MessageBox.Show(strSummary, "X9.37 Correct All Report")
                End If
            Else
                If (nX9Result = 138 Or nX9Result = 150 Or nX9Result = 151 Or nX9Result = 152) Then
                    'Inform the user if only some warnings or errors were detected.
                    strMessage = "Conversion was successful with some issues."
                    ' The status text depends on the code. For example, 151 shows "may not
                    ' conform", and both 138 and 152 show "may not balance".
                    If nX9Result = 151 Then
                        strMessage = "Conversion was successful but destination file may not conform."
                    ElseIf (nX9Result = 138) Then
                        strMessage = "Conversion was successful but destination file may not balance."
                    ElseIf (nX9Result = 152) Then
                        strMessage = "Conversion was successful but destination file may not balance."
                    ElseIf (nX9Result = 150) Then
                        strMessage = "Conversion was successful but destination file may not print."
                    End If
                    T_QualifierStatus.Text = strMessage
                    T_QualifierStatus.BackColor = System.Drawing.Color.LightYellow
                    ' GetMessage overwrites strMessage only after the status line is set, so the
                    ' status keeps the short text while the message box shows the library text.
                    ' For 151 the library text is replaced with a fixed line.
                    x9qobj.GetMessage(nX9Result, strMessage)
                    If (nX9Result = 151) Then
                        strMessage = "May not conform to Annex F and/or X9.100-181."
                    End If
                    strWorkDir = "Completed successfully. " + strMessage
                    MessageBox.Show(strWorkDir, "X9.37 Correct All")
                    If (nResultCount > 0) Then
                        MessageBox.Show(strSummary, "X9.37 Correct All Report")
                    End If
                Else
                    ' On failure the status shows the library message in neutral colours. The
                    ' summary is shown whenever it has text, while the success paths show it only
                    ' when nResultCount is above zero.
                    x9qobj.GetMessage(nX9Result, strMessage)
                    T_QualifierStatus.Text = strMessage
                    T_QualifierStatus.BackColor = System.Drawing.Color.White
                    T_QualifierStatus.ForeColor = System.Drawing.Color.Black
                    strWorkDir = "The Correct All operation experienced the following AX9Lib problem: " + _
                        strMessage
                    MessageBox.Show(strWorkDir, "X9.37 Correct All Failed", System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    If (strSummary.Length > 0) Then
                        MessageBox.Show(strSummary, "X9.37 Correct All Failed")
                    End If
                End If
            End If
            ' Whatever the conversion result, the qualifier and TIFF results are cleared, so
            ' another correct needs a new Test File. With a license, the corrector result is set
            ' to CORRECT_ALL and CopyResultsFiles runs.
            If (g_nActiveLicenseFlag > 0) Then
                'need to set a flag that allows the Analysis, Reports, Summaries to work.
                g_nActiveCorrectorResult = CORRECT_ALL
                g_nLastNonConformingCount = 1
                g_nActiveQualifierResult = 0
                g_nActiveCorrectTIFFResult = 0
                Call CopyResultsFiles()
            Else
                g_nActiveCorrectorResult = CORRECT_NONE
                g_nActiveQualifierResult = 0
                g_nActiveCorrectTIFFResult = 0
            End If
            ' The summary file is written only when the library reported results. It goes to the
            ' results folder, or to the image folder if no results folder is set, as <source
            ' name>.sum. For example, in.937 gives in.937.sum.
            If (nResultCount > 0) Then
                If (VBG.g_ax9resultsDir.Length = 0) Then
                    If (VBG.g_ax9workingDir.Length = 0) Then
                        strSummaryFileDir = Path.GetDirectoryName(T_Filename.Text) + "\Images"
                    Else
                        strSummaryFileDir = VBG.g_ax9workingDir
                    End If
                    VBG.g_ax9resultsDir = Path.GetDirectoryName(T_Filename.Text) + "\Results"
                Else
                    strSummaryFileDir = VBG.g_ax9resultsDir
                End If
                strMethodResultsFilename = strSummaryFileDir + "\" + _
                    Path.GetFileName(T_Filename.Text) + ".sum"
                Try
                    ' File number 1 is fixed. Any failure to open or write is only reported and
                    ' does not stop the run. Binary mode does not truncate, so an older, longer
                    ' summary is deleted first.
                    If File.Exists(strMethodResultsFilename) Then File.Delete(strMethodResultsFilename)
                    FileOpen(1, strMethodResultsFilename, OpenMode.Binary)
                    FilePut(1, strSummary)
                    FileClose(1)
                Catch
                    MessageBox.Show("There was a problem creating the summary file.", "X9.37 Correct All")
                End Try
            End If
            'Remove the temporary work files.
            If (nFileCorrectableResult > 0) Then
                My.Computer.FileSystem.DeleteFile(strSourceFilename)
                My.Computer.FileSystem.DeleteDirectory(strWorkDirNoCorrect, FileIO.DeleteDirectoryOption.DeleteAllContents)
            End If
        Else
            ' When a box is empty, the missing name is reported and the corrector, qualifier and
            ' TIFF results and the status line are cleared.
            If (T_Filename.Text.Length = 0) Then
                MessageBox.Show("The source filename has not been selected", "X9.37 Correct All")
            ElseIf (T_CorrectorDest.Text.Length = 0) Then
                MessageBox.Show("The destination filename has not been selected", "X9.37 Correct All")
            End If
            g_nActiveCorrectorResult = CORRECT_NONE
            g_nActiveQualifierResult = 0
            g_nActiveCorrectTIFFResult = 0
            T_QualifierStatus.Text = ""
            T_QualifierStatus.BackColor = System.Drawing.Color.White
            T_QualifierStatus.ForeColor = System.Drawing.Color.Black
        End If
        ' Every path that reaches the end clears the operation marker, including the
        ' empty-filename path.
        g_nActiveOperation = ACT_NONE
    End Sub

    ''' <summary>
    ''' The file to view depends on the selected tab. A pending TIFF correction result takes
    ''' priority over that choice.
    ''' </summary>
    Private Sub MenuViewSource_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuViewSource.Click
        '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////
        '//
        '//  VIEW X9.37 SOURCE ICL
        '//  ICL will verify that the user has selected a source filename.  Depending on the extension (TIFF, CSV, NSF,
        '//  X9.36 or X9.37) the method will then call the matching viewer application with the current filename as the
        '//  parameter.  If the viewer could not be started a message box will be displayed telling the user why the view
        '//  was not successful.
        '//
        '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////

        Dim nVBReturnValue As Integer
        Dim strMessage As String
        Dim strSourceFilename As String
        Dim strExtension As String
        Dim strLogMessage As String

        ' The UCD and TIFF tabs have their own source boxes; every other tab uses the main
        ' filename box.
        If (MainX9QTab.SelectedTab.Name = "UCDTab") Then
            strSourceFilename = T_SourceConvertToUCD.Text
        ElseIf (MainX9QTab.SelectedTab.Name = "TIFFTab") Then
            strSourceFilename = T_TIFFCorrectorSource.Text
        Else
            strSourceFilename = T_Filename.Text
        End If
        ' After a TIFF correction, viewing is handed to CorrectTIFFViewSource and this handler
        ' ends.
        If (g_nActiveCorrectTIFFResult > 0) Then 'X9.37 Correct TIFF
            Call CorrectTIFFViewSource()
            Exit Sub
        End If
        If (strSourceFilename.Length > 0) Then 'X9.37 View Source
            strExtension = Path.GetExtension(strSourceFilename)
            ' Extensions are matched as exact strings. Only lower-case ".tif" goes to the image
            ' viewer, and other forms such as ".TIF" or ".tiff" reach the final X9.37 branch.
            If (strExtension = ".tif") Then
                'Show the status of the view source
                strMessage = "rundll32.exe C:\WINDOWS\System32\shimgvw.dll,ImageView_Fullscreen " + strSourceFilename
                strLogMessage = "Now calling the TIFF Viewer using the following options" + vbCrLf
                x9qobj.LogMessage(strLogMessage)
                x9qobj.LogMessage(strMessage)
                Try
                    ' Shell runs without waiting, so the viewer opens on its own. An exception,
                    ' such as the program not being found, falls back to Paint. If that also
                    ' fails, the user gets a message.
                    nVBReturnValue = Shell(strMessage, AppWinStyle.NormalFocus, False)
                Catch t As Exception
                    ' Chr(34) quotes each program path and file name, so paths with spaces stay
                    ' single arguments.
                    strMessage = Chr(34) + "MSPAINT.EXE" + Chr(34) + Chr(32) + _
                        Chr(34) + strSourceFilename + Chr(34)
                    strLogMessage = "Now calling MSPaint using the following options" + vbCrLf
                    x9qobj.LogMessage(strLogMessage)
                    x9qobj.LogMessage(strMessage)
                    Try
                        nVBReturnValue = Shell(strMessage, AppWinStyle.NormalFocus, False)
                    Catch t2 As Exception
                        MessageBox.Show("There was a problem viewing the source TIFF file.", "View TIFF Source")
                    End Try
                End Try
            ElseIf (strExtension = ".nsf" Or strExtension = ".NSF") Then
                'Show the status of the view source
                strMessage = Chr(34) + VBG.g_strTextViewer + Chr(34) + Chr(32) + _
                    Chr(34) + strSourceFilename + Chr(34)
                strLogMessage = "Now calling the NSF Viewer using the following options" + vbCrLf
                x9qobj.LogMessage(strLogMessage)
                x9qobj.LogMessage(strMessage)
                Try
                    nVBReturnValue = Shell(strMessage, AppWinStyle.NormalFocus, False)
                Catch t As Exception
                    MessageBox.Show("There was a problem accessing the source NSF file with the text viewer application.", "View NSF Source")
                End Try
            ElseIf (strExtension = ".CSV" Or strExtension = ".csv") Then
                'Show the status of the view source
                strMessage = Chr(34) + VBG.g_strTextViewer + Chr(34) + Chr(32) + _
                    Chr(34) + strSourceFilename + Chr(34)
                strLogMessage = "Now calling the CSV Viewer using the following options" + vbCrLf
                x9qobj.LogMessage(strLogMessage)
                x9qobj.LogMessage(strMessage)
                Try
                    nVBReturnValue = Shell(strMessage, AppWinStyle.NormalFocus, False)
                Catch t As Exception
                    MessageBox.Show("There was a problem accessing the source CSV file with the text viewer application.", "View CSV Source")
                End Try
            ElseIf (strExtension = ".936") Then
                'Show the status of the view source
                strMessage = Chr(34) + VBG.g_strX9Viewer + Chr(34) + " -v wfb " + Chr(34) + _
                    strSourceFilename + Chr(34)
                strLogMessage = "Now calling the X9 Viewer using the following options" + vbCrLf
                x9qobj.LogMessage(strLogMessage)
                x9qobj.LogMessage(strMessage)
                Try
                    nVBReturnValue = Shell(strMessage, AppWinStyle.NormalFocus, False)
                Catch t As Exception
                    MessageBox.Show("The X9 Viewer application was not available.", "View X9.36 Source")
                End Try
            Else
                ' Every extension not matched above, including ".937", opens in the X9 viewer.
                strMessage = Chr(34) + VBG.g_strX9Viewer + Chr(34) + " -V 937 " + Chr(34) + _
                    strSourceFilename + Chr(34)
                strLogMessage = "Now calling the X9 Viewer using the following options" + vbCrLf
                x9qobj.LogMessage(strLogMessage)
                x9qobj.LogMessage(strMessage)
                Try
                    nVBReturnValue = Shell(strMessage, AppWinStyle.NormalFocus, False)
                Catch t As Exception
                    MessageBox.Show("The X9 Viewer application was not available.", "View X9.37 Source")
                End Try
            End If
        Else
            ' With an empty source box, nothing is launched and only this message is shown.
            MessageBox.Show("A source file has not been selected.", "View X9.37 Source")
        End If
    End Sub
#End Region

End Class
