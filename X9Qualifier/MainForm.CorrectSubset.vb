' Handles the Correct Subset button. After license, qualifier-state and path checks, it runs the
' library conversion on the source file and writes the corrected result to the destination named
' on the form. If the last qualifier run left a pick file and non-conforming items, it first
' builds a list of items that correction cannot mend. Outside debug mode such a file is refused.
' In debug mode the user may have those items copied to a _del file and removed from a temporary
' copy, which then becomes the conversion source. All library work goes through the shared x9qobj
' object, so its WorkingDirectory, DestinationFile and PickFile are set again before each call
' that reads them. Global result flags link the handler to the rest of the form: it needs an
' earlier qualifier run and clears that result afterwards, so Test File must be pressed again
' before the next correction.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices.Marshal

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form


    Private Sub CorrectorGo_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CorrectorGo.Click
        Dim nRetcode As Integer
        Dim strResult As String
        Dim strResultExt As String
        Dim nType As Integer
        Dim nByteOrder As Integer
        Dim strOpFilename As String
        Dim nCorrectAddendum As Integer
        Dim nCorrectTIFFs As Boolean
        Dim bFixEOD As Boolean
        Dim nFixEOD As Integer
        Dim nLittleEndian As Integer
        Dim strMsg As String
        Dim strConvertDir As String
        Dim strCorrectSource As String
        Dim strCorrectWorkDir As String
        Dim strWorkDir As String
        Dim strSourceCopy As String
        Dim strCopyResult As String
        Dim strNotCorrectableList As String
        Dim strSourceName As String
        Dim strPickFile As String
        Dim strReviewDir As String
        Dim nNotCorrectable As Integer
        Dim nResponse As Integer

        ' The combo indexes are zero-based and the library codes are one-based, so the first entry
        ' becomes 1. For the TIFF option, only the second entry (index 1) turns TIFF correction
        ' on.
        nType = C_Encoding.SelectedIndex + 1
        nByteOrder = C_ByteOrder.SelectedIndex + 1
        nCorrectTIFFs = C_TIFFByteOrder.SelectedIndex = 1
        nCorrectAddendum = 0

        strOpFilename = ""
        strConvertDir = ""
        strResult = ""
        strResultExt = ""
        strReviewDir = ""
        strCorrectSource = ""
        strWorkDir = ""
        strSourceCopy = ""
        strCopyResult = ""
        strNotCorrectableList = ""
        strSourceName = ""
        strPickFile = ""
        nNotCorrectable = 0
        nResponse = 0

        ' A positive return means another operation is running, so the handler leaves before it
        ' changes any state.
        If (CheckForActivity("X9.37 Correct Subset") > 0) Then
            Exit Sub
        End If

        g_nActiveOperation = ACT_NONE
        ' Resets the shared progress status so that a stop left over from an earlier run does not
        ' end this one at once.
        x9qobj.ProgressStatus = MelsaRia.X9Lib.X9ProgressStatus.Go

        ' The And operator evaluates both sides. If either name is empty, the whole run is skipped
        ' and the Else branch reports which one is missing.
        If (T_Filename.Text.Length > 0 And T_CorrectorDest.Text.Length > 0) Then
            If (g_nActiveLicenseFlag = 0) Then
                DemoOnlyMessage("X9.37 Correct Subset")
                Exit Sub
            End If

            ' The license level is compared by rank. Below 2, no correction is allowed. Below 8,
            ' correction runs only if both image options are off. For example, level 4 with
            ' Convert Images checked stops at the next test, but with both options unchecked it
            ' continues.
            If (g_nAMPLibLicenseFlag < 2) Then
                strMsg = String.Format("This computer is not licensed for X9.37 correction. Please contact Contoso sales for additional licenses.")
                MessageBox.Show(strMsg, "X9.37 Correct Subset", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            If (g_nAMPLibLicenseFlag < 8 And B_ConvertImages.Checked = True) Then
                strMsg = String.Format("This computer is not licensed for the AMPLib Image Convert function. Please contact Contoso sales for additional licenses or turn off Image Convert in the Correct Options tab.")
                MessageBox.Show(strMsg, "X9.37 Correct Subset", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            If (g_nAMPLibLicenseFlag < 8 And B_RepairImages.Checked = True) Then
                strMsg = String.Format("This computer is not licensed for the AMPLib Image Repair function. Please contact Contoso sales for additional licenses or turn off Image Repair in the Correct Options tab.")
                MessageBox.Show(strMsg, "X9.37 Correct Subset", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            ' Correction relies on results left by the qualifier, so a zero result means Test File
            ' has not been run since the last reset.
            If (g_nActiveQualifierResult = 0) Then
                MessageBox.Show("Please press Test File to run the qualifier and then try " & _
                  "Correct Subset again.", "X9.37 Correct Subset")
                Exit Sub
            End If

            If (B_OpBadChars.Checked = True) Then
                MessageBox.Show("Please uncheck the Bad Character Test Option, press Test File to run the qualifier and then try " & _
                "Correct Subset again.", "X9.37 Correct Subset")
                Exit Sub
            End If

            strResult = Path.GetExtension(T_Filename.Text)

            ' .tif and .tiff are rejected here, in any case.
            If (strResult.ToUpper = ".TIF") Or (strResult.ToUpper = ".TIFF") Then
                MessageBox.Show("Correct Subset cannot be run on TIFF source files.", "X9.37 Correct Subset")
                Exit Sub
            End If

            ' A configured working directory that is missing is created here. If it cannot be
            ' created, the run stops before any file is touched.
            If (VBG.g_ax9workingDir.Length > 0) Then
                strCorrectWorkDir = VBG.g_ax9workingDir
                If Not Directory.Exists(strCorrectWorkDir) Then
                    Try
                        Directory.CreateDirectory(strCorrectWorkDir)
                    Catch
                        strMsg = String.Format("The working directory specified does not exist. Enter a new value in the Files Setup tab and try again.")
                        MessageBox.Show(strMsg, "X9.37 Correct Subset", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End Try
                End If
            End If
            ' With no configured working directory, it falls back to an Images folder beside the
            ' source file. Later steps read this global again.
            If (VBG.g_ax9workingDir.Length = 0) Then
                VBG.g_ax9workingDir = Path.GetDirectoryName(T_Filename.Text) & "\Images"
            End If

            Dim strResultsDir As String
            If (VBG.g_ax9resultsDir.Length > 0) Then
                strResultsDir = VBG.g_ax9resultsDir
                If Not Directory.Exists(strResultsDir) Then
                    Try
                        Directory.CreateDirectory(strResultsDir)
                    Catch
                        strMsg = String.Format("The results directory specified does not exist. Reenter a new value in the Files Setup tab and try again.")
                        MessageBox.Show(strMsg, "X9.37 Correct Subset", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End Try
                End If
            End If

            ' The destination is deleted before the run starts. A locked file stops the operation
            ' here rather than partway through the conversion.
            If (File.Exists(T_CorrectorDest.Text)) Then
                Try
                    File.Delete(T_CorrectorDest.Text)
                Catch
                    strMsg = String.Format("Unable to delete destination filename: ") & T_CorrectorDest.Text & _
                      ". The file may be in use by another program."
                    MessageBox.Show(strMsg, "X9.37 Correct Subset", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End Try
            End If

            ' Same fallback as for the working directory: a Results folder beside the source file.
            If (VBG.g_ax9resultsDir.Length = 0) Then
                VBG.g_ax9resultsDir = Path.GetDirectoryName(T_Filename.Text) & "\Results"
            End If

            If (VBG.g_ax9workingDir.Length = 0) Then
                strCorrectWorkDir = Path.GetDirectoryName(T_Filename.Text) & "\Images"
                x9qobj.WorkingDirectory = ""
            Else
                strCorrectWorkDir = VBG.g_ax9workingDir
                x9qobj.WorkingDirectory = strCorrectWorkDir
            End If
            ' From here the buttons are disabled and the operation is marked active. Every exit
            ' path below must turn the four buttons back on and reset g_nActiveOperation.
            strResult = "Converting X9.37 File ..."
            T_QualifierStatus.Text = strResult
            T_QualifierStatus.BackColor = Color.White
            T_QualifierStatus.ForeColor = Color.Black

            strCorrectSource = T_Filename.Text
            CorrectorGo.Enabled = False
            QualifierGo.Enabled = False
            CorrectorGoAll.Enabled = False
            CorrectorGoBadChar.Enabled = False
            g_nActiveOperation = ACT_CORRECT
            Dim hInstance As IntPtr
            ' A not-correctable list is built only when the last qualifier run recorded a pick
            ' file and a nonzero non-conforming count. Otherwise nNotCorrectable stays 0 and the
            ' source file is converted as it is.
            If (VBG.g_PickFile <> "") And (g_nLastNonConformingCount <> 0) Then

                If (VBG.g_ax9resultsDir.Length = 0) Then
                    If (VBG.g_ax9workingDir.Length = 0) Then
                        strReviewDir = Path.GetDirectoryName(T_Filename.Text) & "\Images"
                    Else
                        strReviewDir = VBG.g_ax9workingDir
                    End If
                    VBG.g_ax9resultsDir = Path.GetDirectoryName(T_Filename.Text) & "\Results"
                Else
                    strReviewDir = VBG.g_ax9resultsDir
                End If
                strSourceName = Path.GetFileName(T_Filename.Text)
                strPickFile = VBG.g_PickFile

                x9qobj.WorkingDirectory = strCorrectWorkDir
                x9qobj.DestinationFile = ""
                ' The list path is the working directory plus the source file name with _nc.lst
                ' appended. For example, day1.937 gives day1.937_nc.lst. PickFile is pointed at it
                ' before the call, which reads the qualifier's own pick file.
                strNotCorrectableList = strCorrectWorkDir & "\" & strSourceName & "_nc.lst"
                x9qobj.PickFile = strNotCorrectableList
                nResponse = x9qobj.CreateNotCorrectableList(strPickFile)
                ' Without the list the run cannot tell which items correction can't mend, so it
                ' stops with the library's message and turns the buttons back on.
                If (nResponse <> 0) Then
                    x9qobj.GetMessage(nResponse, strResult)
                    T_QualifierStatus.Text = strResult
                    MessageBox.Show("The Correct Subset operation experienced the following AX9Lib problem: " & strResult, "X9.37 Correct Subset Failed", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    g_nActiveOperation = ACT_NONE
                    CorrectorGo.Enabled = True
                    QualifierGo.Enabled = True
                    CorrectorGoAll.Enabled = True
                    CorrectorGoBadChar.Enabled = True
                    Exit Sub
                End If
                Dim ncFileInfo As FileInfo
                ncFileInfo = My.Computer.FileSystem.GetFileInfo(strNotCorrectableList)
                ' A list of 3 bytes or fewer counts as empty. Anything longer marks the file as
                ' holding non-correctable items.
                If (ncFileInfo.Length > 3) Then
                    nNotCorrectable = 1
                End If
            End If

            ' In debug mode the user chooses. Cancel (result 2) ends the run with the same cleanup
            ' as the non-debug path, and OK goes on to the deletion step below. Outside debug
            ' mode, any non-correctable item always ends the run.
            If (nNotCorrectable > 0) Then
                If (VBG.g_DebugMode > 0) Then
                    nResponse = MsgBox("The input X9.37 file has non-correctable items. Would you like " & _
                      "to delete these items from " & _
                      "the output file?", MsgBoxStyle.OkCancel, "X9.37 Correct Subset")
                    If (nResponse = 2) Then
                        Cursor = Cursors.Default
                        g_nActiveCorrectorResult = CORRECT_NONE
                        T_QualifierStatus.Text = "Correct Subset operation canceled"
                        T_QualifierStatus.BackColor = Color.White
                        T_QualifierStatus.ForeColor = Color.Black
                        g_nActiveOperation = ACT_NONE
                        CorrectorGo.Enabled = True
                        QualifierGo.Enabled = True
                        CorrectorGoAll.Enabled = True
                        CorrectorGoBadChar.Enabled = True

                        Exit Sub

                    End If
                Else
                    nResponse = MsgBox("The input X9.37 file has non-correctable items. Correction not allowed.", MsgBoxStyle.OkOnly, "X9.37 Correct Subset")
                    Cursor = Cursors.Default
                    g_nActiveCorrectorResult = CORRECT_NONE
                    T_QualifierStatus.Text = "Correct Subset operation canceled"
                    T_QualifierStatus.BackColor = Color.White
                    T_QualifierStatus.ForeColor = Color.Black
                    g_nActiveOperation = ACT_NONE
                    CorrectorGo.Enabled = True
                    QualifierGo.Enabled = True
                    CorrectorGoAll.Enabled = True
                    CorrectorGoBadChar.Enabled = True

                    Exit Sub

                End If
            End If
            ' Reached only in debug mode after OK. The listed items are first saved to a separate
            ' file, then stripped from a copy of the source, so the original source file is never
            ' changed.
            If (nNotCorrectable > 0) Then

                Cursor = Cursors.WaitCursor
                strWorkDir = strCorrectWorkDir & "\WorkDir"
                Try
                    ' Errors are ignored. An existing WorkDir is simply reused.
                    My.Computer.FileSystem.CreateDirectory(strWorkDir)
                Catch ex As Exception
                End Try
                g_nCorrectorDeletedItemResult = 0
                ' The deleted-items file sits beside the destination with _del added before the
                ' extension. For example, out.x9 becomes out_del.x9.
                g_strCorrectorDeletedItemFilename = Path.GetDirectoryName(T_CorrectorDest.Text) & "\" & Path.GetFileNameWithoutExtension(T_CorrectorDest.Text) & "_del" & Path.GetExtension(T_CorrectorDest.Text)
                x9qobj.WorkingDirectory = strWorkDir
                x9qobj.DestinationFile = ""

                ' ListCopy writes the listed items to <source name>_COPY.937 inside WorkDir. Only
                ' on success is that copied out and the result flag set to 1. On failure the
                ' filename is cleared and the flag stays 0.
                nRetcode = x9qobj.ListCopy(T_Filename.Text, strNotCorrectableList)
                If (nRetcode = 0) Then
                    strResult = strWorkDir & "\" & strSourceName & "_COPY.937"
                    Try
                        ' CopyFile without the overwrite flag throws when the target exists, so an
                        ' old file is deleted first and a missing one is ignored. The same pairing
                        ' is used for the source copy and the correction source below.
                        My.Computer.FileSystem.DeleteFile(g_strCorrectorDeletedItemFilename)
                    Catch ex As Exception
                    End Try
                    My.Computer.FileSystem.CopyFile(strResult, g_strCorrectorDeletedItemFilename)
                    g_nCorrectorDeletedItemResult = 1
                Else
                    g_strCorrectorDeletedItemFilename = ""
                End If

                strSourceName = Path.GetFileName(T_Filename.Text)
                strSourceCopy = strWorkDir & "\" & strSourceName
                Try
                    My.Computer.FileSystem.DeleteFile(strSourceCopy)
                Catch ex As Exception
                End Try
                My.Computer.FileSystem.CopyFile(T_Filename.Text, strSourceCopy)
                x9qobj.WorkingDirectory = strCorrectWorkDir
                ' ListDelete runs on the WorkDir copy with the working directory as x9qobj's
                ' output folder. Its result is read from there as <source name>_COPY.937 and
                ' copied back into WorkDir, where it becomes the file that is converted.
                x9qobj.ListDelete(strSourceCopy, strNotCorrectableList)
                strCopyResult = strCorrectWorkDir & "\" & strSourceName & "_COPY.937"
                strCorrectSource = strWorkDir & "\" & strSourceName & "_COPY.937"
                Try
                    My.Computer.FileSystem.DeleteFile(strCorrectSource)
                Catch ex As Exception
                End Try
                My.Computer.FileSystem.CopyFile(strCopyResult, strCorrectSource)
                Cursor = Cursors.Default
            End If
            ' Clearing the count means a later Correct Subset will not build a new list until the
            ' qualifier has run again.
            g_nLastNonConformingCount = 0
            nFixEOD = 0
            ' Image repair is forced off for this run, and bFixEOD takes back whatever value the
            ' object now reports.
            x9qobj.RepairImages = False
            bFixEOD = x9qobj.RepairImages
            nLittleEndian = 1
            If (VBG.g_ax9workingDir.Length = 0) Then
                strCorrectWorkDir = ""
            Else
                strCorrectWorkDir = VBG.g_ax9workingDir
            End If
            x9qobj.WorkingDirectory = strCorrectWorkDir
            x9qobj.DestinationFile = ""

            ' If the library rejects the destination name, an empty DestinationFile is set instead
            ' of letting the exception end the handler.
            Try
                x9qobj.DestinationFile = T_CorrectorDest.Text
            Catch
                x9qobj.DestinationFile = ""
            End Try

            BuildSuspectsFilename()
            BuildReportFilename()
            ' The file names built just above are handed to x9qobj so the conversion writes its
            ' pick, report and analysis output to the same places the qualifier uses.
            x9qobj.PickFile = VBG.g_PickFile
            x9qobj.ReportFile = VBG.g_ReportFile
            x9qobj.AnalysisFile = VBG.g_AnalysisFile
            nInitObjectRec61and68Settings()
            ' The progress dialog needs the form's window handle and the module handle of this
            ' program's first module, which Marshal.GetHINSTANCE supplies.
            hInstance = GetHINSTANCE(System.Reflection.Assembly.GetExecutingAssembly.GetModules()(0))
            x9qobj.StartProgressDialog(Me.Handle, CInt(hInstance), "Correct Subset Progress")
            Cursor = Cursors.WaitCursor

            ' strCorrectSource is either the source file itself or, after item deletion, the
            ' stripped copy in WorkDir. Afterwards strOpFilename is read as report text and
            ' nCorrectAddendum as a flag for whether a report exists.
            nRetcode = x9qobj.ConvertFrom937Ex(strCorrectSource, nType, nByteOrder, nCorrectTIFFs, nFixEOD, nLittleEndian, strConvertDir, strOpFilename, nCorrectAddendum)
            Cursor = Cursors.Default
            x9qobj.StopProgressDialog()
            CorrectorGo.Enabled = True
            QualifierGo.Enabled = True
            CorrectorGoAll.Enabled = True
            CorrectorGoBadChar.Enabled = True

            If (nRetcode = 0) Then
                strResult = "Conversion was successful."
                T_QualifierStatus.Text = strResult
                T_QualifierStatus.BackColor = Color.LightGreen
                MessageBox.Show("Completed successfully.", "X9.37 Correct Subset")
                If (nCorrectAddendum > 0) Then
                    MessageBox.Show(strOpFilename, "X9.37 Correct Subset Report")
                End If
            Else
                ' Codes 138, 150, 151 and 152 count as success with warnings, shown in yellow. The
                ' status line keeps the specific wording. The message box uses the library's text
                ' for the code, except 151, whose text is replaced. For example, 150 shows "may
                ' not print" on the status line and "Completed successfully. " followed by the
                ' library message in the box.
                If (nRetcode = 138) Or (nRetcode = 150) Or (nRetcode = 151) Or (nRetcode = 152) Then
                    strResult = "Conversion was successful with some issues."
                    If (nRetcode = 151) Then
                        strResult = "Conversion was successful but destination file may not conform."
                    ElseIf (nRetcode = 138) Then
                        strResult = "Conversion was successful but destination file may not balance."
                    ElseIf (nRetcode = 152) Then
                        strResult = "Conversion was successful but destination file may not balance."
                    ElseIf (nRetcode = 150) Then
                        strResult = "Conversion was successful but destination file may not print."
                    End If
                    T_QualifierStatus.Text = strResult
                    T_QualifierStatus.BackColor = Color.LightYellow
                    x9qobj.GetMessage(nRetcode, strResult)
                    If (nRetcode = 151) Then
                        strResult = "May not conform to Annex F and/or X9.100-181."
                    End If
                    strResultExt = "Completed successfully. " & strResult
                    MessageBox.Show(strResultExt, "X9.37 Correct Subset")
                    If (nCorrectAddendum > 0) Then
                        MessageBox.Show(strOpFilename, "X9.37 Correct Subset Report")
                    End If
                Else
                    ' Any other nonzero code is a failure. The library message goes to the status
                    ' line and the message box, and any report text is shown after it.
                    x9qobj.GetMessage(nRetcode, strResult)
                    T_QualifierStatus.Text = strResult
                    T_QualifierStatus.BackColor = Color.White
                    T_QualifierStatus.ForeColor = Color.Black
                    strResultExt = "The Correct Subset operation experienced the following AX9Lib problem: " & strResult
                    MessageBox.Show(strResultExt, "X9.37 Correct Subset Failed", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    If (strOpFilename.Length > 0) Then
                        MessageBox.Show(strOpFilename, "X9.37 Correct Subset Failed")
                    End If
                End If
            End If
            ' The run's own result is recorded and the qualifier result is cleared. Because of
            ' that, the check at the start of this handler requires Test File before the next
            ' correction.
            If (g_nActiveLicenseFlag > 0) Then
                g_nActiveCorrectorResult = CORRECT_SUBSET
                g_nActiveQualifierResult = 0
                g_nActiveCorrectTIFFResult = 0
                g_nActiveConversionResult = 0
                g_nActiveAnalysisResult = 0
                CopyResultsFiles()
            Else
                g_nActiveCorrectorResult = CORRECT_NONE
                g_nActiveQualifierResult = 0
                g_nActiveCorrectTIFFResult = 0
                g_nActiveConversionResult = 0
                g_nActiveAnalysisResult = 0
            End If
            If (nCorrectAddendum > 0) Then
                Dim strSumDir As String
                Dim strResultFile As String
                ' The summary goes to the results folder when one is set, otherwise to the working
                ' folder. The file name is the source file name plus .sum.
                If (VBG.g_ax9resultsDir.Length = 0) Then
                    If (VBG.g_ax9workingDir.Length = 0) Then
                        strSumDir = Path.GetDirectoryName(T_Filename.Text) & "\Images"
                    Else
                        strSumDir = VBG.g_ax9workingDir
                    End If
                    VBG.g_ax9resultsDir = Path.GetDirectoryName(T_Filename.Text) & "\Results"
                Else
                    strSumDir = VBG.g_ax9resultsDir
                End If
                strResultFile = strSumDir & "\" & Path.GetFileName(T_Filename.Text) & ".sum"
                Try
                    ' Fixed file number 1: no other file may hold that number while this runs.
                    ' Binary mode does not truncate, so an older, longer summary is deleted first.
                    If File.Exists(strResultFile) Then File.Delete(strResultFile)
                    FileOpen(1, strResultFile, OpenMode.Binary)
                    FilePut(1, strOpFilename)
                    FileClose(1)
                Catch
                    MessageBox.Show("There was a problem creating the summary file.", "X9.37 Correct Subset")

                End Try
            End If
            ' The temporary correction source is removed, then WorkDir with everything in it. That
            ' includes the ListCopy output and the source copy.
            If (nNotCorrectable > 0) Then
                My.Computer.FileSystem.DeleteFile(strCorrectSource)
                My.Computer.FileSystem.DeleteDirectory(strWorkDir, FileIO.DeleteDirectoryOption.DeleteAllContents)
            End If
        Else
            ' Only the first missing name is reported, even when both are empty.
            If (T_Filename.Text.Length = 0) Then
                MessageBox.Show("The source filename has not been selected", "X9.37 Correct Subset")
            ElseIf (T_CorrectorDest.Text.Length = 0) Then
                MessageBox.Show("The destination filename has not been selected", "X9.37 Correct Subset")
            End If
            g_nActiveCorrectorResult = CORRECT_NONE
            g_nActiveQualifierResult = 0
            g_nActiveCorrectTIFFResult = 0
            g_nActiveConversionResult = 0
            g_nActiveAnalysisResult = 0
            T_QualifierStatus.Text = ""
            T_QualifierStatus.BackColor = Color.White
            T_QualifierStatus.ForeColor = Color.Black
        End If
        ' Runs on every path that reaches the end, including the missing-name branch.
        g_nActiveOperation = ACT_NONE

    End Sub
End Class
