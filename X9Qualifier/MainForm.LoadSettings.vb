' Copies the settings held as strings in FIO into two places: the main form's controls together
' with the VBG and x9qobj state, and the fields of CLM. Each on/off setting is stored as text, and
' a box is checked or a field set True only when the stored text equals "Yes"; any other value,
' empty included, gives unchecked or False. F_LoadSettingsToGUI fills the text boxes first and
' later parses two of them back into integers for x9qobj, so that parse must stay after the boxes
' are filled. The two TextChanged handlers repeat the same parse, with the same defaults, whenever
' either box changes afterwards.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.ControlChars

Partial Public Class MainForm
	Inherits System.Windows.Forms.Form

#Region "Methods"
	''' <summary>
	'''  load settings to the GUI
	''' </summary>
    Public Function F_LoadSettingsToGUI() As Boolean
        ' Loop index for the five input file name slots below.
        Dim nI As Integer = 0
        g_strInputFilenames = FIO.s_InputFilenames
        ' Clearing first means a repeated load replaces the drop-down list instead of appending a
        ' second copy of the same names.
        Me.T_Filename.Items.Clear()
        ' Reads slots 0 through 4, so the array must hold at least five elements, each a string
        ' and not Nothing, since Length is read on every slot. Empty slots are skipped: for
        ' entries "a.x9", "", "b.x9", "", "" only two names are listed.
        For nI = 0 To 4 Step 1
            If g_strInputFilenames(nI).Length > 0 Then
                Me.T_Filename.Items.Add(g_strInputFilenames(nI))
            End If
        Next nI
        ' The editable text is set after the list is built, so the current file name shows even
        ' when it is not one of the five listed names.
        Me.T_Filename.Text = FIO.s_FileName
        Me.T_CorrectorDest.Text = FIO.s_DestinationFile
        Me.T_CorrectMicrDest.Text = FIO.s_DestinationCorrectMicrFile
        ' These paths go into VBG globals rather than controls; the working directory, pick,
        ' analysis and report paths are passed on to x9qobj near the end of this method.
        VBG.g_ReportFile = FIO.s_ReportFile
        VBG.g_PickFile = FIO.s_PickFile
        VBG.g_AnalysisFile = FIO.s_AnalysisFile
        VBG.g_ax9workingDir = FIO.s_WorkingDirectory
        VBG.g_ax9resultsDir = FIO.s_ResultsDirectory
        Me.T_SourceConvertToUCD.Text = FIO.s_SourceConvertToUCD
        Me.T_DestinationConvertToUCD.Text = FIO.s_DestinationConvertToUCD
        Me.T_QualifierStatus.Text = FIO.s_ReturnCodeData
        ' Whatever was just written, the box ends empty with white background and black text, so
        ' no earlier run's status text or colour survives a reload.
        Me.T_QualifierStatus.Text = ""
        Me.T_QualifierStatus.BackColor = Color.White
        Me.T_QualifierStatus.ForeColor = Color.Black          '  Change color of the status box to black
        ' All five active-result globals are reset on every load, the corrector to CORRECT_NONE
        ' and the other four to 0.
        g_nActiveCorrectorResult = CORRECT_NONE
        g_nActiveQualifierResult = 0
        g_nActiveCorrectTIFFResult = 0
        g_nActiveConversionResult = 0
        g_nActiveAnalysisResult = 0
        Me.T_SourceRec61Version.Text = FIO.s_SourceRec61Version
        Me.T_DestRec61Version.Text = FIO.s_DestRec61Version
        Me.T_SourceRec68Version.Text = FIO.s_SourceRec68Version
        Me.T_DestRec68Version.Text = FIO.s_DestRec68Version
        Me.C_Encoding.Text = FIO.s_Encoding
        Me.C_ByteOrder.Text = FIO.s_ByteOrder
        Me.C_TIFFByteOrder.Text = FIO.s_TIFFByteOrder
        Me.T_MaxImageSize.Text = FIO.s_RepairMaxImageSize
        Me.T_RepairThresh.Text = FIO.s_RepairThreshold
        ' Only the exact texts "Intel" and "Motorola" pick a specific byte order; any other text,
        ' empty included, selects Unspecified. All three buttons are set in every branch, so
        ' exactly one ends checked whatever the form showed before.
        If FIO.s_OpTypeByteOrder = "Intel" Then
            Me.FBO_Unspecified.Checked = False
            Me.FBO_Intel.Checked = True
            Me.FBO_Motorola.Checked = False
        ElseIf FIO.s_OpTypeByteOrder = "Motorola" Then
            Me.FBO_Unspecified.Checked = False
            Me.FBO_Intel.Checked = False
            Me.FBO_Motorola.Checked = True
        Else
            Me.FBO_Unspecified.Checked = True
            Me.FBO_Intel.Checked = False
            Me.FBO_Motorola.Checked = False
        End If
        ' Same three-way rule for the encoding: "ASCII" or "EBCDIC" select their button, anything
        ' else falls to Unspecified, and each branch sets all three.
        If FIO.s_OpTypeEncoding = "ASCII" Then
            Me.FCT_Unspecified.Checked = False
            Me.FCT_ASCII.Checked = True
            Me.FCT_EBCDIC.Checked = False
        ElseIf FIO.s_OpTypeEncoding = "EBCDIC" Then
            Me.FCT_Unspecified.Checked = False
            Me.FCT_ASCII.Checked = False
            Me.FCT_EBCDIC.Checked = True
        Else
            Me.FCT_Unspecified.Checked = True
            Me.FCT_ASCII.Checked = False
            Me.FCT_EBCDIC.Checked = False
        End If
        ' The dimension, size, darkness, confidence, skew, corner and spot values are copied as
        ' text with no check here; a non-numeric value simply appears in its box as stored.
        Me.T_DimMinWidth.Text = FIO.s_DimMinWidth
        Me.T_DimMaxWidth.Text = FIO.s_DimMaxWidth
        Me.T_DimMinHeight.Text = FIO.s_DimMinHeight
        Me.T_DimMaxHeight.Text = FIO.s_DimMaxHeight
        Me.T_PCDimMinWidth.Text = FIO.s_PCDimMinWidth
        Me.T_PCDimMaxWidth.Text = FIO.s_PCDimMaxWidth
        Me.T_PCDimMinHeight.Text = FIO.s_PCDimMinHeight
        Me.T_PCDimMaxHeight.Text = FIO.s_PCDimMaxHeight
        Me.T_DimMaxHeightDelta.Text = FIO.s_DimMaxHeightDelta
        Me.T_DimMaxWidthDelta.Text = FIO.s_DimMaxWidthDelta
        Me.T_CompMinFrontSize.Text = FIO.s_CompMinFrontSize
        Me.T_CompMaxFrontSize.Text = FIO.s_CompMaxFrontSize
        Me.T_CompMinBackSize.Text = FIO.s_CompMinBackSize
        Me.T_CompMaxBackSize.Text = FIO.s_CompMaxBackSize
        Me.T_DarkMinFront.Text = FIO.s_DarkMinFront
        Me.T_DarkMaxFront.Text = FIO.s_DarkMaxFront
        Me.T_DarkMinBack.Text = FIO.s_DarkMinBack
        Me.T_DarkMaxBack.Text = FIO.s_DarkMaxBack
        Me.T_ConfMinAuxOnUs.Text = FIO.s_ConfMinAuxOnUs
        Me.T_ConfMinRoute.Text = FIO.s_ConfMinRoute
        Me.T_ConfMinOnUs.Text = FIO.s_ConfMinOnUs
        Me.T_ConfMinAmount.Text = FIO.s_ConfMinAmount
        Me.T_MinMicrConfidence.Text = FIO.s_MinMicrConfidence
        Me.T_MinRCCThreshold.Text = FIO.s_MinRCCThreshold
        Me.T_FrontSkew.Text = FIO.s_FrontSkew
        Me.T_BackSkew.Text = FIO.s_BackSkew
        Me.T_FTCUpperLeft.Text = FIO.s_FTCUpperLeft
        Me.T_FTCLowerLeft.Text = FIO.s_FTCLowerLeft
        Me.T_FTCUpperRight.Text = FIO.s_FTCUpperRight
        Me.T_FTCLowerRight.Text = FIO.s_FTCLowerRight
        Me.T_BTCUpperLeft.Text = FIO.s_BTCUpperLeft
        Me.T_BTCLowerLeft.Text = FIO.s_BTCLowerLeft
        Me.T_BTCUpperRight.Text = FIO.s_BTCUpperRight
        Me.T_BTCLowerRight.Text = FIO.s_BTCLowerRight
        Me.T_SpotFrontWidth.Text = FIO.s_FrontSpotWidth
        Me.T_SpotFrontHeight.Text = FIO.s_FrontSpotHeight
        Me.T_SpotFrontDensity.Text = FIO.s_FrontSpotDensity
        Me.T_SpotBackWidth.Text = FIO.s_BackSpotWidth
        Me.T_SpotBackHeight.Text = FIO.s_BackSpotHeight
        Me.T_SpotBackDensity.Text = FIO.s_BackSpotDensity
        ' Viewer program paths are kept only in VBG globals; no control on this form shows them.
        VBG.g_strX9Viewer = FIO.s_X9Viewer
        VBG.g_strXMLViewer = FIO.s_XMLViewer
        VBG.g_strTextViewer = FIO.s_txtViewer
        ' From here each flag follows one rule: exact "Yes" checks the box and every other value
        ' clears it, so a missing or misspelled setting loads as off.
        If FIO.s_DepositSlipAsPCSize = "Yes" Then
            Me.B_DepositSlipAsPCSize.Checked = True
        Else
            Me.B_DepositSlipAsPCSize.Checked = False
        End If
        If FIO.s_TestAllItems = "Yes" Then
            Me.B_TestAllItems.Checked = True
        Else
            Me.B_TestAllItems.Checked = False
        End If
        If FIO.s_TestMicrUpsideDown = "Yes" Then
            Me.B_TestMicrUpsideDown.Checked = True
        Else
            Me.B_TestMicrUpsideDown.Checked = False
        End If
        If FIO.s_OpValidEOFB = "Yes" Then
            Me.B_OpValidEOFB.Checked = True
        Else
            Me.B_OpValidEOFB.Checked = False
        End If
        If FIO.s_OpCompG4 = "Yes" Then
            Me.B_OpCompG4.Checked = True
        Else
            Me.B_OpCompG4.Checked = False
        End If
        If FIO.s_OpCompSize = "Yes" Then
            Me.B_OpCompSize.Checked = True
        Else
            Me.B_OpCompSize.Checked = False
        End If
        If FIO.s_OpDimensions = "Yes" Then
            Me.B_OpDimensions.Checked = True
        Else
            Me.B_OpDimensions.Checked = False
        End If
        If FIO.s_OpDecompression = "Yes" Then
            Me.B_OpDecompression.Checked = True
        Else
            Me.B_OpDecompression.Checked = False
        End If
        If FIO.s_OpDarkness = "Yes" Then
            Me.B_OpImageDarkness.Checked = True
        Else
            Me.B_OpImageDarkness.Checked = False
        End If
        If FIO.s_OpSpotNoise = "Yes" Then
            Me.B_OpSpotNoise.Checked = True
        Else
            Me.B_OpSpotNoise.Checked = False
        End If
        If FIO.s_OpImageSkew = "Yes" Then
            Me.B_OpImageSkew.Checked = True
        Else
            Me.B_OpImageSkew.Checked = False
        End If
        If FIO.s_OpCorners = "Yes" Then
            Me.B_OpCorners.Checked = True
        Else
            Me.B_OpCorners.Checked = False
        End If
        If FIO.s_OpMICRMismatch = "Yes" Then
            Me.B_OpMICRMismatch.Checked = True
        Else
            Me.B_OpMICRMismatch.Checked = False
        End If
        If FIO.s_OpIRDMicrMismatch = "Yes" Then
            Me.B_OpIRDMicrMismatch.Checked = True
        Else
            Me.B_OpIRDMicrMismatch.Checked = False
        End If
        If FIO.s_OpResolution = "Yes" Then
            Me.B_OpResolution.Checked = True
        Else
            Me.B_OpResolution.Checked = False
        End If
        If FIO.s_OpBW = "Yes" Then
            Me.B_OpBW.Checked = True
        Else
            Me.B_OpBW.Checked = False
        End If
        If FIO.s_OpMissingImage = "Yes" Then
            Me.B_OpMissingImage.Checked = True
        Else
            Me.B_OpMissingImage.Checked = False
        End If
        If FIO.s_OpNotTIFF = "Yes" Then
            Me.B_OpNotTIFF.Checked = True
        Else
            Me.B_OpNotTIFF.Checked = False
        End If
        If FIO.s_OpWrongDataType = "Yes" Then
            Me.B_OpWrongDataType.Checked = True
        Else
            Me.B_OpWrongDataType.Checked = False
        End If
        If FIO.s_OpDataMismatch = "Yes" Then
            Me.B_OpDataMismatch.Checked = True
        Else
            Me.B_OpDataMismatch.Checked = False
        End If
        If FIO.s_OpOrientation = "Yes" Then
            Me.B_OpOrientation.Checked = True
        Else
            Me.B_OpOrientation.Checked = False
        End If
        If FIO.s_OpMultipleStrips = "Yes" Then
            Me.B_OpMultipleStrips.Checked = True
        Else
            Me.B_OpMultipleStrips.Checked = False
        End If
        If FIO.s_OpX937Format = "Yes" Then
            Me.B_OpX937Format.Checked = True
        Else
            Me.B_OpX937Format.Checked = False
        End If
        If FIO.s_OpRes200dpi = "Yes" Then
            Me.B_OpRes200dpi.Checked = True
        Else
            Me.B_OpRes200dpi.Checked = False
        End If
        If FIO.s_OpFillOrder = "Yes" Then
            Me.B_OpFillOrder.Checked = True
        Else
            Me.B_OpFillOrder.Checked = False
        End If
        If FIO.s_OpPhotoInterp = "Yes" Then
            Me.B_OpPhotoInterp.Checked = True
        Else
            Me.B_OpPhotoInterp.Checked = False
        End If
        If FIO.s_OpEndianDir = "Yes" Then
            Me.B_OpEndianDir.Checked = True
        Else
            Me.B_OpEndianDir.Checked = False
        End If
        If FIO.s_OpMissingTags = "Yes" Then
            Me.B_OpMissingTags.Checked = True
        Else
            Me.B_OpMissingTags.Checked = False
        End If
        If FIO.s_OPTIFFOptions = "Yes" Then
            Me.B_OPTIFFOptions.Checked = True
        Else
            Me.B_OPTIFFOptions.Checked = False
        End If
        If FIO.s_OpSubFile = "Yes" Then
            Me.B_OpSubFile.Checked = True
        Else
            Me.B_OpSubFile.Checked = False
        End If
        If FIO.s_OpPrivateTags = "Yes" Then
            Me.B_OpPrivateTags.Checked = True
        Else
            Me.B_OpPrivateTags.Checked = False
        End If
        If FIO.s_OpPrintReady = "Yes" Then
            Me.B_OpPrintReady.Checked = True
        Else
            Me.B_OpPrintReady.Checked = False
        End If
        If FIO.s_OpBalance = "Yes" Then
            Me.B_OpBalance.Checked = True
        Else
            Me.B_OpBalance.Checked = False
        End If
        If FIO.s_OpType = "Yes" Then
            Me.B_OpType.Checked = True
        Else
            Me.B_OpType.Checked = False
        End If
        If FIO.s_OpBadChars = "Yes" Then
            Me.B_OpBadChars.Checked = True
        Else
            Me.B_OpBadChars.Checked = False
        End If
        ' The open-analysis option uses the same "Yes" rule even though its control carries the
        ' CB_ prefix instead of B_.
        If FIO.s_CB_OpenAnalysis = "Yes" Then
            Me.CB_OpenAnalysis.Checked = True
        Else
            Me.CB_OpenAnalysis.Checked = False
        End If
        ' The TIFF corrector paths and the analyzer format are plain text and go straight into
        ' their controls.
        Me.T_TIFFCorrectorSource.Text = FIO.s_T_TIFFCorrectorSource
        Me.T_TIFFCorrectorDest.Text = FIO.s_T_TIFFCorrectorDest
        Me.C_AnalyzerICLFormat.Text = FIO.s_C_AnalyzerICLFormat
        If FIO.s_ConvertImages = "Yes" Then
            Me.B_ConvertImages.Checked = True
        Else
            Me.B_ConvertImages.Checked = False
        End If
        If FIO.s_RepairImages = "Yes" Then
            Me.B_RepairImages.Checked = True
        Else
            Me.B_RepairImages.Checked = False
        End If
        If FIO.s_TIFFCorrectSingleFile = "Yes" Then
            Me.B_TIFFCorrectSingleFile.Checked = True
        Else
            Me.B_TIFFCorrectSingleFile.Checked = False
        End If
        If FIO.s_TIFFCorrectRepairImages = "Yes" Then
            Me.B_TIFFCorrectRepairImages.Checked = True
        Else
            Me.B_TIFFCorrectRepairImages.Checked = False
        End If
        ' REM The following code is so the globals are initialized
        ' REM and are only called when the program is being initialized
        Call nInitObjectRec61and68Settings()
        ' The threshold is read back from the box filled earlier in this method rather than from
        ' FIO.s_RepairThreshold, so x9qobj receives exactly what the form shows. Only format and
        ' overflow errors are caught here; any other exception type leaves the method.
        Try
            ' Convert.ToInt32 accepts surrounding spaces and a sign, so " 8 " gives 8 and "-3"
            ' gives -3. Empty text or a decimal such as "6.5" throws FormatException, a number
            ' outside the Int32 range OverflowException, and the threshold falls back to 6.
            x9qobj.RepairThreshold = Convert.ToInt32(Me.T_RepairThresh.Text)
        Catch FormatEx As System.Exception When TypeOf FormatEx Is System.FormatException OrElse TypeOf FormatEx Is System.OverflowException
            ' handle the bad format exception by providing a default value
            x9qobj.RepairThreshold = 6
        End Try
        Try
            ' This follows the same rule as the threshold. "abc", "", "1.5e5" or a value too large
            ' for Int32 give the default of 140000.
            x9qobj.MaxImageSize = Convert.ToInt32(Me.T_MaxImageSize.Text)
        Catch FormatEx As System.Exception When TypeOf FormatEx Is System.FormatException OrElse TypeOf FormatEx Is System.OverflowException
            ' handle the bad format exception by providing a default value
            x9qobj.MaxImageSize = 140000
        End Try
        ' These assignments depend on the VBG paths and the destination text box set earlier in
        ' this method; moving them above those lines would pass the previous values to x9qobj.
        x9qobj.WorkingDirectory = VBG.g_ax9workingDir
        x9qobj.DestinationFile = Me.T_CorrectorDest.Text
        x9qobj.PickFile = VBG.g_PickFile
        x9qobj.AnalysisFile = VBG.g_AnalysisFile
        x9qobj.ReportFile = VBG.g_ReportFile
        ' The auxiliary file is set to empty on every GUI load, whereas F_LoadSettingsToCLM copies
        ' FIO.s_AuxFileName into CLM.
        x9qobj.AuxillaryFile = ""

        ' This method returns True in every case, so a caller cannot detect failure from the
        ' result. Errors other than the caught number parse errors arrive only as exceptions.
        Return True
    End Function

	''' <summary>
	''' Load settings to a class module
	''' </summary>
	Public Function F_LoadSettingsToCLM() As Boolean

		' Mirrors the GUI loader but writes only to CLM fields and touches no control, VBG global
		' or x9qobj. It also reads FIO.s_AuxFileName and FIO.s_ConvertNonABAtoCredit, which the
		' GUI loader never reads, and it keeps s_ReturnCodeData, which the GUI loader leaves out
		' of the status box.
		CLM.cl_T_FileName = FIO.s_FileName
		CLM.cl_T_AuxFileName = FIO.s_AuxFileName
		' CLM names the working directory as its source directory; both come from
		' FIO.s_WorkingDirectory.
		CLM.cl_T_SourceDir = FIO.s_WorkingDirectory
		CLM.cl_T_ResultsDir = FIO.s_ResultsDirectory
		CLM.cl_T_DestinationFileName = FIO.s_DestinationFile
		CLM.cl_T_SourceConvertToUCD = FIO.s_SourceConvertToUCD
		CLM.cl_T_DestinationConvertToUCD = FIO.s_DestinationConvertToUCD
		CLM.cl_T_ReportFileName = FIO.s_ReportFile
		CLM.cl_T_PickFileName = FIO.s_PickFile
		CLM.cl_T_AnalysisFileName = FIO.s_AnalysisFile
		' The return-code text is kept here as stored, while the GUI loader leaves the status box
		' empty.
		CLM.cl_T_ReturnCodeData = FIO.s_ReturnCodeData
		CLM.cl_T_SourceRec61Version = FIO.s_SourceRec61Version
		CLM.cl_T_DestRec61Version = FIO.s_DestRec61Version
		CLM.cl_T_SourceRec68Version = FIO.s_SourceRec68Version
		CLM.cl_T_DestRec68Version = FIO.s_DestRec68Version
		CLM.cl_C_Encoding = FIO.s_Encoding
		CLM.cl_C_ByteOrder = FIO.s_ByteOrder
		CLM.cl_C_TIFFByteOrder = FIO.s_TIFFByteOrder
		' Byte order and encoding types are stored as raw text, not collapsed to three choices, so
		' a value other than "Intel", "Motorola", "ASCII" or "EBCDIC" reaches CLM unchanged, where
		' the GUI would show Unspecified.
		CLM.cl_C_OpTypeByteOrder = FIO.s_OpTypeByteOrder
		CLM.cl_C_OpTypeEncoding = FIO.s_OpTypeEncoding
		' Both repair values stay strings here and are not parsed, so a bad value such as "abc"
		' reaches CLM as is rather than becoming 6 or 140000 as on the GUI path.
		CLM.cl_T_RepairMaxImageSize = FIO.s_RepairMaxImageSize
		CLM.cl_T_RepairThreshold = FIO.s_RepairThreshold
		' Each flag below becomes True only when FIO holds exactly "Yes"; any other text, empty
		' included, gives False.
		If FIO.s_DepositSlipAsPCSize = "Yes" Then
			CLM.cl_B_DepositSlipAsPCSize = True
		Else
			CLM.cl_B_DepositSlipAsPCSize = False
		End If
		If FIO.s_TestAllItems = "Yes" Then
			CLM.cl_B_TestAllItems = True
		Else
			CLM.cl_B_TestAllItems = False
		End If
		If FIO.s_TestMicrUpsideDown = "Yes" Then
			CLM.cl_B_TestMicrUpsideDown = True
		Else
			CLM.cl_B_TestMicrUpsideDown = False
		End If
		If FIO.s_OpValidEOFB = "Yes" Then
			CLM.cl_B_OpValidEOFB = True
		Else
			CLM.cl_B_OpValidEOFB = False
		End If
		If FIO.s_OpCompG4 = "Yes" Then
			CLM.cl_B_OpCompG4 = True
		Else
			CLM.cl_B_OpCompG4 = False
		End If
		If FIO.s_OpCompSize = "Yes" Then
			CLM.cl_B_OpCompSize = True
		Else
			CLM.cl_B_OpCompSize = False
		End If

		If FIO.s_OpDimensions = "Yes" Then
			CLM.cl_B_OpDimensions = True
		Else
			CLM.cl_B_OpDimensions = False
		End If
		If FIO.s_OpDecompression = "Yes" Then
			CLM.cl_B_OpDecompression = True
		Else
			CLM.cl_B_OpDecompression = False
		End If
		If FIO.s_OpDarkness = "Yes" Then
			CLM.cl_B_OpDarkness = True
		Else
			CLM.cl_B_OpDarkness = False
		End If
		If FIO.s_OpSpotNoise = "Yes" Then
			CLM.cl_B_OpSpotNoise = True
		Else
			CLM.cl_B_OpSpotNoise = False
		End If
		If FIO.s_OpImageSkew = "Yes" Then
			CLM.cl_B_OpImageSkew = True
		Else
			CLM.cl_B_OpImageSkew = False
		End If
		If FIO.s_OpCorners = "Yes" Then
			CLM.cl_B_OpCorners = True
		Else
			CLM.cl_B_OpCorners = False
		End If
		If FIO.s_OpMICRMismatch = "Yes" Then
			CLM.cl_B_OpMICRMismatch = True
		Else
			CLM.cl_B_OpMICRMismatch = False
		End If
		If FIO.s_OpIRDMicrMismatch = "Yes" Then
			CLM.cl_B_OpIRDMicrMismatch = True
		Else
			CLM.cl_B_OpIRDMicrMismatch = False
		End If
		If FIO.s_OpResolution = "Yes" Then
			CLM.cl_B_OpResolution = True
		Else
			CLM.cl_B_OpResolution = False
		End If
		If FIO.s_OpBW = "Yes" Then
			CLM.cl_B_OpBW = True
		Else
			CLM.cl_B_OpBW = False
		End If

		If FIO.s_OpRes200dpi = "Yes" Then
			CLM.cl_B_OpRes200dpi = True
		Else
			CLM.cl_B_OpRes200dpi = False
		End If
		If FIO.s_OpFillOrder = "Yes" Then
			CLM.cl_B_OpFillOrder = True
		Else
			CLM.cl_B_OpFillOrder = False
		End If
		If FIO.s_OpPhotoInterp = "Yes" Then
			CLM.cl_B_OpPhotoInterp = True
		Else
			CLM.cl_B_OpPhotoInterp = False
		End If
		If FIO.s_OpEndianDir = "Yes" Then
			CLM.cl_B_OpEndianDir = True
		Else
			CLM.cl_B_OpEndianDir = False
		End If
		If FIO.s_OpMissingTags = "Yes" Then
			CLM.cl_B_OpMissingTags = True
		Else
			CLM.cl_B_OpMissingTags = False
		End If
		If FIO.s_OPTIFFOptions = "Yes" Then
			CLM.cl_B_OPTIFFOptions = True
		Else
			CLM.cl_B_OPTIFFOptions = False
		End If
		If FIO.s_OpSubFile = "Yes" Then
			CLM.cl_B_OpSubFile = True
		Else
			CLM.cl_B_OpSubFile = False
		End If
		If FIO.s_OpPrivateTags = "Yes" Then
			CLM.cl_B_OpPrivateTags = True
		Else
			CLM.cl_B_OpPrivateTags = False
		End If
		' Assigning the comparison directly gives the same result as the If/Else blocks around it:
		' True on an exact "Yes", False otherwise.
		CLM.cl_B_OpMissingImage = (FIO.s_OpMissingImage = "Yes")
		CLM.cl_B_OpNotTIFF = (FIO.s_OpNotTIFF = "Yes")
		CLM.cl_B_OpWrongDataType = (FIO.s_OpWrongDataType = "Yes")
		CLM.cl_B_OpDataMismatch = (FIO.s_OpDataMismatch = "Yes")
		CLM.cl_B_OpOrientation = (FIO.s_OpOrientation = "Yes")
		CLM.cl_B_OpMultipleStrips = (FIO.s_OpMultipleStrips = "Yes")
		CLM.cl_B_OpX937Format = (FIO.s_OpX937Format = "Yes")
		If FIO.s_OpPrintReady = "Yes" Then
			CLM.cl_B_OpPrintReady = True
		Else
			CLM.cl_B_OpPrintReady = False
		End If
		If FIO.s_OpBalance = "Yes" Then
			CLM.cl_B_OpBalance = True
		Else
			CLM.cl_B_OpBalance = False
		End If
		If FIO.s_OpType = "Yes" Then
			CLM.cl_B_OpType = True
		Else
			CLM.cl_B_OpType = False
		End If
		If FIO.s_OpBadChars = "Yes" Then
			CLM.cl_B_OpBadChars = True
		Else
			CLM.cl_B_OpBadChars = False
		End If
		If FIO.s_CB_OpenAnalysis = "Yes" Then
			CLM.cl_CB_OpenAnalysis = True
		Else
			CLM.cl_CB_OpenAnalysis = False
		End If
		' The TIFF corrector paths and analyzer format are copied as plain text, as in the GUI
		' loader.
		CLM.cl_T_TIFFCorrectorSource = FIO.s_T_TIFFCorrectorSource
		CLM.cl_T_TIFFCorrectorDest = FIO.s_T_TIFFCorrectorDest
		CLM.cl_C_AnalyzerICLFormat = FIO.s_C_AnalyzerICLFormat
		If FIO.s_ConvertImages = "Yes" Then
			CLM.cl_B_ConvertImages = True
		Else
			CLM.cl_B_ConvertImages = False
		End If
		If FIO.s_RepairImages = "Yes" Then
			CLM.cl_B_RepairImages = True
		Else
			CLM.cl_B_RepairImages = False
		End If
		If FIO.s_TIFFCorrectSingleFile = "Yes" Then
			CLM.cl_B_TIFFCorrectSingleFile = True
		Else
			CLM.cl_B_TIFFCorrectSingleFile = False
		End If
		If FIO.s_TIFFCorrectRepairImages = "Yes" Then
			CLM.cl_B_TIFFCorrectRepairImages = True
		Else
			CLM.cl_B_TIFFCorrectRepairImages = False
		End If

		' The non-ABA-to-credit flag is loaded only into CLM; the GUI loader has no matching
		' control assignment.
		If FIO.s_ConvertNonABAtoCredit = "Yes" Then
			CLM.cl_B_ConvertNonABAtoCredit = True
		Else
			CLM.cl_B_ConvertNonABAtoCredit = False
		End If
		' Like the GUI loader, this always returns True; a failure can only surface as an
		' exception.
		Return True
	End Function

