Imports System.IO
Imports System.Threading

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lets the user pick the source file, which goes into T_Filename. A cancelled dialog leaves
    ''' the box as it was.
    ''' </summary>
    Private Sub SelectSourceFile()
        g_ofdSelectSourceDialog.Title = "Select X9.37 Source File"
        g_ofdSelectSourceDialog.Filter = "X9.37 Files|*.x9;*.x937;*.937;*.icl;*.dat|TIFF/JPEG Files|*.tif;*.tiff;*.jpg|All Files|*.*"
        If g_ofdSelectSourceDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            T_Filename.Text = g_ofdSelectSourceDialog.FileName
        End If
    End Sub

    ''' <summary>
    ''' Lets the user name the corrector destination, which goes into T_CorrectorDest.
    ''' </summary>
    Private Sub SelectDestinationFile()
        g_sfdSelectCorrectorDialog.Title = "Select X9.37 Destination File"
        g_sfdSelectCorrectorDialog.Filter = "X9.37 Files|*.x9;*.x937;*.937;*.icl;*.dat|All Files|*.*"
        g_sfdSelectCorrectorDialog.OverwritePrompt = True
        If g_sfdSelectCorrectorDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            T_CorrectorDest.Text = g_sfdSelectCorrectorDialog.FileName
        End If
    End Sub

    ''' <summary>
    ''' Sets the window title from the program name, version and edition, followed by the preset
    ''' name when one is given. For example "X9 Qualifier V3.27 Basic Edition - Daily Custom".
    ''' </summary>
    Private Sub CreateAppTitleBar(ByVal strPreset As String)
        Dim strTitle As String = g_strAppName & " " & g_strVersionNumber & " " & g_strEditionStyle
        If strPreset.Trim().Length > 0 Then
            strTitle = strTitle & " - " & strPreset.Trim()
        End If
        Me.Text = strTitle
    End Sub

    ''' <summary>
    ''' The test check boxes of the Test Selection tab. The MICR Quality boxes come last.
    ''' </summary>
    Private Function TestSelectionBoxes() As List(Of CheckBox)
        Dim aBoxes As New List(Of CheckBox)
        For Each oGroup As GroupBox In New GroupBox() {GroupBox3, GroupBox2, GroupBox5, GroupBox1, GroupBox9}
            For Each oControl As Control In oGroup.Controls
                If TypeOf oControl Is CheckBox Then
                    aBoxes.Add(CType(oControl, CheckBox))
                End If
            Next
        Next
        Return aBoxes
    End Function

    ''' <summary>
    ''' Makes the Test Selection boxes available to the user again. The MICR Quality boxes are left
    ''' as the licence check at start set them.
    ''' </summary>
    Private Sub Enable_UserInterfaceOptions()
        For Each oBox As CheckBox In TestSelectionBoxes()
            If oBox.Parent IsNot GroupBox9 Then
                oBox.Enabled = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets the Test Selection boxes to one preset: the boxes of the groups given are checked and
    ''' every other test box is cleared; Custom leaves the boxes as the user set them. The preset's
    ''' menu item is checked and the other presets cleared, and the title names the preset.
    ''' </summary>
    Private Sub SetQualifierPreset(ByVal oMenuItem As MenuItem, ByVal strPresetName As String, ByVal ParamArray aGroups As CheckBox()())
        If oMenuItem IsNot MenuPresetCustom Then
            For Each oBox As CheckBox In TestSelectionBoxes()
                oBox.Checked = aGroups.Any(Function(aChecked) Array.IndexOf(aChecked, oBox) >= 0)
            Next
        End If
        For Each oItem As MenuItem In MenuQPresets.MenuItems
            oItem.Checked = oItem Is oMenuItem
        Next
        Call CreateAppTitleBar(strPresetName)
    End Sub

    ''' <summary>
    ''' The X9.100-181 image quality preset: every variation from the X9.100-181 TIFF profile but
    ''' the print test, and the image quality tests.
    ''' </summary>
    Private Sub PresetX9_181_IQA()
        SetQualifierPreset(MenuPresetIQA, "Image Quality Assurance", X9_181Tests(), ImageQualityTests())
    End Sub

    ''' <summary>
    ''' The working folder of the current source: the one set, or else the Images folder beside
    ''' the source.
    ''' </summary>
    Private Function SourceWorkingDirectory() As String
        If VBG.g_ax9workingDir.Length > 0 Then
            Return VBG.g_ax9workingDir
        End If
        Return Path.GetDirectoryName(T_Filename.Text) & "\Images"
    End Function

    ''' <summary>
    ''' The working file of the current source with the given extension, named as the command line
    ''' names it: &lt;working folder&gt;\&lt;source file name&gt;&lt;extension&gt;. Empty when no
    ''' source is chosen.
    ''' </summary>
    Private Function BuildWorkingFilename(ByVal strExtension As String) As String
        If Path.GetFileName(T_Filename.Text).Length = 0 Then
            Return ""
        End If
        Return SourceWorkingDirectory() & "\" & Path.GetFileName(T_Filename.Text) & strExtension
    End Function

    Private Sub BuildSuspectsFilename()
        VBG.g_PickFile = BuildWorkingFilename(".lst")
    End Sub

    Private Sub BuildReportFilename()
        VBG.g_ReportFile = BuildWorkingFilename(".xml")
    End Sub

    Private Sub BuildAnalysisFilename()
        VBG.g_AnalysisFile = BuildWorkingFilename(".ana")
    End Sub

    ''' <summary>
    ''' Copies the report, pick list, analysis and log of the last run from the working folder to
    ''' the results folder, replacing older copies. The log, &lt;source name without
    ''' extension&gt;.log, is copied as &lt;source name&gt;.log, as the command line copies it. A
    ''' file the run did not make is skipped.
    ''' </summary>
    Private Sub CopyResultsFiles()
        Dim strName As String = Path.GetFileName(T_Filename.Text)
        Dim strLogFile As String
        If VBG.g_ax9resultsDir.Length = 0 Or strName.Length = 0 Then
            Exit Sub
        End If
        strLogFile = SourceWorkingDirectory() & "\" & Path.GetFileNameWithoutExtension(strName) & ".log"
        Try
            Directory.CreateDirectory(VBG.g_ax9resultsDir)
            For Each strFile As String In New String() {VBG.g_ReportFile, VBG.g_PickFile, VBG.g_AnalysisFile}
                If strFile.Length > 0 AndAlso File.Exists(strFile) Then
                    File.Copy(strFile, VBG.g_ax9resultsDir & "\" & Path.GetFileName(strFile), True)
                End If
            Next
            If File.Exists(strLogFile) Then
                File.Copy(strLogFile, VBG.g_ax9resultsDir & "\" & strName & ".log", True)
            End If
        Catch ex As Exception
            VBG.logMessage("There was a problem copying the results files to " & VBG.g_ax9resultsDir & ": " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the TTP_ mask from the Test Selection boxes, the same flags the command line builds
    ''' from the settings. The image quality (IQA) and IRD tests are passed separately.
    ''' </summary>
    Private Sub SetTIFFTagTests(ByRef nFlags As Integer)
        nFlags = 0
        If B_OpValidEOFB.Checked Then nFlags = nFlags Or TTP_NOTEOFB
        If B_OpCompG4.Checked Then nFlags = nFlags Or TTP_COMPRESSIONG4
        If B_OpCompSize.Checked Then nFlags = nFlags Or TTP_COMPRESSEDSIZE
        If B_OpDimensions.Checked Then nFlags = nFlags Or TTP_DIMENSION
        If B_OpDecompression.Checked Then nFlags = nFlags Or TTP_DECOMPRESSION
        If B_OpImageDarkness.Checked Then nFlags = nFlags Or TTP_DARKNESS
        If B_OpMICRMismatch.Checked Then nFlags = nFlags Or TTP_MICRMISMATCH
        If B_OpResolution.Checked Then nFlags = nFlags Or TTP_RESOLUTION
        If B_OpBW.Checked Then nFlags = nFlags Or TTP_BW
        If B_OpMissingImage.Checked Then nFlags = nFlags Or TTP_IMAGEMISSING
        If B_OpNotTIFF.Checked Then nFlags = nFlags Or TTP_NOTTIFF
        If B_OpWrongDataType.Checked Then nFlags = nFlags Or TTP_DATATYPE
        If B_OpDataMismatch.Checked Then nFlags = nFlags Or TTP_MISSMATCH
        If B_OpOrientation.Checked Then nFlags = nFlags Or TTP_ORIENTATION
        If B_OpMultipleStrips.Checked Then nFlags = nFlags Or TTP_MULTISTRIP
        If B_OpX937Format.Checked Then nFlags = nFlags Or TTP_X937FORMAT
        If B_OpRes200dpi.Checked Then nFlags = nFlags Or TTP_RESOLUTION200
        If B_OpFillOrder.Checked Then nFlags = nFlags Or TTP_FILL
        If B_OpPhotoInterp.Checked Then nFlags = nFlags Or TTP_PHOTOINTERP
        If B_OpEndianDir.Checked Then nFlags = nFlags Or TTP_ENDIAN
        If B_OpMissingTags.Checked Then nFlags = nFlags Or TTP_TAGSMISSING
        If B_OPTIFFOptions.Checked Then nFlags = nFlags Or TTP_TIFFOPTIONS
        If B_OpSubFile.Checked Then nFlags = nFlags Or TTP_SUBFILE
        If B_OpPrivateTags.Checked Then nFlags = nFlags Or TTP_PRIVATETAGS
        If B_OpPrintReady.Checked Then nFlags = nFlags Or TTP_PRINTREADYTEST
        If B_OpBalance.Checked Then nFlags = nFlags Or TTP_EXCHANGENOTBALANCED
        If B_OpType.Checked Then nFlags = nFlags Or TTP_FILETYPE
    End Sub

    ''' <summary>
    ''' Waits nSeconds, at most 30, while the window keeps handling its messages.
    ''' </summary>
    Private Sub WaitUpTo30Seconds(ByVal nSeconds As Integer)
        Dim dtEnd As DateTime = DateTime.Now.AddSeconds(Math.Min(nSeconds, 30))
        While DateTime.Now < dtEnd
            Application.DoEvents()
            Thread.Sleep(50)
        End While
    End Sub
End Class
