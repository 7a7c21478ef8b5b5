' Runs the X9.37 qualification test on the file named in T_Filename when the Qualify button is
' clicked, or runs the bad-character scan instead when B_OpBadChars is checked. The steps run in a
' fixed order. First it checks the file name, other activity, license tiers and option
' dependencies. Then it prepares the working and results folders, parses every threshold text box,
' and pushes those values into the shared x9qobj. It then makes one blocking library call while a
' progress dialog is shown. The result code, non-conforming count and report text left by that
' call choose the status colours and message boxes, and the g_nActive* globals record the outcome
' for the rest of the form.
Option Strict Off
Option Explicit On

Imports MelsaRia.X9Lib
Imports System.IO

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Any check or parse failure leaves through Exit Sub before the library run starts. From the
    ''' point where the buttons are disabled onward there is no Exit Sub, so the buttons are
    ''' re-enabled and g_nActiveOperation is reset at the end.
    ''' </summary>
    Private Sub QualifierGo_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles QualifierGo.Click
        ' Holds the numeric code returned by the library call. 0 means pass. 24, 152, 156 and 161
        ' get their own handling below. Any other code is turned into text through
        ' x9qobj.GetMessage.
        Dim X9QualifierResult As Integer

        Dim ReportStatusText As String
        ' Passed to SetTIFFTagTests and then on to TestExchangeReadyEx as the TIFF tag test
        ' selection.
        Dim nTIFFTagTestFlags As Integer = 0
        ' A bitmask of image QA options. Each checked option adds a distinct power of two, so
        ' adding the values gives the same result as OR-ing them.
        Dim nLogProblems As Integer = 0
        ' Set to 0 before the run. The code after TestExchangeReadyEx reads it as that call's
        ' count of non-conforming items. In bad-character mode it stays 0.
        Dim nNonConformingCount As Integer
        Dim nSuspectCount As Integer = 0
        ' Starts empty and is shown in the result message boxes. In bad-character mode nothing
        ' passes it to the library, so it is still empty there.
        Dim sReportText As String
        Dim dMinRCCThreshold As Double
        Dim dMinMicrConfidence As Double
        Dim dFrontSkew As Double
        Dim dBackSkew As Double
        Dim dFTCUpperLeft As Double
        Dim dFTCUpperRight As Double
        Dim dFTCLowerLeft As Double
        Dim dFTCLowerRight As Double
        Dim dBTCUpperLeft As Double
        Dim dBTCUpperRight As Double
        Dim dBTCLowerLeft As Double
        Dim dBTCLowerRight As Double
        Dim dFrontWidth As Double
        Dim dFrontHeight As Double
        Dim dFrontMaxWidth As Double
        Dim dFrontMaxHeight As Double
        Dim dWidthDelta As Double
        Dim dHeightDelta As Double
        Dim dConfMinAuxOnUs As Double
        Dim dConfMinOnUs As Double
        Dim dConfMinAmount As Double
        Dim dConfMinRoute As Double
        Dim dFrontMinLightness As Double
        Dim dBackMinLightness As Double
        Dim dFrontMaxLightness As Double
        Dim dBackMaxLightness As Double
        Dim nSpotWidth As Integer
        Dim nSpotHeight As Integer
        Dim nSpotDensity As Integer
        Dim nBackSpotWidth As Integer
        Dim nBackSpotHeight As Integer
        Dim nBackSpotDensity As Integer
        Dim nMinFrontCompSize As Integer
        Dim nMaxFrontCompSize As Integer
        Dim nMinRearCompSize As Integer
        Dim nMaxRearCompSize As Integer

        Dim dMinPCWidth As Double
        Dim dMinPCHeight As Double
        Dim dMaxPCWidth As Double
        Dim dMaxPCHeight As Double

        Dim nFileByteOrder As Integer
        Dim nFileCharacterType As Integer

        nLogProblems = 0
        nNonConformingCount = 0

        sReportText = ""

        'default values in case they're not currently visible to the user
        dFrontSkew = 10.0
        dBackSkew = 10.0
        ' The torn-corner, skew and spot values below are fallbacks. Each one is overwritten when
        ' its text box parses successfully further down.
        dFTCLowerLeft = 1.0
        dFTCUpperLeft = 1.0
        dFTCLowerRight = 1.0
        dFTCUpperRight = 1.0
        dBTCLowerLeft = 1.0
        dBTCUpperLeft = 1.0
        dBTCLowerRight = 1.0
        dBTCUpperRight = 1.0

        nSpotWidth = 3
        nSpotHeight = 3
        nSpotDensity = 500

        nBackSpotWidth = 3
        nBackSpotHeight = 3
        nBackSpotDensity = 500


        ' With no file selected, every g_nActive* result global and the status box are reset, so
        ' the form shows no stale result from an earlier run.
        If T_Filename.Text.Length = 0 Then

            MessageBox.Show("An input file has not been selected", "X9.37 QA Test")
            g_nActiveQualifierResult = 0
            g_nActiveCorrectorResult = CORRECT_NONE
            g_nActiveCorrectTIFFResult = 0
            g_nActiveConversionResult = 0
            g_nActiveAnalysisResult = 0
            Me.T_QualifierStatus.Text = ""
            Me.T_QualifierStatus.BackColor = System.Drawing.Color.White
            Me.T_QualifierStatus.ForeColor = System.Drawing.Color.Black
            g_nActiveOperation = ACT_NONE
            Exit Sub
        End If

        ' A result above zero stops the run before anything else is changed. The file is not added
        ' to the recent list, and no option is sent to x9qobj.
        If CheckForActivity("X9.37 QA Test") > 0 Then
            Exit Sub
        End If

        ' The file is added to the recent list only after the empty-name and activity checks. A
        ' run later refused for licensing or options still leaves it in the list.
        addToRecentFileList(T_Filename.Text)

        g_nActiveOperation = ACT_NONE
        ' Resets the library's progress status to 0 so that the dialog does not start from the
        ' last run's value.
        x9qobj.ProgressStatus = CType(0, X9ProgressStatus)


        ' The license flag is compared against rising thresholds: 2 for decompression, 4 for the
        ' image QA options and 16 for MICR match. For example, a flag of 8 passes the first two
        ' checks but is refused here if MICR match is checked.
        If g_nAMPLibLicenseFlag < 2 And B_OpDecompression.Checked Then

            'Else put up an error message
            ReportStatusText = String.Format("This computer is not licensed for AMPLib functions. Please contact Example Imaging sales for additional licenses or turn off the Decompression option in the Test Selection tab and try again.")
            MessageBox.Show(ReportStatusText, "X9.37 QA Test", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        If g_nAMPLibLicenseFlag < 4 And (B_OpImageDarkness.Checked Or B_OpSpotNoise.Checked Or B_OpImageSkew.Checked Or B_OpCorners.Checked) Then

            'Else put up an error message
            ReportStatusText = String.Format("This computer is not licensed for image QA AMPLib functions. Please contact Example Imaging sales for additional licenses.")
            MessageBox.Show(ReportStatusText, "X9.37 QA Test", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        If g_nAMPLibLicenseFlag < 16 And B_OpMICRMismatch.Checked Then

            'Else put up an error message
            ReportStatusText = String.Format("This computer is not licensed for AMPLib MICR testing. Please contact Example Imaging sales for additional licenses or turn off the MICR Match option in the Test Selection tab and try again.")
            MessageBox.Show(ReportStatusText, "X9.37 QA Test", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ' After licensing passes, MICR match and each image QA option (darkness, spot noise, skew
        ' and corners) require Decompression to be checked. Only the first failing check shows its
        ' message.
        If B_OpMICRMismatch.Checked And Not (B_OpDecompression.Checked) Then

            'Else put up an error message
            ReportStatusText = String.Format("Decompression must be selected to activate MICR Match testing. Click on Decompression in the Test Selection tab and try again.")
            MessageBox.Show(ReportStatusText, "X9.37 QA Test", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
            Exit Sub
        End If


        If B_OpImageDarkness.Checked And Not (B_OpDecompression.Checked) Then

            'Else put up an error message
            ReportStatusText = String.Format("Decompression must be selected to activate darkness IQA testing. Click on Decompression in the Test Selection tab and try again.")
            MessageBox.Show(ReportStatusText, "X9.37 QA Test", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        If B_OpSpotNoise.Checked And Not (B_OpDecompression.Checked) Then

            'Else put up an error message
            ReportStatusText = String.Format("Decompression must be selected to activate spot noise IQA testing. Click on Decompression in the Test Selection tab and try again.")
            MessageBox.Show(ReportStatusText, "X9.37 QA Test", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        If B_OpImageSkew.Checked And Not (B_OpDecompression.Checked) Then

            'Else put up an error message
            ReportStatusText = String.Format("Decompression must be selected to activate image skew IQA testing. Click on Decompression in the Test Selection tab and try again.")
            MessageBox.Show(ReportStatusText, "X9.37 QA Test", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        If B_OpCorners.Checked And Not (B_OpDecompression.Checked) Then

            'Else put up an error message
            ReportStatusText = String.Format("Decompression must be selected to activate turned corner IQA testing. Click on Decompression in the Test Selection tab and try again.")
            MessageBox.Show(ReportStatusText, "X9.37 QA Test", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ' if no working directory is specified, create a .\images subfolder to work in
        If VBG.g_ax9workingDir.Length = 0 Then
            ' When no working directory is set, one is derived from the input file's folder. An
            ' input in folder D gives D\Images. The value is stored in the global, so later runs
            ' reuse it.
            VBG.g_ax9workingDir = Path.GetDirectoryName(T_Filename.Text) + "\Images"
        End If
        Dim ax9workingDir As String
        ax9workingDir = VBG.g_ax9workingDir
        If ax9workingDir.Length > 0 Then
            If Directory.Exists(ax9workingDir) = False Then
                Try
                    ' If creating the folder fails, the run stops with a message pointing to the
                    ' Files Setup tab.
                    Directory.CreateDirectory(ax9workingDir)
                Catch
                    ReportStatusText = String.Format("The working directory specified does not exist. Reenter a new value in the Files Setup tab and try again.")
                    MessageBox.Show(ReportStatusText, "X9.37 QA Test", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                    Exit Sub
                End Try
            End If
        End If


        ' if no results directory is specified, create a .\results subfolder to work in
        If VBG.g_ax9resultsDir.Length = 0 Then
            ' Derived the same way as the working directory, giving D\Results for an input in
            ' folder D.
            VBG.g_ax9resultsDir = Path.GetDirectoryName(T_Filename.Text) + "\Results"
        End If
        If VBG.g_ax9resultsDir.Length > 0 Then
            Dim resultsdir As String
            resultsdir = VBG.g_ax9resultsDir
            If Directory.Exists(resultsdir) = False Then
                Try
                    Directory.CreateDirectory(resultsdir)
                Catch
                    ReportStatusText = String.Format("The results directory specified does not exist. Reenter a new value in the Files Setup tab and try again.")
                    MessageBox.Show(ReportStatusText, "X9.37 QA Test", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                    Exit Sub
                End Try
            End If
            ' deletes an existing irf file from a previous run of this same X9 input file
            Dim f As String
            Dim fDir As String
            fDir = VBG.g_ax9resultsDir
            f = System.IO.Path.GetFileName(Me.T_Filename.Text)
            ' The XML result from an earlier run of the same input is its file name plus ".xml" in
            ' the results folder, so "a.x9" maps to "a.x9.xml". A failed delete is ignored and the
            ' run continues.
            f = System.IO.Path.Combine(fDir, f) + ".xml"
            If System.IO.File.Exists(f) = True Then

                Try
                    System.IO.File.Delete(f)
                Catch
                End Try
            End If
        End If

        'update the test status area and initialize the non-conforming count 
        ReportStatusText = "Analyzing X9.37 File ..."
        T_QualifierStatus.Text = ReportStatusText
        T_QualifierStatus.BackColor = System.Drawing.Color.White
        T_QualifierStatus.ForeColor = System.Drawing.Color.Black
        ' Cleared before any parsing, so a run that stops on a bad parameter leaves a last count
        ' of 0.
        g_nLastNonConformingCount = 0

        Dim nPCTreatedAsDep As Integer
        If B_DepositSlipAsPCSize.Checked = True Then
            ' Converted to the 1 or 0 integer that x9qobj.DepositSlipAsPCSize takes.
            nPCTreatedAsDep = 1
        Else
            nPCTreatedAsDep = 0
        End If

        ' set the Test All items option, ShortCircuittExchange, thumbprint and TIFF Tag testing options

        If B_TestAllItems.Checked = True Then
            ' These enable flags go straight to x9qobj before the parameters are parsed. A later
            ' parse failure therefore still leaves them set for the next run.
            x9qobj.EnableTestAllItems = True
        Else
            x9qobj.EnableTestAllItems = False
        End If

        If B_TestMicrUpsideDown.Checked = True Then
            x9qobj.EnableTestMicrUpsideDown = True
        Else
            x9qobj.EnableTestMicrUpsideDown = False
        End If

        SetTIFFTagTests(nTIFFTagTestFlags)

        ' Worked example: spot noise and corners checked gives 512 + 1024 = 1536, and adding skew
        ' gives 1792.
        If B_OpSpotNoise.Checked Then nLogProblems += &H200  '(512)
        If B_OpImageSkew.Checked Then nLogProblems += &H100   '(256)
        If B_OpCorners.Checked Then nLogProblems += &H400   '(1024)

        ' The value set here can still be overridden to False further down, when the MICR
        ' confidence is 0 and the not-originally-paper threshold is above 50.
        If B_OpIRDMicrMismatch.Checked = True Then
            x9qobj.EnableIRDMicrMatch = True
        Else
            x9qobj.EnableIRDMicrMatch = False
        End If


        If T_MinRCCThreshold.Enabled = True And dMinMicrConfidence = 0.0 Then
            Try
                dMinRCCThreshold = Convert.ToDouble(T_MinRCCThreshold.Text)
            Catch ex As FormatException
                dMinRCCThreshold = 0.0
            End Try
        Else
            dMinRCCThreshold = 0.0
        End If

        Try
            dFrontWidth = Convert.ToDouble(T_DimMinWidth.Text)
            dFrontMaxWidth = Convert.ToDouble(T_DimMaxWidth.Text)
            dFrontHeight = Convert.ToDouble(T_DimMinHeight.Text)
            dFrontMaxHeight = Convert.ToDouble(T_DimMaxHeight.Text)
            dMinPCWidth = Convert.ToDouble(T_PCDimMinWidth.Text)
            dMaxPCWidth = Convert.ToDouble(T_PCDimMaxWidth.Text)
            dMinPCHeight = Convert.ToDouble(T_PCDimMinHeight.Text)
            dMaxPCHeight = Convert.ToDouble(T_PCDimMaxHeight.Text)
            dHeightDelta = Convert.ToDouble(T_DimMaxHeightDelta.Text)
            dWidthDelta = Convert.ToDouble(T_DimMaxWidthDelta.Text)

        Catch ex As FormatException

            ReportStatusText = "Test File image dimension parameter error"
            T_QualifierStatus.Text = ReportStatusText
            ReportStatusText = String.Format("There was a problem reading one of the image dimension parameters.")
            MessageBox.Show(ReportStatusText, "X9.37 QA Test")
            Exit Sub
        End Try

        Try
            ' The compression sizes are parsed as integers, so a decimal entry such as "12.5"
            ' raises a FormatException and stops the run.
            nMinFrontCompSize = Convert.ToInt32(T_CompMinFrontSize.Text)
            nMaxFrontCompSize = Convert.ToInt32(T_CompMaxFrontSize.Text)
            nMinRearCompSize = Convert.ToInt32(T_CompMinBackSize.Text)
            nMaxRearCompSize = Convert.ToInt32(T_CompMaxBackSize.Text)

        Catch ex As FormatException

            ReportStatusText = "Test File image compression parameter error"
            T_QualifierStatus.Text = ReportStatusText
            ReportStatusText = String.Format("There was a problem reading one of the image compression parameters.")
            MessageBox.Show(ReportStatusText, "X9.37 QA Test")
            Exit Sub
        End Try

        Try
            dFrontMinLightness = Convert.ToDouble(T_DarkMinFront.Text)
            dFrontMaxLightness = Convert.ToDouble(T_DarkMaxFront.Text)
            dBackMinLightness = Convert.ToDouble(T_DarkMinBack.Text)
            dBackMaxLightness = Convert.ToDouble(T_DarkMaxBack.Text)

        Catch ex As FormatException

            ReportStatusText = "Test File image darkness parameter error"
            T_QualifierStatus.Text = ReportStatusText
            ReportStatusText = String.Format("There was a problem reading one of the image darkness parameters.")
            MessageBox.Show(ReportStatusText, "X9.37 QA Test")
            Exit Sub
        End Try

        Try
            dConfMinAuxOnUs = Convert.ToDouble(T_ConfMinAuxOnUs.Text)
            dConfMinRoute = Convert.ToDouble(T_ConfMinRoute.Text)
            dConfMinOnUs = Convert.ToDouble(T_ConfMinOnUs.Text)
            dConfMinAmount = Convert.ToDouble(T_ConfMinAmount.Text)

        Catch ex As FormatException

            ReportStatusText = "Test File MICR match confidence parameter error"
            T_QualifierStatus.Text = ReportStatusText
            ReportStatusText = String.Format("There was a problem reading one of the MICR match confidence parameters.")
            MessageBox.Show(ReportStatusText, "X9.37 QA Test")
            Exit Sub
        End Try

        Try
            ' Parsed as a double here, but handed to the library as an integer below.
            dMinMicrConfidence = Convert.ToDouble(T_MinMicrConfidence.Text)

        Catch ex As FormatException

            ReportStatusText = "Test File MICR read confidence parameter error"
            T_QualifierStatus.Text = ReportStatusText
            ReportStatusText = String.Format("There was a problem reading the MICR read confidence parameter.")
            MessageBox.Show(ReportStatusText, "X9.37 QA Test")
            Exit Sub
        End Try

        Try
            ' This parse runs whatever the result of the conditional read above. A non-numeric
            ' entry here stops the run.
            dMinRCCThreshold = Convert.ToDouble(T_MinRCCThreshold.Text)

        Catch ex As FormatException

            ReportStatusText = "Test File Not Originally Paper MICR read threshold parameter error"
            T_QualifierStatus.Text = ReportStatusText
            ReportStatusText = String.Format("There was a problem reading the MICR Not Originally Paper threshold parameter.")
            MessageBox.Show(ReportStatusText, "X9.37 QA Test")
            Exit Sub
        End Try

        Try
            ' On success, the entered values replace the 10.0 default skew values set at the
            ' start.
            dFrontSkew = Convert.ToDouble(T_FrontSkew.Text)
            dBackSkew = Convert.ToDouble(T_BackSkew.Text)

        Catch ex As FormatException

            ReportStatusText = "Test File image skew parameter error"
            T_QualifierStatus.Text = ReportStatusText
            ReportStatusText = String.Format("There was a problem reading one of the image skew parameters.")
            MessageBox.Show(ReportStatusText, "X9.37 QA Test")
            Exit Sub
        End Try

        Try
            dFTCUpperLeft = Convert.ToDouble(T_FTCUpperLeft.Text)
            dFTCLowerLeft = Convert.ToDouble(T_FTCLowerLeft.Text)
            dFTCUpperRight = Convert.ToDouble(T_FTCUpperRight.Text)
            dFTCLowerRight = Convert.ToDouble(T_FTCLowerRight.Text)

        Catch ex As FormatException

            ReportStatusText = "Test File front image torn corner parameter error"
            T_QualifierStatus.Text = ReportStatusText
            ReportStatusText = String.Format("There was a problem reading one of the front torn corner parameters.")
            MessageBox.Show(ReportStatusText, "X9.37 QA Test")
            Exit Sub
        End Try

        Try
            dBTCUpperLeft = Convert.ToDouble(T_BTCUpperLeft.Text)
            dBTCLowerLeft = Convert.ToDouble(T_BTCLowerLeft.Text)
            dBTCUpperRight = Convert.ToDouble(T_BTCUpperRight.Text)
            dBTCLowerRight = Convert.ToDouble(T_BTCLowerRight.Text)

        Catch ex As FormatException

            ReportStatusText = "Test File back image torn corner parameter error"
            T_QualifierStatus.Text = ReportStatusText
            ReportStatusText = String.Format("There was a problem reading one of the back torn corner parameters.")
            MessageBox.Show(ReportStatusText, "X9.37 QA Test")
            Exit Sub
        End Try

        Try
            ' Front spot width, height and density are integers. The 3, 3 and 500 defaults remain
            ' only if this Try is never reached.
            nSpotWidth = Convert.ToInt32(T_SpotFrontWidth.Text)
            nSpotHeight = Convert.ToInt32(T_SpotFrontHeight.Text)
            nSpotDensity = Convert.ToInt32(T_SpotFrontDensity.Text)

        Catch ex As FormatException

            ReportStatusText = "Test File front image spot parameter error"
            T_QualifierStatus.Text = ReportStatusText
            ReportStatusText = String.Format("There was a problem reading one of the front spot parameters.")
            MessageBox.Show(ReportStatusText, "X9.37 QA Test")
            Exit Sub
        End Try

        Try
            nBackSpotWidth = Convert.ToInt32(T_SpotBackWidth.Text)
            nBackSpotHeight = Convert.ToInt32(T_SpotBackHeight.Text)
            nBackSpotDensity = Convert.ToInt32(T_SpotBackDensity.Text)

        Catch ex As FormatException

            ReportStatusText = "Test File back image spot parameter error"
            T_QualifierStatus.Text = ReportStatusText
            ReportStatusText = String.Format("There was a problem reading one of the back spot parameters.")
            MessageBox.Show(ReportStatusText, "X9.37 QA Test")
            Exit Sub
        End Try

        Dim ax9workingDir2 As String
        ' The working directory handed to x9qobj is the global's current value, or an empty string
        ' when the global is empty.
        If VBG.g_ax9workingDir.Length = 0 Then
            ax9workingDir2 = ""
        Else
            ax9workingDir2 = VBG.g_ax9workingDir
        End If

        ' other parameters for subsequent calls
        x9qobj.MinMicrConfidence = CInt(dMinMicrConfidence)
        x9qobj.WorkingDirectory = ax9workingDir2
        ' Every Set call here must run before TestExchangeReadyEx, which is the call that uses
        ' these thresholds. The argument orders differ between calls; for example, the dimension
        ' call takes the minimums before the maximums and the height delta before the width delta.
        x9qobj.SetQACompressionSizeParams(nMinFrontCompSize, nMaxFrontCompSize, nMinRearCompSize, nMaxRearCompSize)
        x9qobj.SetQAConfidenceParams(dConfMinAuxOnUs, dConfMinRoute, dConfMinOnUs, dConfMinAmount)
        x9qobj.SetQADarknessParams(dFrontMinLightness, dFrontMaxLightness, dBackMinLightness, dBackMaxLightness)
        x9qobj.SetQADimensionParams(dFrontWidth, dFrontHeight, dFrontMaxWidth, dFrontMaxHeight, dHeightDelta, dWidthDelta)
        x9qobj.SetQAPCDimensionParams(dMinPCWidth, dMinPCHeight, dMaxPCWidth, dMaxPCHeight)
        x9qobj.DepositSlipAsPCSize = nPCTreatedAsDep
        x9qobj.SetQACornerParams(dFTCUpperLeft, dFTCLowerLeft, dFTCUpperRight, dFTCLowerRight, dBTCUpperLeft, dBTCLowerLeft, dBTCUpperRight, dBTCLowerRight)
        x9qobj.SetQASkewParams(dFrontSkew, dBackSkew)
        x9qobj.SetQASpotParams(nSpotWidth, nSpotHeight, nSpotDensity, nBackSpotWidth, nBackSpotHeight, nBackSpotDensity)
        ' The single-line If chains to a nested If, so the first byte-order option gives 1, the
        ' second gives 2, and neither gives 0. The EBCDIC and ASCII options are mapped to 1 and 2
        ' the same way.
        If FBO_Intel.Checked Then nFileByteOrder = 1 Else If FBO_Motorola.Checked Then nFileByteOrder = 2 Else nFileByteOrder = 0
        If FCT_EBCDIC.Checked Then nFileCharacterType = 1 Else If FCT_ASCII.Checked Then nFileCharacterType = 2 Else nFileCharacterType = 0
        x9qobj.SetQATypeParams(nFileByteOrder, nFileCharacterType)

        'default the destination to "" which means that the input file gets REPLACED
        x9qobj.DestinationFile = ""


        ' build the X9.37 suspects summary filename
        BuildSuspectsFilename()

        ' build the X9.37 report filename
        BuildReportFilename()

        ' build the X9.37 analysis filename
        BuildAnalysisFilename()

        ' invoke the X9.37 Qualifier

        ' shortcircuittExchange determines how many items are to be qualified - all, or just until the first error.
        '   shortcircuittExchange = true   --> quit testing after the first error is encountered
        '   shortcircuittExchange = false   --> test the entire file regardless of errors

        ' thumbprint is a file hash used to detect a change in the input file; after we detect 1 error, there is no reason to continue
        '   thumbprint = false            --> the hash is automatically skipped after the first item fails, which is the correct behavior for balance only
        '   thumbprint = true         --> the hash is calculated (similar to a CRC) for every record leading up to the next error

        ' set ShortCircuittExchange = true to minimize the time spent reading the entire file; on the other hand, if we want to know
        ' how many items are to be corrected, we need to test the entire file - for thumbprint we also need to ignore the first error
        ' ignoring the first error is also problematic because we need to either read past the problem in sequential mode, or run a second pass in index mode
        If (dMinMicrConfidence = 0.0) And (dMinRCCThreshold > 50.0) Then
            'reinitialize for the next run
            x9qobj.EnableIRDMicrMatch = False
            ' Worked example: a MICR confidence of 0 with a threshold of 75 turns IRD MICR
            ' matching off and sets the not-originally-paper threshold to 75. A threshold of
            ' exactly 50 leaves both unchanged.
            x9qobj.NotOriginallyPaperThreshold = CInt(dMinRCCThreshold)
        End If

        ' copy the strings to the global strings
        x9qobj.PickFile = VBG.g_PickFile
        ' These are read from the VBG globals after the three Build filename calls, so x9qobj
        ' receives whatever those globals hold once those calls have run.
        x9qobj.ReportFile = VBG.g_ReportFile
        x9qobj.AnalysisFile = VBG.g_AnalysisFile

        'disable running the test again while it is being processed
        QualifierGo.Enabled = False
        ' The library call blocks this handler, so the four action buttons are disabled while it
        ' runs and re-enabled after the dialog closes.
        CorrectorGo.Enabled = False
        CorrectorGoAll.Enabled = False
        CorrectorGoBadChar.Enabled = False

        'show the QA test in process
        g_nActiveOperation = ACT_QUALIFY

        ' this is designed to work a bit like C++ in that progress can translate to the progress bar immediately
        Dim hInstance As System.IntPtr = System.Runtime.InteropServices.Marshal.GetHINSTANCE(System.Reflection.Assembly.GetExecutingAssembly.GetModules()(0))
        ' USE_PStart is a constant False, so the ProgressDialog branch is the one taken. hInstance
        ' is only passed in the other branch.
        Const USE_PStart As Boolean = False
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        Dim dlgProgress As ProgressDialog = Nothing
        If USE_PStart Then
            '// CALL StartProgressDialog Before invoking original DLL function (or whatever)
            Call x9qobj.StartProgressDialogEx(Me.Handle, CInt(hInstance), "Qualify Progress")
        Else
            '// CALL StartProgressDialog Before invoking original DLL function (or whatever)
            dlgProgress = New ProgressDialog(x9qobj)
            ' The dialog is primed with a zero, empty state before Show, so that it opens without
            ' leftover text.
            dlgProgress.progressFunc(0, 0, "")
            dlgProgress.Show()
            dlgProgress.Refresh()
            ' The delegate lets the library report progress into the dialog while the call below
            ' is running.
            x9qobj.ProgressCallback = AddressOf dlgProgress.progressFunc

        End If

        ' The bad-character branch passes only the file name. nNonConformingCount, sReportText and
        ' nSuspectCount therefore keep their initial values of 0, empty and 0.
        If B_OpBadChars.Checked Then
            ' run the bad character correction algorithm instead of the QA suite
            X9QualifierResult = x9qobj.BadCharCorrection(T_Filename.Text)

        Else
            ' issue a call to the function to run the X9.37 tests
            X9QualifierResult = x9qobj.TestExchangeReadyEx(T_Filename.Text, 0, nTIFFTagTestFlags, nLogProblems, nNonConformingCount, sReportText, nSuspectCount)


        End If

        If USE_PStart Then
            ' invoke ProgressStop after the DLL completes its function
            Call x9qobj.StopProgressDialogEx()

        Else
            ' The dialog is closed and disposed only after the library call has returned.
            dlgProgress.Close()
            dlgProgress.Dispose()
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default
        QualifierGo.Enabled = True
        CorrectorGo.Enabled = True
        CorrectorGoAll.Enabled = True
        CorrectorGoBadChar.Enabled = True

        'update the test status area
        If B_OpBadChars.Checked = False Then
            ' The "g" format on an integer gives plain digits, so a count of 7 shows
            ' "Non-Conforming Count = 7". The status is green for 0 and misty rose otherwise.
            ReportStatusText = String.Format("{0:g}", nNonConformingCount)
            ReportStatusText = "Non-Conforming Count = " & ReportStatusText
            T_QualifierStatus.Text = ReportStatusText
            If nNonConformingCount = 0 Then
                T_QualifierStatus.BackColor = System.Drawing.Color.LightGreen
            Else
                T_QualifierStatus.BackColor = System.Drawing.Color.MistyRose
            End If
        End If

        ' set the results code so it can be saved in the registry
        g_nLastNonConformingCount = nNonConformingCount

        Dim sMessage As String
        Dim sCaption As String
        If B_OpBadChars.Checked Then
            ' Bad-character mode uses its own meanings for the codes: 0 means no invalid
            ' characters, 156 means invalid characters were found, and 24 means an I/O or format
            ' problem. Any other code is turned into text through GetMessage.
            Select Case X9QualifierResult

                Case 0
                    T_QualifierStatus.BackColor = System.Drawing.Color.LightGreen
                    T_QualifierStatus.Text = "Pass - No bad characters detected"
                    sCaption = "X9.37 Bad Characters Test"
                    sMessage = "Pass - the test completed with no errors. No invalid characters were detected."
                    MessageBox.Show(sMessage, sCaption)
                Case 156 'bad chars detected
                    T_QualifierStatus.BackColor = System.Drawing.Color.MistyRose
                    T_QualifierStatus.Text = "Invalid characters detected in X9.37 file - correction needed"
                    sCaption = "X9.37 Bad Characters Detected"
                    sMessage = "Proceed to the Correct X9.37 tab, specify a destination file, and press the Correct Bad Characters button to replace the invalid characters with asterisks (*)."
                    MessageBox.Show(sMessage, sCaption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                Case 24
                    ReportStatusText = "I/O error or file format problem - use View Details->Log for more information."
                    T_QualifierStatus.Text = ReportStatusText
                    'update the test result area
                    T_QualifierStatus.BackColor = System.Drawing.Color.White
                    T_QualifierStatus.ForeColor = System.Drawing.Color.Black
                    sMessage = "The test experienced an I/O error or file format problem. Use the menu" & vbCrLf & "option View Details->Log for more information."
                    MessageBox.Show(sMessage, "X9.37 Bad Character Test Failed", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                    If sReportText.Length > 0 Then MessageBox.Show(sReportText, "X9.37 Qualifier Report")
                Case Else
                    ' GetMessage fills ReportStatusText with text for the code, which is shown
                    ' both in the status box and in the failure message.
                    x9qobj.GetMessage(X9QualifierResult, ReportStatusText)
                    T_QualifierStatus.Text = ReportStatusText
                    'update the test result area
                    T_QualifierStatus.BackColor = System.Drawing.Color.White
                    T_QualifierStatus.ForeColor = System.Drawing.Color.Black
                    sMessage = "The test experienced the following AX9Lib problem: " & ReportStatusText
                    MessageBox.Show(sMessage, "X9.37 Bad Character Test Failed", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                    If sReportText.Length > 0 Then MessageBox.Show(sReportText, "X9.37 Qualifier Report")
            End Select

        Else 'normal qualifier message
            ' update the test result area
            Select Case X9QualifierResult

                Case 0 ' test passed
                    ' On a pass the report text is shown with a success caption. The status box
                    ' keeps the count and colour set above.
                    MessageBox.Show(sReportText, "Pass - X9.37 QA Test Successful")
                ' These four codes share a report box whose caption carries the count. A count of
                ' 3 gives "X9.37 Qualifier Report - Non-Conforming Count = 3" with the exclamation
                ' icon, while a count of 0 gives a plain box.
                Case 132, 138, 150, 151
                    sCaption = "X9.37 Qualifier Report"
                    ReportStatusText = String.Format("{0:g}", g_nLastNonConformingCount)
                    ReportStatusText = " - Non-Conforming Count = " & ReportStatusText
                    sCaption = sCaption & ReportStatusText
                    If g_nLastNonConformingCount > 0 Then
                        MessageBox.Show(sReportText, sCaption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                    Else
                        MessageBox.Show(sReportText, sCaption)
                    End If
                Case 152 ' test did not balance
                    ' For code 152, the status box is replaced with the balance message only when
                    ' the balance test is selected and no item was non-conforming. Otherwise the
                    ' caption shows the count, as for the grouped codes.
                    If B_OpBalance.Checked = True Then
                        If g_nLastNonConformingCount = 0 Then
                            ReportStatusText = "The file did not balance"
                            T_QualifierStatus.Text = ReportStatusText
                            T_QualifierStatus.BackColor = System.Drawing.Color.MistyRose
                            sCaption = "X9.37 Qualifier Report"
                            ReportStatusText = " - The file did not balance"
                            sCaption = sCaption & ReportStatusText
                            MessageBox.Show(sReportText, sCaption)

                        Else
                            sCaption = "X9.37 Qualifier Report"
                            ReportStatusText = String.Format("{0:g}", g_nLastNonConformingCount)
                            ReportStatusText = " - Non-Conforming Count = " & ReportStatusText
                            sCaption = sCaption & ReportStatusText
                            MessageBox.Show(sReportText, sCaption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                        End If
                    Else
                        sCaption = "X9.37 Qualifier Report"
                        ReportStatusText = String.Format("{0:g}", g_nLastNonConformingCount)
                        ReportStatusText = " - Non-Conforming Count = " & ReportStatusText
                        sCaption = sCaption & ReportStatusText
                        If g_nLastNonConformingCount > 0 Then
                            MessageBox.Show(sReportText, sCaption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                        Else
                            MessageBox.Show(sReportText, sCaption)
                        End If
                    End If



                Case 161 ' file type mismatch
                    ' Code 161 follows the same pattern as 152. The file-type test must be
                    ' selected and the count must be 0 before the status box shows the type
                    ' mismatch.
                    If B_OpType.Checked = True Then
                        If g_nLastNonConformingCount = 0 Then
                            ReportStatusText = "The file type did not match current parameters"
                            T_QualifierStatus.Text = ReportStatusText
                            T_QualifierStatus.BackColor = System.Drawing.Color.MistyRose
                            sCaption = "X9.37 Qualifier Report"
                            ReportStatusText = " - The file type did not match"
                            sCaption = sCaption & ReportStatusText
                            MessageBox.Show(sReportText, sCaption)

                        Else
                            sCaption = "X9.37 Qualifier Report"
                            ReportStatusText = String.Format("{0:g}", g_nLastNonConformingCount)
                            ReportStatusText = " - Non-Conforming Count = " & ReportStatusText
                            sCaption = sCaption & ReportStatusText
                            MessageBox.Show(sReportText, sCaption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)

                        End If
                    Else
                        sCaption = "X9.37 Qualifier Report"
                        ReportStatusText = String.Format("{0:g}", g_nLastNonConformingCount)
                        ReportStatusText = " - Non-Conforming Count = " & ReportStatusText
                        sCaption = sCaption & ReportStatusText
                        If g_nLastNonConformingCount > 0 Then
                            MessageBox.Show(sReportText, sCaption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                        Else
                            MessageBox.Show(sReportText, sCaption)
                        End If
                    End If

                Case 156 'bad chars detected
                    ' The status box is set back to white on black here, replacing the green or
                    ' misty rose colour set from the count.
                    ReportStatusText = "Invalid characters were detected in the X9.37 file."
                    T_QualifierStatus.Text = ReportStatusText
                    'update the test result area
                    T_QualifierStatus.BackColor = System.Drawing.Color.White
                    T_QualifierStatus.ForeColor = System.Drawing.Color.Black
                    ReportStatusText = "The test detected invalid characters which need to be corrected."
                    MessageBox.Show(ReportStatusText, "X9.37 QA Test Failed", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                    If sReportText.Length > 0 Then MessageBox.Show(sReportText, "X9.37 Qualifier Report")

                Case 24
                    ReportStatusText = "I/O error or file format problem - use View Details->Log for more information."
                    T_QualifierStatus.Text = ReportStatusText
                    'update the test result area
                    T_QualifierStatus.BackColor = System.Drawing.Color.White
                    T_QualifierStatus.ForeColor = System.Drawing.Color.Black
                    ReportStatusText = "The test experienced an I/O error or file format problem. Use the menu" & vbCrLf & "option View Details->Log for more information."
                    MessageBox.Show(ReportStatusText, "X9.37 QA Test Failed", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                    If sReportText.Length > 0 Then MessageBox.Show(sReportText, "X9.37 Qualifier Report")

                Case Else
                    ' Unlisted codes take the same path as in bad-character mode: GetMessage text
                    ' goes into the status box and a failure box, followed by the report if there
                    ' is one.
                    x9qobj.GetMessage(X9QualifierResult, ReportStatusText)
                    T_QualifierStatus.Text = ReportStatusText
                    'update the test result area
                    T_QualifierStatus.BackColor = System.Drawing.Color.White
                    T_QualifierStatus.ForeColor = System.Drawing.Color.Black
                    ReportStatusText = "The test experienced the following AX9Lib problem: " & ReportStatusText
                    MessageBox.Show(ReportStatusText, "X9.37 QA Test Failed", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                    If sReportText.Length > 0 Then MessageBox.Show(sReportText, "X9.37 Qualifier Report")

            End Select
        End If

        ' only uses report values is we successfully ran all of the tests
        If (g_nActiveLicenseFlag > 0) Then
            g_nActiveCorrectorResult = CORRECT_NONE
            g_nActiveQualifierResult = 1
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

        ' save the summary file if applicable
        If nSuspectCount > 0 Then
            Dim ax9report As String
            Dim sresultsdir As String
            Dim sumfilename As String
            ax9report = sReportText

            ' With no results directory set, the summary goes to the working directory, or to
            ' D\Images when that is empty too. The results global is still set to D\Results.
            If VBG.g_ax9resultsDir.Length = 0 Then
                If VBG.g_ax9workingDir.Length = 0 Then
                    sresultsdir = Path.GetDirectoryName(T_Filename.Text) + "\Images"
                Else
                    sresultsdir = VBG.g_ax9workingDir
                End If
                VBG.g_ax9resultsDir = Path.GetDirectoryName(T_Filename.Text) + "\Results"
            Else
                sresultsdir = VBG.g_ax9resultsDir
            End If
            ' Worked example: results folder R and input "a.x9" give R\a.x9.sum.
            sumfilename = sresultsdir & "\" & Path.GetFileName(T_Filename.Text) & ".sum"
            Try
                ' Binary mode opens the file without truncating it. Deleting the old file first
                ' keeps a shorter new report from leaving the tail of an older one behind.
                If File.Exists(sumfilename) Then File.Delete(sumfilename)
                FileOpen(1, sumfilename, OpenMode.Binary)
                FilePut(1, ax9report)
                FileClose(1)
            Catch
                ' A failure while creating or writing the summary shows a message but does not
                ' undo the result globals set above.
                MessageBox.Show("There was a problem creating the summary file.", "X9.37 QA Test")
            End Try
        End If

        ' Marks the form idle again. It was set to ACT_QUALIFY just before the progress dialog
        ' started.
        g_nActiveOperation = ACT_NONE
    End Sub
End Class
