' Drives the TIFF/JPEG correct-or-repair tab of the main form. Two picker handlers fill the source
' and destination text boxes, and the button handler checks them and runs one file, or each
' matching file of a folder, through x9qobj. Two view helpers then open a single source or result
' image in an external viewer. A source whose base is "*" or whose extension is ".*" means a
' folder run; any other source is a single file. The routines share form-level flags:
' g_nActiveOperation and the button's Enabled state mark a run in progress,
' g_nTIFFCorrectDirEnable can stop a folder run, and both view helpers do nothing while
' g_nActiveCorrectTIFFResult is 0.
Imports MelsaRia.X9Lib
Imports System.IO

Partial Public Class MainForm

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks the source and destination boxes, then processes one file or a whole folder. doRepair
    ''' 0 calls TIFFCorrect and any other value calls TIFFImageCorrect. The checks run in a fixed
    ''' order: activity, empty boxes, license, source path, destination path, then the wildcard and
    ''' overlap rules. Each failing check shows a message and returns before any file is touched.
    ''' Both processing branches end by setting g_nActiveCorrectTIFFResult to 1 and re-enabling the
    ''' button.
    ''' </summary>
    Private Sub TIFFCorrectOrRepairFiles(ByVal doRepair As Integer)

        Dim ShowErrorMessage As String = ""
        Dim strCorrectorSourceRoot As String = ""
        Dim strCorrectorSourcePath As String = ""
        Dim strCorrectorSourceBase As String = ""
        Dim strCorrectorSourceExtension As String = ""
        Dim strCorrectorDestRoot As String = ""
        Dim strCorrectorDestPath As String = ""
        Dim strCorrectorDestBase As String = ""
        Dim strCorrectorDestExtension As String = ""
        Dim strCorrectorDest As String = ""
        Dim nDestLength As Integer = 0
        Dim nReturnValue As Integer = 0
        Dim FileProgressCount As Integer = 0
        Dim extCheck As Integer = 0
        Dim nFailedValue As Integer = 0

        Dim doConvert As String = ""
        ' doConvert is used in dialog titles and as the stem of the status text by appending
        ' "ing", so "Repair" gives "Repairing files ..." and "Correct" gives "Correcting files
        ' ...".
        If doRepair = 0 Then
            doConvert = "Correct"
        Else
            doConvert = "Repair"
        End If

        Dim operationName As String = "TIFF/JPEG " + doConvert + " Files"

        ' Exit, if there is still something going on with an active process!
        If CheckForActivity("TIFF Conversion") > 0 Then
            Exit Sub
        End If

        ' Cleared before the checks, so every early exit below leaves no operation marked active.
        ' ACT_CONVERT is set only after all checks have passed.
        g_nActiveOperation = ACT_NONE
        ' Clear the Qualifier progress bar:
        x9qobj.ProgressStatus = CType(0, X9ProgressStatus)

        ' Of all the early exits, only this one resets the status box and the result flags and
        ' re-enables the button.
        If T_TIFFCorrectorSource.Text.Length = 0 Or T_TIFFCorrectorDest.Text.Length = 0 Then
            If T_TIFFCorrectorSource.Text.Length = 0 Then
                MessageBox.Show("The source filename has not been selected", operationName)
            ElseIf T_TIFFCorrectorDest.Text.Length = 0 Then
                MessageBox.Show("The destination filename has not been selected", operationName)
            End If
            g_nActiveCorrectTIFFResult = 0
            T_QualifierStatus.Text = ""
            T_QualifierStatus.BackColor = Color.White
            T_QualifierStatus.ForeColor = Color.Black
            g_nActiveCorrectorResult = CORRECT_NONE
            g_nActiveQualifierResult = 0
            g_nActiveOperation = ACT_NONE
            TIFFCorrectFiles.Enabled = True
            Exit Sub
        End If

        ' Add new check for registration here
        If g_nActiveLicenseFlag = 0 Then
            DemoOnlyMessage("TIFF/JPEG " + doConvert + " Files")
            Exit Sub
        End If
        ' A zero g_nActiveLicenseFlag shows the demo message. A g_nAMPLibLicenseFlag below 2
        ' refuses the run. Neither case changes any state.
        If g_nAMPLibLicenseFlag < 2 Then
            ShowErrorMessage = String.Format("This computer is not licensed for AMPLib image functions. Please contact MelsaRia sales for license information and try again.")
            MessageBox.Show(ShowErrorMessage, operationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' The source text is split into root, directory, base and extension. For example,
        ' "C:\in\*.*" gives root "C:\", directory "C:\in", base "*" and extension ".*".
        ' "C:\in\scan.tif" gives base "scan" and extension ".tif".
        strCorrectorSourceRoot = System.IO.Path.GetPathRoot(T_TIFFCorrectorSource.Text)
        strCorrectorSourcePath = System.IO.Path.GetDirectoryName(T_TIFFCorrectorSource.Text)
        strCorrectorSourceBase = System.IO.Path.GetFileNameWithoutExtension(T_TIFFCorrectorSource.Text)
        strCorrectorSourceExtension = System.IO.Path.GetExtension(T_TIFFCorrectorSource.Text)
        ' In VB, Nothing compares equal to "", so a null directory name (as for a bare root) also
        ' falls back to the root.
        If strCorrectorSourcePath = "" Then strCorrectorSourcePath = strCorrectorSourceRoot
        If strCorrectorSourcePath = "" Then
            ShowErrorMessage = String.Format("The source directory is not specified. Please reenter and try again.")
            MessageBox.Show(ShowErrorMessage, operationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        nDestLength = strCorrectorSourcePath.Length
        ' The check just above guarantees a non-empty path, so Chars(nDestLength - 1) is in range.
        ' The trailing separator lets later code build file names by plain concatenation, so
        ' "C:\in" becomes "C:\in\".
        If strCorrectorSourcePath.Chars(nDestLength - 1) <> System.IO.Path.DirectorySeparatorChar Then
            strCorrectorSourcePath = strCorrectorSourcePath + System.IO.Path.DirectorySeparatorChar
        End If
        If Directory.Exists(strCorrectorSourcePath) = False Then
            ShowErrorMessage = String.Format("The source directory does not exist. Please reenter the source directory/filename and try again.")
            MessageBox.Show(ShowErrorMessage, operationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        ' The destination is split the same way as the source and goes through the same
        ' empty-directory fallback.
        strCorrectorDestRoot = System.IO.Path.GetPathRoot(T_TIFFCorrectorDest.Text)
        strCorrectorDestPath = System.IO.Path.GetDirectoryName(T_TIFFCorrectorDest.Text)
        strCorrectorDestBase = System.IO.Path.GetFileNameWithoutExtension(T_TIFFCorrectorDest.Text)
        strCorrectorDestExtension = System.IO.Path.GetExtension(T_TIFFCorrectorDest.Text)
        If strCorrectorDestPath = "" Then strCorrectorDestPath = strCorrectorDestRoot
        If strCorrectorDestPath = "" Then
            ShowErrorMessage = String.Format("The destination directory is not specified. Please reenter and try again.")
            MessageBox.Show(ShowErrorMessage, operationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        ' A destination with a base name but no extension is taken as a folder. That name is
        ' joined to the directory part (the closing separator is added below), and the base is
        ' cleared, so the single-file branch falls back to the source file name.
        ' CorrectTIFFViewDestination repeats this rule and must stay in step with it.
        If strCorrectorDestExtension.Length = 0 AndAlso strCorrectorDestBase.Length > 0 Then
            strCorrectorDestPath = System.IO.Path.Combine(strCorrectorDestPath, strCorrectorDestBase)
            strCorrectorDestBase = ""
        End If
        ' For example, "D:\out\batch" ends as "D:\out\batch\" with an empty base. "D:\out\r.tif"
        ' keeps the directory "D:\out\" and the base "r".
        nDestLength = strCorrectorDestPath.Length
        If strCorrectorDestPath.Chars(nDestLength - 1) <> System.IO.Path.DirectorySeparatorChar Then
            strCorrectorDestPath = strCorrectorDestPath + System.IO.Path.DirectorySeparatorChar
        End If
        ' CreateDirectory also creates any missing parent folders. Any exception it throws is
        ' reported as a destination that cannot be created.
        If Directory.Exists(strCorrectorDestPath) = False Then
            Try
                Directory.CreateDirectory(strCorrectorDestPath)
            Catch
                ShowErrorMessage = String.Format("The destination folder specified does not exist and cannot be created. Reenter a new value and try again.")
                MessageBox.Show(ShowErrorMessage, operationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End Try
        End If
        ' A wildcard source cannot write to one named file. Source "C:\in\*.*" with destination
        ' "D:\out\r.tif" is refused, while "D:\out" or "D:\out\*.tif" is accepted.
        If (strCorrectorSourceBase = "*" Or strCorrectorSourceBase = ".*") AndAlso (strCorrectorDestBase.Length > 0 And strCorrectorDestExtension.Length > 0) AndAlso strCorrectorDestBase <> "*" Then
            ShowErrorMessage = String.Format("There is a mismatch between the number of source and destination files. Please correct and try again.")
            MessageBox.Show(ShowErrorMessage, operationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        ' An empty base, as from "C:\in\", means there is neither a file name nor a wildcard to
        ' work from.
        If strCorrectorSourceBase = "" Then
            ShowErrorMessage = String.Format("There is no source filename or wildcard (*). Please correct and try again.")
            MessageBox.Show(ShowErrorMessage, operationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        ' With a wildcard source (base "*" or extension ".*", as the folder branch below takes it)
        ' every output takes its input's file name, so a destination equal to the source folder
        ' would put each result over the file it was read from. The comparison ignores case, as
        ' Windows paths do.
        If strCorrectorSourcePath.ToLower = strCorrectorDestPath.ToLower And (strCorrectorSourceBase.Contains("*") Or strCorrectorSourceExtension = ".*") Then
            ShowErrorMessage = String.Format("The source and destination paths must be different. Please correct and try again.")
            MessageBox.Show(ShowErrorMessage, operationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        ' In the single-file case, source and destination may not name the same file, compared
        ' without regard to case. An empty or "*" destination base takes the source file name.
        If strCorrectorSourcePath.ToLower = strCorrectorDestPath.ToLower And (strCorrectorDestBase = "" Or strCorrectorDestBase = "*" Or (strCorrectorSourceBase.ToLower = strCorrectorDestBase.ToLower And strCorrectorSourceExtension.ToLower = strCorrectorDestExtension.ToLower)) Then
            ShowErrorMessage = String.Format("The source and destination files must be different. Please correct and try again.")
            MessageBox.Show(ShowErrorMessage, operationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' From here on the run counts as active. Disabling the button keeps a second click from
        ' starting an overlapping run. Setting g_nTIFFCorrectDirEnable to 1 lets the folder loop
        ' continue until something sets it back to 0.
        g_nActiveOperation = ACT_CONVERT
        TIFFCorrectFiles.Enabled = False
        g_nTIFFCorrectDirEnable = 1
        ' A base of "*" or an extension of ".*" selects the folder branch. For "C:\in\scan.*" the
        ' base "scan" plays no part, because files are chosen by extension alone.
        If strCorrectorSourceBase <> "*" And strCorrectorSourceExtension <> ".*" Then
            If strCorrectorDestBase = "" Or strCorrectorDestBase = "*" Then
                ' An empty or "*" destination base takes the source file name. Source
                ' "C:\in\a.tif" with destination "D:\out" or "D:\out\*.tif" gives "D:\out\a.tif".
                strCorrectorDest = strCorrectorDestPath + System.IO.Path.GetFileName(T_TIFFCorrectorSource.Text)
            Else
                strCorrectorDest = T_TIFFCorrectorDest.Text
            End If

            ' Make sure the foreground color is black
            T_QualifierStatus.BackColor = Color.White
            T_QualifierStatus.ForeColor = Color.Black
            Try
                ' process the correct/repair TIFF image
                If doRepair = 0 Then
                    ' A return of 0 is treated as success and any other value is reported as an
                    ' error code. A thrown exception becomes -1.
                    nReturnValue = x9qobj.TIFFCorrect(Me.T_TIFFCorrectorSource.Text, strCorrectorDest, 1)
                Else
                    nReturnValue = x9qobj.TIFFImageCorrect(Me.T_TIFFCorrectorSource.Text, strCorrectorDest, 1)
                End If
            Catch
                ' Set possible error condition!
                nReturnValue = -1
            End Try
            ' The status box turns light green on success and misty rose on failure.
            If nReturnValue = 0 Then
                ShowErrorMessage = "Conversion was successful."
                T_QualifierStatus.Text = ShowErrorMessage
                T_QualifierStatus.BackColor = Color.LightGreen
                MessageBox.Show("Completed successfully.", operationName)
            Else
                ShowErrorMessage = "Conversion failed with an error code of: " + nReturnValue.ToString + "."
                MessageBox.Show(ShowErrorMessage, operationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                T_QualifierStatus.Text = ShowErrorMessage
                T_QualifierStatus.BackColor = Color.MistyRose
            End If
        Else
            ' Collect information regarding the source filenames:
            Dim CorrectInformationDir As IO.DirectoryInfo
            Dim CorrectInformationFile As IO.FileInfo
            Dim CorrectInformationFiles() As IO.FileInfo
            Dim e As Exception
            Try
                ' The DirectoryInfo constructor does not check that the folder exists; that was
                ' checked earlier. The Catch covers a path string the constructor rejects.
                CorrectInformationDir = New IO.DirectoryInfo(strCorrectorSourcePath)
            Catch e
                ShowErrorMessage = String.Format("The source directory does not exist. Please reenter the source directory/filename and try again.")
                MessageBox.Show(ShowErrorMessage, operationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                TIFFCorrectFiles.Enabled = True
                Exit Sub
            End Try
            ' The progress window is shown modelessly and uses a marquee, because the number of
            ' matching files is not counted in advance. The loop updates the file name and count
            ' shown in it.
            Dim NewCorrectTIFFProgress As New CorrectProgress
            NewCorrectTIFFProgress.CorrectTIFFProgressBar.Style = ProgressBarStyle.Marquee
            NewCorrectTIFFProgress.CorrectTIFFProgressCount.Text = Format(0)
            NewCorrectTIFFProgress.CorrectTIFFProgressBar.MarqueeAnimationSpeed = 100
            NewCorrectTIFFProgress.CorrectTIFFProgressBar.Value = 1
            NewCorrectTIFFProgress.CorrectTIFFFilename.Text = ""
            NewCorrectTIFFProgress.Show()
            NewCorrectTIFFProgress.CorrectTIFFProgressBar.Visible = True
            T_QualifierStatus.Text = doConvert + "ing files ..."

            ' GetFiles lists only the files directly inside the folder, not those in subfolders.
            CorrectInformationFiles = CorrectInformationDir.GetFiles
            FileProgressCount = 0

            For Each CorrectInformationFile In CorrectInformationFiles
                ' With a ".*" source, every file is taken except the listed extensions. A file
                ' with no extension has Extension "", so it is taken. For example, "scan.jpg" is
                ' processed and "notes.txt" is skipped.
                extCheck = 0
                ShowErrorMessage = CorrectInformationFile.Extension.ToUpper()
                If strCorrectorSourceExtension = ".*" Then
                    extCheck = 1
                    If ShowErrorMessage = ".." Then extCheck = 0
                    If ShowErrorMessage = ".XML" Then extCheck = 0
                    If ShowErrorMessage = ".TXT" Then extCheck = 0
                    If ShowErrorMessage = ".DOC" Then extCheck = 0
                    If ShowErrorMessage = ".XLS" Then extCheck = 0
                    If ShowErrorMessage = ".LST" Then extCheck = 0
                    If ShowErrorMessage = ".INI" Then extCheck = 0
                End If
                ' Otherwise only an exact extension match counts, ignoring case. A "*.tif" source
                ' matches "A.TIF" but not "a.tiff".
                If ShowErrorMessage = strCorrectorSourceExtension.ToUpper Then extCheck = 1
                If extCheck > 0 Then
                    FileProgressCount = FileProgressCount + 1
                    ShowErrorMessage = CorrectInformationFile.FullName
                    NewCorrectTIFFProgress.CorrectTIFFSourceLabel.Text = String.Format(doConvert + "ing File:", FileProgressCount)
                    ShowErrorMessage = CorrectInformationFile.FullName
                    ' Each output keeps its input's file name inside the destination folder, so
                    ' "C:\in\a.tif" is written as "D:\out\a.tif".
                    strCorrectorDest = strCorrectorDestPath + System.IO.Path.GetFileName(ShowErrorMessage)
                    NewCorrectTIFFProgress.CorrectTIFFFilename.Text = CorrectInformationFile.FullName
                    Try
                        ' process the correct/repair TIFF image
                        If doRepair = 0 Then
                            nReturnValue = x9qobj.TIFFCorrect(CorrectInformationFile.FullName, strCorrectorDest, 1)
                        Else
                            nReturnValue = x9qobj.TIFFImageCorrect(CorrectInformationFile.FullName, strCorrectorDest, 1)
                        End If
                    Catch
                        ' Set possible error condition!
                        nReturnValue = -1
                    End Try
                    ' A failed file is kept for the summary after the loop, whatever the later
                    ' files return.
                    If nReturnValue <> 0 Then nFailedValue = nReturnValue

                    NewCorrectTIFFProgress.CorrectTIFFProgressCount.Text = "Image Number: " + Format(FileProgressCount)
                    ' DoEvents lets the form repaint and run pending UI events between files. A
                    ' handler that clears g_nTIFFCorrectDirEnable can then end the loop at the
                    ' check below, which runs for every listed file, matched or not.
                    System.Windows.Forms.Application.DoEvents()

                End If
                ' Check for escape from the calling buttons
                If g_nTIFFCorrectDirEnable = 0 Then
                    ' -2 replaces the last file's return value, so the summary reports termination
                    ' rather than failure. nFailedValue is then ignored, because it is used only
                    ' when nReturnValue is 0.
                    nReturnValue = -2
                    Exit For
                End If
            Next

            ' The marquee is stopped and the progress window disposed before any result message
            ' appears.
            NewCorrectTIFFProgress.CorrectTIFFProgressBar.MarqueeAnimationSpeed = 0
            NewCorrectTIFFProgress.Hide()
            NewCorrectTIFFProgress.Dispose()

            ' Unless the run was stopped, the summary shows the last file that failed. If no file
            ' matched, nReturnValue is still 0 and the message reads "0 Files Completed Successfully".
            If nReturnValue = 0 Then nReturnValue = nFailedValue
            If nReturnValue = 0 Then
                ShowErrorMessage = "Conversion was successful."
                T_QualifierStatus.Text = ShowErrorMessage
                T_QualifierStatus.BackColor = Color.LightGreen
                ' FileProgressCount is the number of matched files that were processed.
                ShowErrorMessage = String.Format("{0} Files Completed Successfully", FileProgressCount)
                MessageBox.Show(ShowErrorMessage, operationName)
            ElseIf nReturnValue = -2 Then
                ShowErrorMessage = "Conversion was terminated."
                T_QualifierStatus.Text = ShowErrorMessage
                T_QualifierStatus.BackColor = Color.LightYellow
                ' FileProgressCount counts every matched file attempted before the stop, whatever
                ' each call returned.
                ShowErrorMessage = String.Format("{0} Files Completed Successfully", FileProgressCount)
                MessageBox.Show(ShowErrorMessage, operationName)
            ElseIf nReturnValue = -1 Then
                ' -1 is reported here when the failure kept for the summary came from a call that
                ' threw.
                ShowErrorMessage = "Conversion failed within call to the COM object."
                MessageBox.Show(ShowErrorMessage, operationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                T_QualifierStatus.Text = ShowErrorMessage
                T_QualifierStatus.BackColor = Color.MistyRose
            Else
                ' Any other nonzero code is shown as the value x9qobj returned.
                ShowErrorMessage = "Conversion failed with an error code of: " + nReturnValue.ToString + "."
                MessageBox.Show(ShowErrorMessage, operationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                T_QualifierStatus.Text = ShowErrorMessage
                T_QualifierStatus.BackColor = Color.MistyRose
            End If

        End If

        ' Setting the result to 1 allows the two view helpers to run. The run flags are reset and
        ' the button re-enabled for the next run.
        g_nActiveCorrectTIFFResult = 1
        g_nActiveCorrectorResult = CORRECT_NONE
        g_nActiveQualifierResult = 0
        g_nActiveOperation = ACT_NONE
        TIFFCorrectFiles.Enabled = True

    End Sub

    ''' <summary>
    ''' The repair checkbox selects TIFFImageCorrect (1); otherwise TIFFCorrect (0) is used.
    ''' </summary>
    Private Sub TIFFCorrectFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TIFFCorrectFiles.Click
        If B_TIFFCorrectRepairImages.Checked = True Then
            TIFFCorrectOrRepairFiles(1)
        Else
            TIFFCorrectOrRepairFiles(0)
        End If
    End Sub

    ''' <summary>
    ''' Single-file mode picks a file. Folder mode stores the chosen folder with the wildcard *.*,
    ''' which the correction takes for every file of the folder.
    ''' </summary>
    Private Sub SourceTIFFCorrectPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SourceTIFFCorrectPath.Click

        Dim TIFFCorrectInputFileString As String = ""
        Dim g_ofdTIFFCorrectSelectSourceObject As New System.Windows.Forms.OpenFileDialog

        ' TIFF correction methods
        If B_TIFFCorrectSingleFile.Checked = True Then

            ' Choose the file to read.
            g_ofdTIFFCorrectSelectSource.Title = "Select Source File"
            g_ofdTIFFCorrectSelectSource.Filter = "TIF Files|*.*|JPG Files|*.*|All Files|*.*"

            ' Retrieve the filename if it exists:
            Try
                ' Any exception from parsing the current text is caught, and the dialog opens with
                ' its defaults.
                TIFFCorrectInputFileString = Path.GetDirectoryName(T_TIFFCorrectorSource.Text)
                g_ofdTIFFCorrectSelectSource.InitialDirectory = TIFFCorrectInputFileString
                TIFFCorrectInputFileString = Path.GetFileName(T_TIFFCorrectorSource.Text)
                g_ofdTIFFCorrectSelectSource.FileName = TIFFCorrectInputFileString
            Catch
                TIFFCorrectInputFileString = ""
            End Try

            ' On Cancel the source box keeps its old text.
            If g_ofdTIFFCorrectSelectSource.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Store the file location:
                Me.T_TIFFCorrectorSource.Text = g_ofdTIFFCorrectSelectSource.FileName
            End If

        Else

            ' Choose the file directory to read
            g_fbdTIFFCorrectSelectSourceDir.Description = "Select Source File Directory"
            g_fbdTIFFCorrectSelectSourceDir.RootFolder = System.Environment.SpecialFolder.MyComputer

            ' Retrieve the directory if it exists:
            If Me.T_TIFFCorrectorSource.Text.Length > 0 Then
                ' In folder mode the stored text is "folder\*.*", so GetDirectoryName returns the
                ' folder itself: "C:\in\*.*" gives "C:\in".
                TIFFCorrectInputFileString = Path.GetDirectoryName(Me.T_TIFFCorrectorSource.Text)
            Else
                TIFFCorrectInputFileString = ""
            End If
            g_fbdTIFFCorrectSelectSourceDir.SelectedPath = TIFFCorrectInputFileString

            ' The stored "\*.*" suffix gives base "*" and extension ".*". The correction therefore
            ' takes the folder branch and skips only the excluded extensions.
            Try
                ' Set the current file directory
                If g_fbdTIFFCorrectSelectSourceDir.ShowDialog() = Windows.Forms.DialogResult.OK Then

                    ' Store the file location:
                    Me.T_TIFFCorrectorSource.Text = g_fbdTIFFCorrectSelectSourceDir.SelectedPath & "\*.*"

                End If
            Catch
                TIFFCorrectInputFileString = ""
            End Try

        End If
        ' Choosing a new source clears the Qualifier and corrector results and blanks the status
        ' box. g_nActiveCorrectTIFFResult is left unchanged.
        g_nActiveQualifierResult = 0
        g_nActiveCorrectorResult = CORRECT_NONE
        ' Make sure the foreground color is black
        T_QualifierStatus.Text = ""
        T_QualifierStatus.BackColor = Color.White
        T_QualifierStatus.ForeColor = Color.Black

    End Sub

    ''' <summary>
    ''' In single-file mode a save dialog names the output file. In folder mode the bare folder path
    ''' is stored, and the correction treats it as a folder because it has no extension: "D:\out"
    ''' becomes "D:\out\". Choosing a destination also sets g_nActiveCorrectTIFFResult to 0, so the
    ''' view helpers do nothing until the next run finishes.
    ''' </summary>
    Private Sub DestTIFFCorrectPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DestTIFFCorrectPath.Click

        Dim TIFFCorrectDestinationFileString As String = ""

        ' TIFF correction methods
        If B_TIFFCorrectSingleFile.Checked = True Then

            ' Choose the file destination.
            g_sfdTIFFCorrectSelectDest.Title = "Select Destination File or Directory"
            g_sfdTIFFCorrectSelectDest.Filter = "TIF Files|*.*|JPG Files|*.*|All Files|*.*"

            Try
                TIFFCorrectDestinationFileString = Path.GetDirectoryName(Me.T_TIFFCorrectorDest.Text)
                g_sfdTIFFCorrectSelectDest.InitialDirectory = TIFFCorrectDestinationFileString
                TIFFCorrectDestinationFileString = Path.GetFileName(Me.T_TIFFCorrectorDest.Text)
                g_sfdTIFFCorrectSelectDest.FileName = TIFFCorrectDestinationFileString

            Catch
                TIFFCorrectDestinationFileString = ""
            End Try

            If g_sfdTIFFCorrectSelectDest.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Store the file location:
                Me.T_TIFFCorrectorDest.Text = g_sfdTIFFCorrectSelectDest.FileName
            End If

        Else

            ' Choose the destination file directory
            g_fbdTIFFCorrectSelectDestDir.Description = "Select Destination File Directory"
            g_fbdTIFFCorrectSelectDestDir.RootFolder = System.Environment.SpecialFolder.MyComputer

            ' Retrieve the directory if it exists:
            Try
                ' The stored text is a folder, so its parent becomes the starting point: "D:\out"
                ' gives "D:\".
                TIFFCorrectDestinationFileString = Path.GetDirectoryName(Me.T_TIFFCorrectorDest.Text)
            Catch
                TIFFCorrectDestinationFileString = ""
            End Try
            g_fbdTIFFCorrectSelectDestDir.SelectedPath = TIFFCorrectDestinationFileString

            Try
                ' Set the current file directory
                If g_fbdTIFFCorrectSelectDestDir.ShowDialog() = Windows.Forms.DialogResult.OK Then

                    ' Store the file location:
                    Me.T_TIFFCorrectorDest.Text = g_fbdTIFFCorrectSelectDestDir.SelectedPath

                End If
            Catch
                TIFFCorrectDestinationFileString = ""
            End Try

        End If

        ' Clearing the results here covers more flags than the source picker does, including the
        ' correction result that the view helpers check.
        g_nActiveQualifierResult = 0
        g_nActiveCorrectorResult = CORRECT_NONE
        g_nActiveCorrectTIFFResult = 0
        g_nActiveConversionResult = 0
        g_nActiveAnalysisResult = 0
        ' Make sure the foreground color is black
        T_QualifierStatus.Text = ""
        T_QualifierStatus.BackColor = Color.White
        T_QualifierStatus.ForeColor = Color.Black

    End Sub

    ''' <summary>
    ''' Does nothing while no correction run has finished. A wildcard source is refused. The source
    ''' needs a real extension, not ".*". The image is opened in the Windows image viewer, with
    ''' Paint as a fallback.
    ''' </summary>
    Private Sub CorrectTIFFViewSource()
        ' View the source TIFF Image:

        If g_nActiveCorrectTIFFResult = 0 Then Exit Sub

        If T_TIFFCorrectorSource.Text.Length > 0 Then

            Dim RetValue As Integer
            Dim strCorrectorSourceBase As String
            Dim strCorrectorSourceExtension As String
            Dim ShowErrorMessage As String

            strCorrectorSourceBase = System.IO.Path.GetFileNameWithoutExtension(T_TIFFCorrectorSource.Text)
            strCorrectorSourceExtension = System.IO.Path.GetExtension(T_TIFFCorrectorSource.Text)

            If strCorrectorSourceBase = "*" Or strCorrectorSourceBase = ".*" Then
                ShowErrorMessage = String.Format("There is no single file specified as the source. Please reenter and try again.")
                MessageBox.Show(ShowErrorMessage, "View Correct TIFF Source", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            ' Set the default viewing application:
            Dim gstrTIFFCorrectorImageViewCommand As String

            strCorrectorSourceExtension = System.IO.Path.GetExtension(T_TIFFCorrectorSource.Text)
            ' A source with no extension, such as "C:\in\scan", is refused here as not selected.
            If strCorrectorSourceExtension.Length > 0 And Not strCorrectorSourceExtension = ".*" Then

                ' Create the view command -- Linking in the image viewing commandline:
                gstrTIFFCorrectorImageViewCommand = "rundll32.exe C:\WINDOWS\System32\shimgvw.dll,ImageView_Fullscreen " + T_TIFFCorrectorSource.Text

                ' The header and then the full command line are written through x9qobj.LogMessage
                ' before launch.
                ShowErrorMessage = "Now calling the TIFF file viewer using the following options" & vbCrLf
                x9qobj.LogMessage(ShowErrorMessage)
                x9qobj.LogMessage(gstrTIFFCorrectorImageViewCommand)

                ' Shell throws when the program cannot be started. Paint is then tried, with the
                ' path wrapped in quotes, and a second failure shows a message.
                Try
                    ' Show the image
                    RetValue = Shell(gstrTIFFCorrectorImageViewCommand, AppWinStyle.NormalFocus)
                Catch exception1 As Exception
                    gstrTIFFCorrectorImageViewCommand = """" & "MSPAINT.EXE" & """ """ + T_TIFFCorrectorSource.Text & """"
                    ShowErrorMessage = "Now calling MSPaint using the following options" & vbCrLf
                    x9qobj.LogMessage(ShowErrorMessage)
                    x9qobj.LogMessage(gstrTIFFCorrectorImageViewCommand)
                    Try
                        RetValue = Shell(gstrTIFFCorrectorImageViewCommand, AppWinStyle.NormalFocus)
                    Catch exception2 As Exception
                        MessageBox.Show("There was a problem viewing the source image file.", "View Correct TIFF Image Source")
                    End Try
                End Try

            Else
                MessageBox.Show("A source image file has not been selected.", "View Correct TIFF Image Source")
            End If

        Else
            MessageBox.Show("A source image file has not been selected.", "View Correct TIFF Image Source")
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the name of the file a single-file run wrote, using the same rules as the
    ''' correction. A destination with no extension is a folder, and an empty, "*" or ".*"
    ''' destination takes the source file name. The result is opened only if that file exists.
    ''' </summary>
    Private Sub CorrectTIFFViewDestination()
        ' View the destination TIFF Image:

        Dim strCorrectTIFFDestinationFileName As String = ""
        Dim RetValue As Integer
        Dim strCorrectorDestRoot As String = ""
        Dim strCorrectorDestPath As String = ""
        Dim strCorrectorDestBase As String = ""
        Dim strCorrectorDestExtension As String = ""
        Dim strCorrectorSourceBase As String = ""
        Dim strCorrectorSourceExtension As String = ""
        Dim strCorrectorDest As String = ""
        Dim nDestLength As Integer = 0
        Dim msg As String = ""

        If g_nActiveCorrectTIFFResult = 0 Then Exit Sub

        If T_TIFFCorrectorDest.Text.Length > 0 Then

            strCorrectorSourceBase = System.IO.Path.GetFileNameWithoutExtension(T_TIFFCorrectorSource.Text)
            strCorrectorSourceExtension = System.IO.Path.GetExtension(T_TIFFCorrectorSource.Text)
            strCorrectorDestRoot = System.IO.Path.GetPathRoot(T_TIFFCorrectorDest.Text)
            strCorrectorDestPath = System.IO.Path.GetDirectoryName(T_TIFFCorrectorDest.Text)
            strCorrectorDestBase = System.IO.Path.GetFileNameWithoutExtension(T_TIFFCorrectorDest.Text)
            strCorrectorDestExtension = System.IO.Path.GetExtension(T_TIFFCorrectorDest.Text)
            ' This is the same folder rule the correction routine applies to an extension-less
            ' destination, so both build the same output name.
            If strCorrectorDestExtension.Length = 0 AndAlso strCorrectorDestBase.Length > 0 Then
                strCorrectorDestPath = System.IO.Path.Combine(strCorrectorDestPath, strCorrectorDestBase)
                strCorrectorDestBase = ""
            End If
            nDestLength = strCorrectorDestPath.Length
            If strCorrectorDestPath.Chars(nDestLength - 1) <> System.IO.Path.DirectorySeparatorChar Then
                strCorrectorDestPath = strCorrectorDestPath + System.IO.Path.DirectorySeparatorChar
            End If

            ' Source "C:\in\a.tif" with destination "D:\out" gives "D:\out\a.tif". A wildcard
            ' source has no single output, so it is refused.
            If strCorrectorDestExtension = "" Or strCorrectorDestExtension = ".*" Or strCorrectorDestBase = "*" Then
                If strCorrectorSourceBase = "*" Or strCorrectorSourceBase = ".*" Then
                    msg = String.Format("There is no single file specified as the destination. Please reenter and try again.")
                    MessageBox.Show(msg, "View Correct TIFF Destination", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
                strCorrectTIFFDestinationFileName = strCorrectorDestPath + System.IO.Path.GetFileName(T_TIFFCorrectorSource.Text)
            Else
                strCorrectTIFFDestinationFileName = T_TIFFCorrectorDest.Text
            End If

            ' The existence check means that a missing output, for example after a failed run,
            ' gives a message instead of a launch.
            If System.IO.File.Exists(strCorrectTIFFDestinationFileName) = False Then
                msg = String.Format("The destination file does not exist. Please reenter and try again.")
                MessageBox.Show(msg, "View Correct TIFF Destination", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            ' Set the default viewing application:
            Dim gstrTIFFCorrectorImageViewCommand As String

            If strCorrectTIFFDestinationFileName.Length > 0 Then

                ' Create the view command -- Linking in the image viewing commandline:
                gstrTIFFCorrectorImageViewCommand = "rundll32.exe C:\WINDOWS\System32\shimgvw.dll,ImageView_Fullscreen " + strCorrectTIFFDestinationFileName
                msg = "Now calling the TIFF file viewer using the following options" & vbCrLf
                x9qobj.LogMessage(msg)
                x9qobj.LogMessage(gstrTIFFCorrectorImageViewCommand)

                ' The viewer and Paint fallback work as for the source image, here applied to the
                ' rebuilt destination name.
                Try
                    ' Show the image
                    RetValue = Shell(gstrTIFFCorrectorImageViewCommand, AppWinStyle.NormalFocus)
                Catch exception1 As Exception
                    gstrTIFFCorrectorImageViewCommand = """" & "MSPAINT.EXE" & """ """ + strCorrectTIFFDestinationFileName + """"
                    msg = "Now calling MSPaint using the following options" & vbCrLf
                    x9qobj.LogMessage(msg)
                    x9qobj.LogMessage(gstrTIFFCorrectorImageViewCommand)
                    Try
                        RetValue = Shell(gstrTIFFCorrectorImageViewCommand, AppWinStyle.NormalFocus)
                    Catch exception2 As Exception
                        MessageBox.Show("There was a problem viewing the destination image file.", "View Correct TIFF Image Destination")
                    End Try
                End Try

            Else
                MessageBox.Show("A destination image file has not been selected.", "View Correct TIFF Image Destination")
            End If

        Else
            MessageBox.Show("A destination image file has not been selected.", "View Correct TIFF Image Destination")
        End If
    End Sub

End Class
