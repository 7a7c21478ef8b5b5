' Copies values between the form's controls and two shared objects: the `x9qobj` processing object
' and the `FIO` settings holder. The four version text boxes feed `x9qobj`'s record 61 and record
' 68 version properties. Each box is parsed to an integer on every edit, and any text that cannot
' be parsed becomes version 1. `nInitObjectRec61and68Settings` applies the same four values in one
' pass. `F_SaveGUISettings` copies text boxes, combo boxes, radio groups, check boxes and several
' `VBG` globals into `FIO`'s string fields so they can be saved later. The tab strip's headers are
' owner-drawn.
Imports System.IO

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws only the tab caption, in black and in the control's font, whatever the tab's selection
    ''' state. The text starts 6 pixels in from the tab's left edge and is centred vertically in the
    ''' tab's bounds.
    ''' </summary>
    Private Sub MainX9QTab_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles MainX9QTab.DrawItem
        Dim TabControl As TabControl = CType(sender, TabControl)
        Dim g As Graphics = e.Graphics
        Dim L, T As Integer
        Dim BS As System.Drawing.SizeF
        Dim HeadS As String

        ' `e.Index` picks the page being painted, so each tab shows its own page's `Text`.
        HeadS = TabControl.TabPages(e.Index).Text
        BS = g.MeasureString(HeadS, TabControl.Font)
        L = e.Bounds.Left + 6
        ' Centres the text by splitting the spare height evenly above and below it. For example,
        ' with Top 2, Height 20 and a measured text height of 13, the result is 2 + 7 / 2 = 5.5,
        ' which `CInt` rounds to 6.
        T = CInt(e.Bounds.Top + (e.Bounds.Height - BS.Height) / 2)
        g.DrawString(HeadS, TabControl.Font, Brushes.Black, L, T)
    End Sub

    ''' <summary>
    ''' Runs on every keystroke, so `x9qobj` always holds the latest value. An empty or partly typed
    ''' box such as "" or "a" fails conversion and sets the version to 1 until a valid number is
    ''' entered.
    ''' </summary>
    Private Sub T_SourceRec61Version_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles T_SourceRec61Version.TextChanged
        Dim rcd61version As String = T_SourceRec61Version.Text
        Dim rcd61temp As Integer
        Try
            rcd61temp = System.Convert.ToInt32(rcd61version)
        Catch ex As System.FormatException
            ' Only a `FormatException` is handled here; that is the case for empty or non-numeric
            ' text.
            rcd61temp = 1
        End Try
        x9qobj.VersionSourceRecord61 = rcd61temp
    End Sub

    Private Sub T_DestRec61Version_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles T_DestRec61Version.TextChanged
        Dim rcd61version As String = T_DestRec61Version.Text
        Dim rcd61temp As Integer
        Try
            rcd61temp = System.Convert.ToInt32(rcd61version)
        Catch ex As System.FormatException
            rcd61temp = 1
        End Try
        x9qobj.VersionDestRecord61 = rcd61temp
    End Sub

    ''' <summary>
    ''' Same parse-or-default-to-1 rule as the record 61 handlers. The integer is then cast to the
    ''' record 68 format enum, and that cast accepts any integer, including values the enum does not
    ''' name.
    ''' </summary>
    Private Sub T_SourceRec68Version_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles T_SourceRec68Version.TextChanged
        Dim rcd68version As String = T_SourceRec68Version.Text
        Dim rcd68temp As Integer
        Try
            rcd68temp = System.Convert.ToInt32(rcd68version)
        Catch ex As System.FormatException
            rcd68temp = 1
        End Try
        x9qobj.VersionSourceRecord68 = CType(rcd68temp, MelsaRia.X9Lib.X9Record68Format)
    End Sub


    ''' <summary>
    ''' Destination twin of the source record 68 handler. It writes `VersionDestRecord68` with the
    ''' same default of 1.
    ''' </summary>
    Private Sub T_DestRec68Version_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles T_DestRec68Version.TextChanged
        Dim rcd68version As String = T_DestRec68Version.Text
        Dim rcd68temp As Integer
        Try
            rcd68temp = System.Convert.ToInt32(rcd68version)
        Catch ex As System.FormatException
            rcd68temp = 1
        End Try
        x9qobj.VersionDestRecord68 = CType(rcd68temp, MelsaRia.X9Lib.X9Record68Format)
    End Sub

    ''' <summary>
    ''' Only fills `FIO`'s fields; nothing here writes to disk. Every value is stored as a string:
    ''' raw control text for numeric limits, and fixed words for check boxes and radio groups. Any
    ''' code that writes the file must call this first so the stored values match the current
    ''' screen.
    ''' </summary>
    Public Sub F_SaveGUISettings()
        FIO.s_FileName = T_Filename.Text
        FIO.s_InputFilenames = g_strInputFilenames
        FIO.s_DestinationFile = T_CorrectorDest.Text
        FIO.s_DestinationCorrectMicrFile = T_CorrectMicrDest.Text
        ' The auxiliary file name is always cleared rather than read from a control.
        FIO.s_AuxFileName = ""
        FIO.s_WorkingDirectory = VBG.g_ax9workingDir
        FIO.s_SourceConvertToUCD = T_SourceConvertToUCD.Text
        FIO.s_DestinationConvertToUCD = T_DestinationConvertToUCD.Text
        '       if results file name is not default then save 
        ' use try since a blank entry here will crash the program.
        Dim x9resultsFileDirectory As String
        Try
            x9resultsFileDirectory = Path.GetDirectoryName(T_Filename.Text)
        Catch ex As Exception
            x9resultsFileDirectory = ""
        End Try
        ' The results directory is stored only when it differs from the folder of the results file
        ' name. For example, `T_Filename` "C:\out\r.txt" gives "C:\out". If `g_ax9resultsDir` is
        ' also "C:\out", an empty string is stored; if it is "C:\out\", the plain string
        ' comparison sees a difference and stores it. A blank file name gives "", so any non-empty
        ' results directory is stored.
        If x9resultsFileDirectory <> VBG.g_ax9resultsDir Then
            FIO.s_ResultsDirectory = VBG.g_ax9resultsDir
        Else
            FIO.s_ResultsDirectory = ""
        End If
        FIO.s_ReportFile = VBG.g_ReportFile
        FIO.s_PickFile = VBG.g_PickFile
        FIO.s_AnalysisFile = VBG.g_AnalysisFile
        ' Status text and version text are saved exactly as typed, without parsing. An invalid
        ' version therefore persists as text, even though `x9qobj` is using 1.
        FIO.s_ReturnCodeData = T_QualifierStatus.Text
        FIO.s_SourceRec61Version = T_SourceRec61Version.Text
        FIO.s_DestRec61Version = T_DestRec61Version.Text
        FIO.s_SourceRec68Version = T_SourceRec68Version.Text
        FIO.s_DestRec68Version = T_DestRec68Version.Text
        FIO.s_Encoding = C_Encoding.Text
        FIO.s_ByteOrder = C_ByteOrder.Text
        FIO.s_TIFFByteOrder = C_TIFFByteOrder.Text
        FIO.s_RepairMaxImageSize = T_MaxImageSize.Text
        FIO.s_RepairThreshold = T_RepairThresh.Text

        ' Radio groups are saved by name. If neither button is checked the value is "Unspecified",
        ' so a reader of the file must handle three values.
        If FBO_Intel.Checked Then
            FIO.s_OpTypeByteOrder = "Intel"
        ElseIf FBO_Motorola.Checked Then
            FIO.s_OpTypeByteOrder = "Motorola"
        Else
            FIO.s_OpTypeByteOrder = "Unspecified"
        End If

        If FCT_ASCII.Checked Then
            FIO.s_OpTypeEncoding = "ASCII"
        ElseIf FCT_EBCDIC.Checked Then
            FIO.s_OpTypeEncoding = "EBCDIC"
        Else
            FIO.s_OpTypeEncoding = "Unspecified"
        End If

        ' The dimension, compression, darkness, confidence, skew, corner and spot thresholds below
        ' are copied as raw text; none of them are range-checked.
        FIO.s_DimMinWidth = T_DimMinWidth.Text
        FIO.s_DimMaxWidth = T_DimMaxWidth.Text
        FIO.s_DimMinHeight = T_DimMinHeight.Text
        FIO.s_DimMaxHeight = T_DimMaxHeight.Text
        FIO.s_PCDimMinWidth = T_PCDimMinWidth.Text
        FIO.s_PCDimMaxWidth = T_PCDimMaxWidth.Text
        FIO.s_PCDimMinHeight = T_PCDimMinHeight.Text
        FIO.s_PCDimMaxHeight = T_PCDimMaxHeight.Text
        FIO.s_DimMaxHeightDelta = T_DimMaxHeightDelta.Text
        FIO.s_DimMaxWidthDelta = T_DimMaxWidthDelta.Text

        FIO.s_CompMinFrontSize = T_CompMinFrontSize.Text
        FIO.s_CompMaxFrontSize = T_CompMaxFrontSize.Text
        FIO.s_CompMinBackSize = T_CompMinBackSize.Text
        FIO.s_CompMaxBackSize = T_CompMaxBackSize.Text
        FIO.s_DarkMinFront = T_DarkMinFront.Text
        FIO.s_DarkMaxFront = T_DarkMaxFront.Text
        FIO.s_DarkMinBack = T_DarkMinBack.Text
        FIO.s_DarkMaxBack = T_DarkMaxBack.Text
        FIO.s_ConfMinAuxOnUs = T_ConfMinAuxOnUs.Text
        FIO.s_ConfMinRoute = T_ConfMinRoute.Text
        FIO.s_ConfMinOnUs = T_ConfMinOnUs.Text
        FIO.s_ConfMinAmount = T_ConfMinAmount.Text
        FIO.s_MinMicrConfidence = T_MinMicrConfidence.Text
        FIO.s_MinRCCThreshold = T_MinRCCThreshold.Text
        FIO.s_FrontSkew = T_FrontSkew.Text
        FIO.s_BackSkew = T_BackSkew.Text
        FIO.s_FTCUpperLeft = T_FTCUpperLeft.Text
        FIO.s_FTCLowerLeft = T_FTCLowerLeft.Text
        FIO.s_FTCUpperRight = T_FTCUpperRight.Text
        FIO.s_FTCLowerRight = T_FTCLowerRight.Text
        FIO.s_BTCUpperLeft = T_BTCUpperLeft.Text
        FIO.s_BTCLowerLeft = T_BTCLowerLeft.Text
        FIO.s_BTCUpperRight = T_BTCUpperRight.Text
        FIO.s_BTCLowerRight = T_BTCLowerRight.Text
        FIO.s_FrontSpotWidth = T_SpotFrontWidth.Text
        FIO.s_FrontSpotHeight = T_SpotFrontHeight.Text
        FIO.s_FrontSpotDensity = T_SpotFrontDensity.Text
        FIO.s_BackSpotWidth = T_SpotBackWidth.Text
        FIO.s_BackSpotHeight = T_SpotBackHeight.Text
        FIO.s_BackSpotDensity = T_SpotBackDensity.Text

        ' Each check box becomes the word "Yes" or "No". Whatever reads the settings back must
        ' compare against these exact strings.
        If B_ConvertImages.Checked Then
            FIO.s_ConvertImages = "Yes"
        Else
            FIO.s_ConvertImages = "No"
        End If
        If B_RepairImages.Checked Then
            FIO.s_RepairImages = "Yes"
        Else
            FIO.s_RepairImages = "No"
        End If
        If B_TIFFCorrectSingleFile.Checked Then
            FIO.s_TIFFCorrectSingleFile = "Yes"
        Else
            FIO.s_TIFFCorrectSingleFile = "No"
        End If
        If B_TIFFCorrectRepairImages.Checked Then
            FIO.s_TIFFCorrectRepairImages = "Yes"
        Else
            FIO.s_TIFFCorrectRepairImages = "No"
        End If
        If B_OpValidEOFB.Checked Then
            FIO.s_OpValidEOFB = "Yes"
        Else
            FIO.s_OpValidEOFB = "No"
        End If
        If B_DepositSlipAsPCSize.Checked Then
            FIO.s_DepositSlipAsPCSize = "Yes"
        Else
            FIO.s_DepositSlipAsPCSize = "No"
        End If
        If B_TestAllItems.Checked Then
            FIO.s_TestAllItems = "Yes"
        Else
            FIO.s_TestAllItems = "No"
        End If
        If B_TestMicrUpsideDown.Checked Then
            FIO.s_TestMicrUpsideDown = "Yes"
        Else
            FIO.s_TestMicrUpsideDown = "No"
        End If
        If B_OpCompG4.Checked Then
            FIO.s_OpCompG4 = "Yes"
        Else
            FIO.s_OpCompG4 = "No"
        End If
        If B_OpCompSize.Checked Then
            FIO.s_OpCompSize = "Yes"
        Else
            FIO.s_OpCompSize = "No"
        End If
        If B_OpDimensions.Checked Then
            FIO.s_OpDimensions = "Yes"
        Else
            FIO.s_OpDimensions = "No"
        End If
        If B_OpDecompression.Checked Then
            FIO.s_OpDecompression = "Yes"
        Else
            FIO.s_OpDecompression = "No"
        End If
        ' The darkness check box is stored under `s_OpDarkness`, not under a name matching the
        ' control. Keep that field name if the control is renamed.
        If B_OpImageDarkness.Checked Then
            FIO.s_OpDarkness = "Yes"
        Else
            FIO.s_OpDarkness = "No"
        End If
        If B_OpSpotNoise.Checked Then
            FIO.s_OpSpotNoise = "Yes"
        Else
            FIO.s_OpSpotNoise = "No"
        End If
        If B_OpImageSkew.Checked Then
            FIO.s_OpImageSkew = "Yes"
        Else
            FIO.s_OpImageSkew = "No"
        End If
        If B_OpCorners.Checked Then
            FIO.s_OpCorners = "Yes"
        Else
            FIO.s_OpCorners = "No"
        End If
        If B_OpMICRMismatch.Checked Then
            FIO.s_OpMICRMismatch = "Yes"
        Else
            FIO.s_OpMICRMismatch = "No"
        End If
        If B_OpIRDMicrMismatch.Checked Then
            FIO.s_OpIRDMicrMismatch = "Yes"
        Else
            FIO.s_OpIRDMicrMismatch = "No"
        End If
        If B_OpResolution.Checked Then
            FIO.s_OpResolution = "Yes"
        Else
            FIO.s_OpResolution = "No"
        End If
        If B_OpBW.Checked Then
            FIO.s_OpBW = "Yes"
        Else
            FIO.s_OpBW = "No"
        End If
        If B_OpMissingImage.Checked Then
            FIO.s_OpMissingImage = "Yes"
        Else
            FIO.s_OpMissingImage = "No"
        End If
        If B_OpNotTIFF.Checked Then
            FIO.s_OpNotTIFF = "Yes"
        Else
            FIO.s_OpNotTIFF = "No"
        End If
        If B_OpWrongDataType.Checked Then
            FIO.s_OpWrongDataType = "Yes"
        Else
            FIO.s_OpWrongDataType = "No"
        End If
        If B_OpDataMismatch.Checked Then
            FIO.s_OpDataMismatch = "Yes"
        Else
            FIO.s_OpDataMismatch = "No"
        End If
        If B_OpOrientation.Checked Then
            FIO.s_OpOrientation = "Yes"
        Else
            FIO.s_OpOrientation = "No"
        End If
        If B_OpMultipleStrips.Checked Then
            FIO.s_OpMultipleStrips = "Yes"
        Else
            FIO.s_OpMultipleStrips = "No"
        End If
        If B_OpX937Format.Checked Then
            FIO.s_OpX937Format = "Yes"
        Else
            FIO.s_OpX937Format = "No"
        End If
        If B_OpRes200dpi.Checked Then
            FIO.s_OpRes200dpi = "Yes"
        Else
            FIO.s_OpRes200dpi = "No"
        End If
        If B_OpFillOrder.Checked Then
            FIO.s_OpFillOrder = "Yes"
        Else
            FIO.s_OpFillOrder = "No"
        End If
        If B_OpPhotoInterp.Checked Then
            FIO.s_OpPhotoInterp = "Yes"
        Else
            FIO.s_OpPhotoInterp = "No"
        End If
        If B_OpEndianDir.Checked Then
            FIO.s_OpEndianDir = "Yes"
        Else
            FIO.s_OpEndianDir = "No"
        End If
        If B_OpMissingTags.Checked Then
            FIO.s_OpMissingTags = "Yes"
        Else
            FIO.s_OpMissingTags = "No"
        End If
        If B_OPTIFFOptions.Checked Then
            FIO.s_OPTIFFOptions = "Yes"
        Else
            FIO.s_OPTIFFOptions = "No"
        End If
        If B_OpSubFile.Checked Then
            FIO.s_OpSubFile = "Yes"
        Else
            FIO.s_OpSubFile = "No"
        End If
        If B_OpPrivateTags.Checked Then
            FIO.s_OpPrivateTags = "Yes"
        Else
            FIO.s_OpPrivateTags = "No"
        End If
        If B_OpPrintReady.Checked Then
            FIO.s_OpPrintReady = "Yes"
        Else
            FIO.s_OpPrintReady = "No"
        End If
        If B_OpBalance.Checked Then
            FIO.s_OpBalance = "Yes"
        Else
            FIO.s_OpBalance = "No"
        End If
        If B_OpType.Checked Then
            FIO.s_OpType = "Yes"
        Else
            FIO.s_OpType = "No"
        End If
        If B_OpBadChars.Checked Then
            FIO.s_OpBadChars = "Yes"
        Else
            FIO.s_OpBadChars = "No"
        End If
        ' `CB_OpenAnalysis` follows the same "Yes"/"No" rule. Its field keeps the control's
        ' prefix, unlike the `B_` options above.
        If CB_OpenAnalysis.Checked Then
            FIO.s_CB_OpenAnalysis = "Yes"
        Else
            FIO.s_CB_OpenAnalysis = "No"
        End If
        ' The TIFF corrector paths and the analyzer format are taken straight from their controls.
        ' The viewer program paths that follow come from `VBG` globals instead of from controls on
        ' this form.
        FIO.s_T_TIFFCorrectorSource = T_TIFFCorrectorSource.Text
        FIO.s_T_TIFFCorrectorDest = T_TIFFCorrectorDest.Text
        FIO.s_C_AnalyzerICLFormat = C_AnalyzerICLFormat.Text
        FIO.s_X9Viewer = VBG.g_strX9Viewer
        FIO.s_XMLViewer = VBG.g_strXMLViewer
        FIO.s_txtViewer = VBG.g_strTextViewer
    End Sub


    ''' <summary>
    ''' Applies all four version boxes to `x9qobj` at once. This lets the object match the current
    ''' text even when no `TextChanged` event has fired, for example after the boxes were filled. It
    ''' uses `Int32.Parse` with the same fallback to 1 on unparsable text.
    ''' </summary>
    Private Sub nInitObjectRec61and68Settings()
        Try
            x9qobj.VersionSourceRecord61 = Int32.Parse(T_SourceRec61Version.Text)
        Catch ex As System.FormatException
            x9qobj.VersionSourceRecord61 = 1
        End Try
        Try
            x9qobj.VersionDestRecord61 = Int32.Parse(T_DestRec61Version.Text)
        Catch ex As System.FormatException
            x9qobj.VersionDestRecord61 = 1
        End Try
        Try
            ' The parsed number is cast to the record 68 format enum without checking that the
            ' enum defines it.
            x9qobj.VersionSourceRecord68 = CType(Int32.Parse(T_SourceRec68Version.Text), 
                                                 MelsaRia.X9Lib.X9Record68Format)
        Catch ex As System.FormatException
            ' `CType(1, …)` gives the same default of 1 that the `TextChanged` handlers use, so
            ' both paths agree on empty input.
            x9qobj.VersionSourceRecord68 = CType(1, MelsaRia.X9Lib.X9Record68Format)
        End Try
        Try
            x9qobj.VersionDestRecord68 = CType(Int32.Parse(T_DestRec68Version.Text), 
                                               MelsaRia.X9Lib.X9Record68Format)
        Catch ex As System.FormatException
            x9qobj.VersionDestRecord68 = CType(1, MelsaRia.X9Lib.X9Record68Format)
        End Try
    End Sub   ' nInitObjectRec61and68Settings()

End Class
