Option Strict Off
Option Explicit On

Imports MelsaRia.X9Lib

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " File Menu Code"

    ''' <summary>
    ''' Shows a folder picker opened at strFolder. Returns the chosen folder, or strFolder itself
    ''' when the user cancels.
    ''' </summary>
    Private Function SelectFolder(ByVal strTitle As String, ByVal strFolder As String) As String
        Dim fbdFolder As New FolderBrowserDialog()
        fbdFolder.Description = strTitle
        fbdFolder.SelectedPath = strFolder
        If fbdFolder.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Return fbdFolder.SelectedPath
        End If
        Return strFolder
    End Function

    Private Sub MenuWorkingDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuWorkingDir.Click
        Dim strFolder As String

        strFolder = VBG.g_ax9workingDir
        VBG.g_ax9workingDir = SelectFolder("Select Working Directory", strFolder)
        ' As in the Folder and File Defaults dialog, the report, pick list and analysis names
        ' follow the working folder, so a new folder rebuilds them.
        If (strFolder <> VBG.g_ax9workingDir) Then
            BuildSuspectsFilename()
            BuildReportFilename()
            BuildAnalysisFilename()
        End If
    End Sub

    Private Sub MenuResultsDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuResultsDir.Click
        VBG.g_ax9resultsDir = SelectFolder("Select Results Directory", VBG.g_ax9resultsDir)
    End Sub

    ''' <summary>
    ''' Cancel Current Operation. Nothing is stopped here directly: the running operation reads
    ''' these flags and stops itself. Engine operations get x9qobj.ProgressStatus back from their
    ''' progress callback, and the TIFF folder run tests g_nTIFFCorrectDirEnable between files.
    ''' </summary>
    Private Sub MenuAbortOp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAbortOp.Click
        If g_nActiveOperation = ACT_NONE Then
            MessageBox.Show("There is no operation in progress to cancel.", "Cancel Current Operation")
            Exit Sub
        End If
        x9qobj.ProgressStatus = X9ProgressStatus.Stop
        g_nTIFFCorrectDirEnable = 0
        T_QualifierStatus.Text = "Cancelling the current operation ..."
    End Sub

    ''' <summary>
    ''' Closing the form ends the program and Dispose saves the settings; while an operation is
    ''' running, FormClosing refuses the close.
    ''' </summary>
    Private Sub ExitApp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitApp.Click
        Me.Close()
    End Sub

#End Region

#Region " Help Menu Code"

    ''' <summary>
    ''' Fills the About box from this run's own values: version and edition, the engine's file
    ''' version, and the licence texts the start received. Labels with no value to show keep the
    ''' designer's wording (Free Version, AMPLib Functions Not Available).
    ''' </summary>
    Private Sub AboutDialog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutDialog.Click
        Dim dlgAbout As New AboutDlgForm
        Dim strVersion As String = ""
        Dim nMajor1, nMajor2, nMinor1, nMinor2 As Integer

        dlgAbout.AboutX9QVersion.Text = g_strAppName & " " & g_strVersionNumber
        dlgAbout.AboutEditionStyle.Text = g_strEditionStyle
        x9qobj.GetVersion(strVersion, nMajor1, nMajor2, nMinor1, nMinor2)
        dlgAbout.AboutAx9LibVersion.Text = "AX9Lib Version " & strVersion
        x9qobj.GetCOMVersion(strVersion, nMajor1, nMajor2, nMinor1, nMinor2)
        dlgAbout.AboutCOMVersion.Text = "X9QLib COM Version " & strVersion
        If g_strAX9LibLicenseAvailability.Length > 0 Then
            dlgAbout.AboutAx9LibLicense.Text = "License: " & g_strAX9LibLicenseAvailability
        End If
        ' The image library is asked for its version only when it is licensed, as at the start.
        If g_nAMPLibLicenseFlag > 0 Then
            x9qobj.GetAmpLibVersion(strVersion, nMajor1, nMajor2, nMinor1, nMinor2)
            dlgAbout.AboutAMPLibLicense.Text = "AMPLib Version " & strVersion
        End If
        dlgAbout.AboutAMPLibLicenseDetails.Text = g_strAMPLibLicenseAvailability
        dlgAbout.ShowDialog(Me)
        dlgAbout.Dispose()
    End Sub

#End Region