#End Region


    ''' <summary>
    ''' Reparses the whole box text on every change and pushes the result to x9qobj at once. Typing
    ''' "12" sets the threshold to 1 and then 12; clearing the box sets 6, since empty text fails to
    ''' parse.
    ''' </summary>
    Private Sub T_RepairThresh_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim bstring As String
        Dim nValue As Integer
        bstring = Me.T_RepairThresh.Text
        ' Only format and overflow errors fall back to the default; other exception types are not
        ' caught here.
        Try
            nValue = Convert.ToInt32(bstring)
        Catch FormatEx As System.Exception When TypeOf FormatEx Is System.FormatException OrElse TypeOf FormatEx Is System.OverflowException
            ' handle the bad format or too large number by providing a default value
            nValue = 6
        End Try
        ' Placed after the Try so it runs for both a parsed value and the fallback, and the
        ' threshold is updated on every change.
        x9qobj.RepairThreshold = nValue
    End Sub

    ''' <summary>
    ''' Same pattern for the maximum image size with a fallback of 140000. Typing "150000" one digit
    ''' at a time sends 1, 15, 150, 1500 and 15000 to x9qobj before the final value arrives, and a
    ''' lone "-" sends 140000.
    ''' </summary>
    Private Sub T_MaxImageSize_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim bstring As String
        Dim nValue As Integer
        bstring = Me.T_MaxImageSize.Text
        Try
            nValue = Convert.ToInt32(bstring)
        Catch FormatEx As System.Exception When TypeOf FormatEx Is System.FormatException OrElse TypeOf FormatEx Is System.OverflowException
            ' handle the bad format or too large number by providing a default value
            nValue = 140000
        End Try
        ' Runs after either branch, so x9qobj always holds a value derived from the current box
        ' text.
        x9qobj.MaxImageSize = nValue
    End Sub
End Class