#Region " Qualifier Presets Menu Code"

    ''' <summary>
    ''' The TIFF tag tests of X9.100-181 itself: the "Variations from X9.100-181" boxes other than
    ''' Print Ready, which only the IRD Print preset asks for.
    ''' </summary>
    Private Function X9_181Tests() As CheckBox()
        Return New CheckBox() {B_OpCompG4, B_OpResolution, B_OpX937Format, B_OpValidEOFB, B_OpMissingImage, _
                               B_OpNotTIFF, B_OpWrongDataType, B_OpDataMismatch, B_OpBW, B_OpRes200dpi, _
                               B_OpEndianDir, B_OpMissingTags, B_OPTIFFOptions, B_OpSubFile, B_OpPrivateTags}
    End Function

    ''' <summary>
    ''' The "Variations within X9.100-181": allowed by the standard, refused by stricter receivers.
    ''' </summary>
    Private Function X9_181Variations() As CheckBox()
        Return New CheckBox() {B_OpPhotoInterp, B_OpOrientation, B_OpMultipleStrips, B_OpFillOrder}
    End Function

    ''' <summary>
    ''' The Image Quality boxes. Darkness, spot noise, skew and corners need Decompression, which
    ''' is among them.
    ''' </summary>
    Private Function ImageQualityTests() As CheckBox()
        Return New CheckBox() {B_OpCompSize, B_OpDimensions, B_OpDecompression, B_OpImageDarkness, _
                               B_OpSpotNoise, B_OpImageSkew, B_OpCorners}
    End Function

    ''' <summary>
    ''' Federal Reserve Bank: all of X9.100-181 with none of its variations, the image sizes, and
    ''' the file's balance and type.
    ''' </summary>
    Private Sub MenuPresetFRB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPresetFRB.Click
        SetQualifierPreset(MenuPresetFRB, "Federal Reserve Bank", X9_181Tests(), X9_181Variations(), {B_OpCompSize, B_OpDimensions, B_OpBalance, B_OpType})
    End Sub

    ''' <summary>
    ''' The Federal Reserve profile from before 11/17/2008, which had no image size tests.
    ''' </summary>
    Private Sub MenuPresetOldFRB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPresetOldFRB.Click
        SetQualifierPreset(MenuPresetOldFRB, "FRB Pre-11/17/2008", X9_181Tests(), X9_181Variations(), {B_OpBalance, B_OpType})
    End Sub

    ''' <summary>
    ''' A major bank takes the variations X9.100-181 allows, and tests sizes, balance and type.
    ''' </summary>
    Private Sub MenuPresetMajorBank_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPresetMajorBank.Click
        SetQualifierPreset(MenuPresetMajorBank, "Major Bank Format", X9_181Tests(), {B_OpCompSize, B_OpDimensions, B_OpBalance, B_OpType})
    End Sub

    ''' <summary>
    ''' X9.100-181 alone: the TIFF tests of the standard, none of the variations it allows.
    ''' </summary>
    Private Sub MenuPresetX9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPresetX9.Click
        SetQualifierPreset(MenuPresetX9, "X9.100-181", X9_181Tests())
    End Sub

    ''' <summary>
    ''' Image Replacement Documents are printed, so the images must also be print ready and of a
    ''' printable size.
    ''' </summary>
    Private Sub MenuPresetPrintCompatible_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPresetPrintCompatible.Click
        SetQualifierPreset(MenuPresetPrintCompatible, "IRD Print", X9_181Tests(), {B_OpPrintReady, B_OpDimensions})
    End Sub

    Private Sub MenuPresetIQA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPresetIQA.Click
        PresetX9_181_IQA()
    End Sub

    ''' <summary>
    ''' Image Quality Assurance for an ECCHO exchange, where the file must also balance and be of
    ''' the right type.
    ''' </summary>
    Private Sub MenuPresetIQAECCHO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPresetIQAECCHO.Click
        SetQualifierPreset(MenuPresetIQAECCHO, "IQA ECCHO", X9_181Tests(), ImageQualityTests(), {B_OpBalance, B_OpType})
    End Sub

    ''' <summary>
    ''' Image dimensions against the personal check sizes, which are set to the settings' defaults.
    ''' </summary>
    Private Sub MenuPresetPersonalCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPresetPersonalCheck.Click
        Dim oDefaults As New VBAX9FileIO(VBG)

        T_PCDimMinWidth.Text = oDefaults.s_PCDimMinWidth
        T_PCDimMaxWidth.Text = oDefaults.s_PCDimMaxWidth
        T_PCDimMinHeight.Text = oDefaults.s_PCDimMinHeight
        T_PCDimMaxHeight.Text = oDefaults.s_PCDimMaxHeight
        SetQualifierPreset(MenuPresetPersonalCheck, "Personal Check", {B_OpDimensions})
    End Sub

    ''' <summary>
    ''' MICR Match reads the MICR line from the image, so it needs Decompression.
    ''' </summary>
    Private Sub MenuPresetMICRMatch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPresetMICRMatch.Click
        SetQualifierPreset(MenuPresetMICRMatch, "MICR Match", {B_OpDecompression, B_OpMICRMismatch})
    End Sub

    ''' <summary>
    ''' MICR Match on an archive file, whose images must all be there in a well-formed X9.37 file.
    ''' </summary>
    Private Sub MenuMMArchive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuMMArchive.Click
        SetQualifierPreset(MenuMMArchive, "MICR Match Archive", {B_OpDecompression, B_OpMICRMismatch, B_OpX937Format, B_OpMissingImage})
    End Sub

    Private Sub MenuPresetBalance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPresetBalance.Click
        SetQualifierPreset(MenuPresetBalance, "Balance", {B_OpBalance})
    End Sub

    ''' <summary>
    ''' Bad Characters alone: with this box checked, Test File runs the bad character scan instead
    ''' of the other tests.
    ''' </summary>
    Private Sub MenuPresetBadCharacters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPresetBadCharacters.Click
        SetQualifierPreset(MenuPresetBadCharacters, "Bad Characters", {B_OpBadChars})
    End Sub

    ''' <summary>
    ''' Not Originally Paper reads the MICR line like MICR Match. A minimum read confidence of 0
    ''' and a threshold above 50 (the default is 100) make Test File pass the threshold to the
    ''' engine.
    ''' </summary>
    Private Sub MenuPresetOriginallyPaper_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPresetOriginallyPaper.Click
        T_MinMicrConfidence.Text = "0"
        T_MinRCCThreshold.Text = New VBAX9FileIO(VBG).s_MinRCCThreshold
        SetQualifierPreset(MenuPresetOriginallyPaper, "Not Originally Paper", {B_OpDecompression, B_OpMICRMismatch})
    End Sub

    Private Sub MenuPresetCustom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPresetCustom.Click
        SetQualifierPreset(MenuPresetCustom, "Custom Format")
    End Sub

#End Region

End Class
