' Handles the main form's View menu. Each handler checks shared state (the license flag, the last
' qualifier and corrector results, the non-conforming count and the chosen files). If those checks
' pass, it builds a quoted command line and starts an external viewer through Shell. Paths come
' from the form's text boxes and from the VBG viewer, working, results, report and pick-list
' settings, and most handlers log the command through x9qobj.LogMessage before launching. Shell
' returns without waiting, so a handler ends once the viewer starts, and a failed launch is caught
' and shown in a message box. The report handlers first place a format file beside the report, the
' PDF handler also converts the report through XMLPDF, and the browse handlers only replace the
' viewer paths that the other handlers read.
Option Strict Off
Option Explicit On

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes the destination path from the selected main tab (on the test tab, from the inner tab
    ''' as well), then picks a viewer by file extension. A nonzero TIFF-correction result skips all
    ''' of this and calls CorrectTIFFViewDestination instead.
    ''' </summary>
    Private Sub MenuViewDest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuViewDest.Click
        ' Empty unless the selected tab names a destination below.
        Dim strFile As String = ""
        Dim jCount As Integer
        Dim strExt As String
        Dim shellViewdest As String
        Dim strShellText As String
        If MainX9QTab.SelectedTab.Name = "UCDTab" Then
            strFile = T_DestinationConvertToUCD.Text
        ElseIf MainX9QTab.SelectedTab.Name = "TIFFTab" Then
            strFile = T_TIFFCorrectorDest.Text
        ElseIf MainX9QTab.SelectedTab.Name = "TIFFTab" Then
            strFile = T_TIFFCorrectorDest.Text
        ElseIf MainX9QTab.SelectedTab.Name = "TestTab" Then
            ' On the test tab, the inner tab decides between the MICR-correction destination and
            ' the general corrector destination.
            If TabControl1.SelectedTab.Name = "TabCorrectMICR" Then
                strFile = T_CorrectMicrDest.Text
            Else
                strFile = T_CorrectorDest.Text
            End If
        End If
        ' This check runs after the path is chosen, so a nonzero TIFF-correction result ignores
        ' both the tab and the chosen path.
        If g_nActiveCorrectTIFFResult > 0 Then
            CorrectTIFFViewDestination()
            Exit Sub
        End If
        If strFile.Length > 0 Then
            ' GetExtension returns the extension with its leading dot, or an empty string when the
            ' path has none.
            strExt = System.IO.Path.GetExtension(strFile)
            ' The comparison is case-sensitive: only '.tif' reaches the image viewer, while '.TIF'
            ' or '.tiff' fall through to the final branch and open in the X9 viewer.
            If strExt = ".tif" Then
                shellViewdest = "rundll32.exe C:\WINDOWS\System32\shimgvw.dll,ImageView_Fullscreen " & strFile
                strShellText = "Now calling the TIFF Viewer using the following options" & vbCrLf
                x9qobj.LogMessage(strShellText)
                x9qobj.LogMessage(shellViewdest)
                Try
                    ' Shell throws when it cannot start the program, and that exception is the
                    ' only thing that triggers the MSPaint attempt below.
                    jCount = Shell(shellViewdest, AppWinStyle.NormalFocus)
                Catch ex As Exception
                    ' The quotes around the program and the file keep paths with spaces as single
                    ' arguments.
                    shellViewdest = """MSPAINT.EXE"" """ & strFile & """"
                    strShellText = "Now calling MSPaint using the following options" & vbCrLf
                    x9qobj.LogMessage(strShellText)
                    x9qobj.LogMessage(shellViewdest)
                    Try
                        jCount = Shell(shellViewdest, AppWinStyle.NormalFocus)
                    Catch ex2 As Exception
                        MessageBox.Show("There was a problem viewing the source TIFF file.", "View TIFF Destination")
                    End Try
                End Try
            ElseIf (strExt = ".nsf") Or (strExt = ".NSF") Then
                ' NSF and CSV files both open in the configured text viewer; the two branches
                ' differ only in their log text and error message.
                shellViewdest = """" & VBG.g_strTextViewer & """ """ & strFile & """"
                strShellText = "Now calling the NSF viewer using the following options" & vbCrLf
                x9qobj.LogMessage(strShellText)
                x9qobj.LogMessage(shellViewdest)
                Try
                    jCount = Shell(shellViewdest, AppWinStyle.NormalFocus)
                Catch ex As Exception
                    MessageBox.Show("There was a problem accessing the source NSF file with the text viewer application.", "View NSF Destination")
                End Try
            ElseIf (strExt = ".CSV") Or (strExt = ".csv") Then
                shellViewdest = """" & VBG.g_strTextViewer & """ """ & strFile & """"
                strShellText = "Now calling the CSV viewer using the following options" & vbCrLf
                x9qobj.LogMessage(strShellText)
                x9qobj.LogMessage(shellViewdest)
                Try
                    jCount = Shell(shellViewdest, AppWinStyle.NormalFocus)
                Catch ex As Exception
                    MessageBox.Show("There was a problem accessing the source CSV file with the text viewer application.", "View CSV Destination")
                End Try
            Else
                ' Any other extension, including none, is treated as X9 data: the viewer gets '-V
                ' 937' followed by the quoted path.
                shellViewdest = """" & VBG.g_strX9Viewer & """ -V " & CStr(937) & " """ & strFile & """"
                strShellText = "Now calling the X9 Viewer using the following options" & vbCrLf
                x9qobj.LogMessage(strShellText)
                x9qobj.LogMessage(shellViewdest)
                Try
                    jCount = Shell(shellViewdest, AppWinStyle.NormalFocus)
                Catch ex As Exception
                    MessageBox.Show("The X9 Viewer application was not available.", "View X9.37 Destination")
                End Try
            End If
        Else
            ' Reached when no tab matched, or when the matched text box is empty.
            MessageBox.Show("A destination file has not been selected.", "View X9.37 Destination")
        End If
    End Sub

    ''' <summary>
    ''' Opens the file of items removed by the last Correct File run in the X9 viewer. The four
    ''' guards run in order and each stops with its own message, so the viewer starts only when a
    ''' destination is set, a corrector run is current, that run deleted at least one item, and the
    ''' deleted-items file name is known.
    ''' </summary>
    Private Sub MenuViewDestDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim jCount As Integer
        Dim shellViewdest As String

        If T_CorrectorDest.Text.Length = 0 Then
            MessageBox.Show("A destination file has not been selected.", "View X9.37 Destination")
            Exit Sub
        End If

        If g_nActiveCorrectorResult = CORRECT_NONE Then
            MessageBox.Show("The Correct File operation is not current or has not been run.", "View X9.37 Deleted Items")
            Exit Sub
        End If

        If g_nCorrectorDeletedItemResult = 0 Then
            MessageBox.Show("There were no deleted items during the last Correct File operation.", "View X9.37 Deleted Items")
            Exit Sub
        End If

        If g_strCorrectorDeletedItemFilename.Length = 0 Then
            MessageBox.Show("There is no destination filename that holds the deleted items.", "View X9.37 Deleted Items")
            Exit Sub
        End If

        ' Unlike the destination view, this command passes no -V option and is not logged.
        shellViewdest = """" & VBG.g_strX9Viewer & """ """ & g_strCorrectorDeletedItemFilename & """"
        Try
            jCount = Shell(shellViewdest, AppWinStyle.NormalFocus)
        Catch ex As Exception
            MessageBox.Show("The X9 Viewer application was not available.", "View X9.37 Deleted Items")
        End Try
    End Sub

    ''' <summary>
    ''' Shows the free-version notice only when the license flag is 0. Every caller here checks the
    ''' same flag first and exits right after the call, so this check does not change their flow.
    ''' </summary>
    Private Sub DemoOnlyMessage(ByVal BoxTitle As String)
        If g_nActiveLicenseFlag = 0 Then
            MessageBox.Show("The X9 Qualifier Free Version does not support this operation. Please contact sales@vendor.example to activate all of X9 Qualifier.", BoxTitle)
        End If

    End Sub

    ''' <summary>
    ''' Opens the X9 viewer on the qualified data, adding '-P' with the pick file only when the last
    ''' run found non-conforming items.
    ''' </summary>
    Private Sub MenuViewSuspects_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuViewSuspects.Click
        Dim jCount As Integer
        Dim strExt As String
        Dim shellViewsuspect As String
        Dim displayX9 As String

        strExt = ""
        displayX9 = ""

        ' The extension is read before the license check and stays empty when no source file is
        ' chosen.
        If T_Filename.Text.Length > 0 Then
            strExt = System.IO.Path.GetExtension(T_Filename.Text)
        End If

        If g_nActiveLicenseFlag = 0 Then
            Call DemoOnlyMessage("View Non-Conforming Items")
            Exit Sub
        End If

        ' Only the qualifier result is checked here; a corrector run on its own does not enable
        ' this view.
        If g_nActiveQualifierResult = 0 Then
            MessageBox.Show("There are no recent suspect items available for viewing.", "View Non-Conforming Items")
            Exit Sub
        End If

        ' A zero count is not an error: after the notice, the viewer still opens without a pick
        ' file. A nonzero count requires g_PickFile, because the command will pass it.
        If g_nLastNonConformingCount = 0 Then
            MessageBox.Show("There were no suspect items found - proceeding to the viewer.", "View Non-Conforming Items")
        Else
            If VBG.g_PickFile.Length = 0 Then
                MessageBox.Show("A suspect file is not available for viewing.", "View Non-Conforming Items")
                Exit Sub
            End If
        End If

        ' With no source file there is no copy to name; the message below says so.
        If VBG.g_ax9workingDir.Length = 0 And T_Filename.Text.Length > 0 Then
            ' Default location of the .937 copy when no working directory is set; for example,
            ' 'C:\Data\run.x9' gives 'C:\Data\Images\run.x9.937'.
            displayX9 = System.IO.Path.GetDirectoryName(T_Filename.Text) & "\Images\" & System.IO.Path.GetFileName(T_Filename.Text) & ".937"
        Else
            ' With a working directory set, the copy is named the same way inside it: the full
            ' source name is kept and '.937' is appended.
            displayX9 = VBG.g_ax9workingDir & "\" & System.IO.Path.GetFileName(T_Filename.Text) & ".937"
        End If

        If T_Filename.Text.Length > 0 Then

            ' For TIFF, NSF and CSV sources the command always names the .937 copy, with no
            ' existence check and no fallback to the source file.
            If (strExt = ".tif") Or (strExt = ".nsf") Or (strExt = ".NSF") Or (strExt = ".CSV") Or (strExt = ".csv") Then
                If g_nLastNonConformingCount > 0 Then
                    shellViewsuspect = """" & VBG.g_strX9Viewer & """ -V " & CStr(937) & " -P """ & VBG.g_PickFile & """ """ & displayX9 & """"
                Else
                    shellViewsuspect = """" & VBG.g_strX9Viewer & """ -V " & CStr(937) & " """ & displayX9 & """"
                End If

                x9qobj.LogMessage("Now calling the X9 Viewer using the following options" & vbCrLf)
                x9qobj.LogMessage(shellViewsuspect)

                Try
                    jCount = Shell(shellViewsuspect, AppWinStyle.NormalFocus)
                Catch ex As Exception
                    MessageBox.Show("The X9 Viewer application was not able to view the created X9.37 file.", "View Non-Conforming Items")
                End Try
            Else
                ' Other sources fall back to the original file when no .937 copy exists, so the
                ' viewer still gets a file to open.
                If System.IO.File.Exists(displayX9) = False Then
                    displayX9 = T_Filename.Text
                End If

                If g_nLastNonConformingCount > 0 Then
                    shellViewsuspect = """" & VBG.g_strX9Viewer & """ -V " & CStr(937) & " -P """ & VBG.g_PickFile & """ """ & displayX9 & """"
                Else
                    shellViewsuspect = """" & VBG.g_strX9Viewer & """ -V " & CStr(937) & " """ & displayX9 & """"
                End If

                x9qobj.LogMessage("Now calling the X9 Viewer using the following options" & vbCrLf)
                x9qobj.LogMessage(shellViewsuspect)

                Try
                    jCount = Shell(shellViewsuspect, AppWinStyle.NormalFocus)
                Catch ex As Exception
                    MessageBox.Show("The X9 Viewer application was not available.", "View Non-Conforming Items")
                End Try
            End If
        Else
            MessageBox.Show("A source file has not been selected.", "View Non-Conforming Items")
        End If

    End Sub

    ''' <summary>
    ''' Copies the plain X9QualifierReport.xsl from the application folder into the report's folder,
    ''' then opens the report in the XML viewer without logging the command.
    ''' </summary>
    Private Sub TempOld()
        Dim jCount As Integer
        Dim strExt As String
        Dim shellViewxml As String
        Dim strXmlFile As String
        Dim strXSLfile As String
        Dim strOriginalXSL As String = ""
        Dim strOriginalFile As String = ""

        strExt = ""
        strOriginalXSL = ""
        strOriginalFile = ""

        If g_nActiveLicenseFlag = 0 Then
            Call DemoOnlyMessage("View XML Report")
            Exit Sub
        End If

        If g_nActiveQualifierResult = 0 And g_nActiveCorrectorResult = CORRECT_NONE Then
            MessageBox.Show("There is no recent report file to view.", "View XML Report")
            Exit Sub
        End If

        strXmlFile = VBG.g_ReportFile
        strOriginalXSL = My.Computer.FileSystem.CombinePath(Application.StartupPath, "X9QualifierReport.xsl")
        If strXmlFile.Length > 0 Then
            strXSLfile = My.Computer.FileSystem.CombinePath(System.IO.Path.GetDirectoryName(strXmlFile), "X9QualifierReport.xsl")
        Else
            ' An empty report name leaves the target empty, which makes the copy below throw and
            ' land in its catch.
            strXSLfile = ""
        End If

        Me.Cursor = Cursors.WaitCursor

        Try
            ' File.Copy without the overwrite flag throws when the target already exists, so any
            ' earlier copy is deleted first.
            If System.IO.File.Exists(strXSLfile) Then
                System.IO.File.Delete(strXSLfile)
            End If
            System.IO.File.Copy(strOriginalXSL, strXSLfile)
        Catch ex As Exception
            ' The wait cursor is reset in the catch because Exit Sub skips the reset that follows
            ' the Try.
            Me.Cursor = Cursors.Default
            MessageBox.Show("There was a problem copying the XML format file.", "View XML Report")
            Exit Sub
        End Try

        Me.Cursor = Cursors.Default

        shellViewxml = """" & VBG.g_strXMLViewer & """ """ & strXmlFile & """"

        Try
            jCount = Shell(shellViewxml, AppWinStyle.NormalFocus)
        Catch ex As Exception
            MessageBox.Show("The XML/PDF viewer application was not available.", "View XML Report")
        End Try

    End Sub

    ''' <summary>
    ''' Places the report format file and then opens VBG.g_ReportFile in the XML viewer. The source
    ''' is 'X9qxsl' in the application folder and the target is X9QualifierReport.xsl in the
    ''' report's folder, written through XMLPDF.copyWithEncryption.
    ''' </summary>
    Private Sub MenuViewReportXML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuViewReportXML.Click
        Dim jCount As Integer
        Dim shellViewxml As String
        Dim shellText As String
        Dim strXmlFile As String
        Dim strXSLfile As String
        Dim strOriginalXSL As String

        If g_nActiveLicenseFlag = 0 Then
            Call DemoOnlyMessage("View XML Report")
            Exit Sub
        End If

        ' A report exists to view only when a qualifier run is current or the corrector result is
        ' anything other than CORRECT_NONE.
        If g_nActiveQualifierResult = 0 And g_nActiveCorrectorResult = CORRECT_NONE Then
            MessageBox.Show("There is no recent report file to view.", "View XML Report")
            Exit Sub
        End If

        strXmlFile = VBG.g_ReportFile
        strOriginalXSL = My.Computer.FileSystem.CombinePath(Application.StartupPath, "X9qxsl")
        If strXmlFile.Length > 0 Then
            strXSLfile = My.Computer.FileSystem.CombinePath(System.IO.Path.GetDirectoryName(strXmlFile), "X9QualifierReport.xsl")
        Else
            strXSLfile = ""
        End If

        Me.Cursor = Cursors.WaitCursor

        Try
            ' Any exception from the copy stops the handler, so the report never opens without the
            ' format file in place.
            XMLPDF.copyWithEncryption(strOriginalXSL, strXSLfile)
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MessageBox.Show("There was a problem copying the XML format file.", "View XML Report")
            Exit Sub
        End Try

        Me.Cursor = Cursors.Default

        shellViewxml = """" & VBG.g_strXMLViewer & """ """ & strXmlFile & """"
        shellText = "Now calling the XML viewer using the following options" & vbCrLf
        x9qobj.LogMessage(shellText)
        x9qobj.LogMessage(shellViewxml)

        Try
            jCount = Shell(shellViewxml, AppWinStyle.NormalFocus)
        Catch ex As Exception
            MessageBox.Show("The XML/PDF viewer application was not available.", "View XML Report")
        End Try

    End Sub

    ''' <summary>
    ''' Builds a PDF beside the XML report and opens it: the 'X9qfo' template is placed as 'Tx9qfo'
    ''' in the report's folder, the report is translated with it, the viewer is started on the PDF,
    ''' and the placed template is deleted.
    ''' </summary>
    Private Sub MenuViewReportPDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuViewReportPDF.Click
        Dim jCount As Integer
        Dim shellViewpdf As String
        Dim shellText As String
        Dim strpdfFile As String
        Dim strXmlFile As String
        Dim strXSLfile As String
        Dim strOriginalXSL As String
        Dim strOriginalFile As String

        If g_nActiveLicenseFlag = 0 Then
            Call DemoOnlyMessage("View PDF Report")
            Exit Sub
        End If

        If g_nActiveQualifierResult = 0 And g_nActiveCorrectorResult = CORRECT_NONE Then
            MessageBox.Show("There is no recent report file to view.", "View PDF Report")
            Exit Sub
        End If

        strXmlFile = VBG.g_ReportFile
        strOriginalXSL = My.Computer.FileSystem.CombinePath(Application.StartupPath, "X9qfo")
        If strXmlFile.Length > 0 Then
            strXSLfile = My.Computer.FileSystem.CombinePath(System.IO.Path.GetDirectoryName(strXmlFile), "Tx9qfo")
        Else
            strXSLfile = ""
        End If

        Try
            XMLPDF.copyWithEncryption(strOriginalXSL, strXSLfile)
        Catch ex As Exception
            MessageBox.Show("There was a problem creating the PDF template file.", "View PDF Report")
            Exit Sub
        End Try

        strOriginalFile = System.IO.Path.GetDirectoryName(strXmlFile)

        ' The PDF takes the report's base name in the same folder; for example,
        ' 'C:\Reports\run.xml' becomes 'C:\Reports\run.pdf'.
        strpdfFile = System.IO.Path.GetFileNameWithoutExtension(strXmlFile) & ".pdf"

        strpdfFile = My.Computer.FileSystem.CombinePath(System.IO.Path.GetDirectoryName(strXmlFile), strpdfFile)

        Me.Cursor = Cursors.WaitCursor

        Try
            ' XMLPDF takes its inputs from these two properties, so both must be set before
            ' TranslateXMLtoPDF runs.
            XMLPDF.x_InputXMLFilename = strXmlFile
            XMLPDF.x_InputFormatFilename = strXSLfile
            XMLPDF.TranslateXMLtoPDF(strpdfFile)
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MessageBox.Show("There was a problem creating the PDF output file from the XML report.", "View PDF Report")
            Exit Sub
        End Try

        Me.Cursor = Cursors.Default

        ' The PDF opens in the same program that is configured as the XML viewer.
        shellViewpdf = """" & VBG.g_strXMLViewer & """ """ & strpdfFile & """"
        shellText = "Now calling the XML viewer using the following options" & vbCrLf
        x9qobj.LogMessage(shellText)
        x9qobj.LogMessage(shellViewpdf)

        Try
            jCount = Shell(shellViewpdf, AppWinStyle.NormalFocus)
        Catch ex As Exception
            MessageBox.Show("The XML/PDF viewer application was not available.", "View PDF Report")
        End Try

        ' Shell does not wait for the viewer, so the template is removed right after launch; the
        ' viewer command names only the PDF.
        System.IO.File.Delete(strXSLfile)
    End Sub

    ''' <summary>
    ''' Opens VBG.g_PickFile in the text viewer after checking, in order, the license, a chosen
    ''' source file, a current run, a nonzero non-conforming count and a known pick-file name.
    ''' </summary>
    Private Sub MenuViewPickList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuViewPickList.Click
        Dim jCount As Integer
        Dim shellViewlist As String
        Dim shellText As String
        Dim pickFile As String

        If g_nActiveLicenseFlag = 0 Then
            Call DemoOnlyMessage("View Pick List")
            Exit Sub
        End If

        If T_Filename.Text.Length = 0 Then
            MessageBox.Show("A source file has not been selected.", "View Pick List")
            Exit Sub
        End If

        ' Passes when a qualifier run is current or the last corrector result is CORRECT_ALL; a
        ' corrector result other than CORRECT_ALL, with no qualifier result, is turned away.
        If g_nActiveQualifierResult = 0 And Not g_nActiveCorrectorResult = CORRECT_ALL Then
            MessageBox.Show("There is no pick list file to view.", "View Pick List")
            Exit Sub
        End If

        ' A count of zero stops here even when g_PickFile holds a name.
        If g_nLastNonConformingCount = 0 Then
            MessageBox.Show("There is no pick list file to view.", "View Pick List")
            Exit Sub
        End If

        pickFile = VBG.g_PickFile
        If pickFile.Length = 0 Then
            MessageBox.Show("The pick list filename has not been initialized.", "View Pick List")
            Exit Sub
        End If

        shellViewlist = """" & VBG.g_strTextViewer & """ """ & pickFile & """"
        shellText = "Now calling the Pick List viewer using the following options" & vbCrLf
        x9qobj.LogMessage(shellText)
        x9qobj.LogMessage(shellViewlist)

        Try
            jCount = Shell(shellViewlist, AppWinStyle.NormalFocus)
        Catch ex As Exception
            MessageBox.Show("The text viewer application was not available.", "View Pick List")
        End Try

    End Sub

    ''' <summary>
    ''' Opens '&lt;source name&gt;.log' in the text viewer. The folder comes from the results and
    ''' working directories, and those settings are filled in when they are empty.
    ''' </summary>
    Private Sub MenuViewLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuViewLog.Click
        Dim jCount As Integer
        Dim shellViewlog As String
        Dim shellText As String
        Dim strWorking As String
        Dim strFilename As String
        Dim strSuspect As String

        If g_nActiveLicenseFlag = 0 Then
            Call DemoOnlyMessage("View Log")
            Exit Sub
        End If

        If T_Filename.Text.Length = 0 Then
            MessageBox.Show("A source file has not been selected.", "View Log")
            Exit Sub
        End If

        If g_nActiveQualifierResult = 0 And g_nActiveCorrectorResult = CORRECT_NONE Then
            MessageBox.Show("There is no recent log file to view.", "View Log")
            Exit Sub
        End If

        ' With no results directory, the log is read from the working directory (by default the
        ' source's Images folder, which is then stored). The results directory is then set to the
        ' source's Results folder, so later calls read from there. Example: for 'C:\Data\b.x9',
        ' the first call opens 'C:\Data\Images\b.x9.log' and later calls open
        ' 'C:\Data\Results\b.x9.log'.
        If VBG.g_ax9resultsDir.Length = 0 Then
            If VBG.g_ax9workingDir.Length = 0 Then
                strWorking = System.IO.Path.GetDirectoryName(T_Filename.Text) & "\Images"
                VBG.g_ax9workingDir = strWorking
            Else
                strWorking = VBG.g_ax9workingDir
            End If
            VBG.g_ax9resultsDir = System.IO.Path.GetDirectoryName(T_Filename.Text) & "\Results"
        Else
            strWorking = VBG.g_ax9resultsDir
        End If
        strFilename = System.IO.Path.GetFileName(T_Filename.Text)
        ' The full source file name, extension included, is kept and '.log' is appended.
        strSuspect = strWorking & "\" & strFilename & ".log"

        shellViewlog = """" & VBG.g_strTextViewer & """ """ & strSuspect & """"
        shellText = "Now calling the text viewer using the following options" & vbCrLf
        x9qobj.LogMessage(shellText)
        x9qobj.LogMessage(shellViewlog)

        Try
            jCount = Shell(shellViewlog, AppWinStyle.NormalFocus)
        Catch ex As Exception
            MessageBox.Show("The text viewer application was not available.", "View Log")
        End Try

    End Sub

    ''' <summary>
    ''' Uses the same folder resolution as the log view but opens '&lt;source name&gt;.sum'.
    ''' </summary>
    Private Sub MenuViewSummary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuViewSummary.Click
        Dim jCount As Integer
        Dim shellViewsum As String
        Dim shellText As String
        Dim strWorking As String
        Dim strFilename As String
        Dim strSuspect As String

        If g_nActiveLicenseFlag = 0 Then
            Call DemoOnlyMessage("View Summary")
            Exit Sub
        End If

        If T_Filename.Text.Length = 0 Then
            MessageBox.Show("A source file has not been selected.", "View Summary")
            Exit Sub
        End If

        If g_nActiveQualifierResult = 0 And g_nActiveCorrectorResult = CORRECT_NONE Then
            MessageBox.Show("There is no recent summary file to view.", "View Summary")
            Exit Sub
        End If

        If VBG.g_ax9resultsDir.Length = 0 Then
            If VBG.g_ax9workingDir.Length = 0 Then
                ' Unlike the log and analysis views, this handler uses the default Images folder
                ' without storing it in g_ax9workingDir.
                strWorking = System.IO.Path.GetDirectoryName(T_Filename.Text) & "\Images"
            Else
                strWorking = VBG.g_ax9workingDir
            End If
            VBG.g_ax9resultsDir = System.IO.Path.GetDirectoryName(T_Filename.Text) & "\Results"
        Else
            strWorking = VBG.g_ax9resultsDir
        End If
        strFilename = System.IO.Path.GetFileName(T_Filename.Text)
        strSuspect = strWorking & "\" & strFilename & ".sum"

        shellViewsum = """" & VBG.g_strTextViewer & """ """ & strSuspect & """"
        shellText = "Now calling the text file viewer using the following options" & vbCrLf
        x9qobj.LogMessage(shellText)
        x9qobj.LogMessage(shellViewsum)

        Try
            jCount = Shell(shellViewsum, AppWinStyle.NormalFocus)
        Catch ex As Exception
            MessageBox.Show("The text viewer application was not available.", "View Summary")
        End Try

    End Sub

    ''' <summary>
    ''' Passes the source text box's path to ViewAnalysis, which does the validation.
    ''' </summary>
    Private Sub MenuViewAnalysis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuViewAnalysis.Click
        ViewAnalysis(T_Filename.Text)
    End Sub

    Private Sub ViewAnalysis(ByVal strFile As String)
        Dim jCount As Integer
        Dim shellViewsum As String
        Dim shellText As String
        Dim strWorking As String
        Dim strFilename As String
        Dim strSuspect As String

        If g_nActiveLicenseFlag = 0 Then
            Call DemoOnlyMessage("View Analysis")
            Exit Sub
        End If

        If strFile.Length = 0 Then
            MessageBox.Show("A source file has not been selected.", "View Analysis")
            Exit Sub
        End If

        If g_nActiveQualifierResult = 0 And g_nActiveCorrectorResult = CORRECT_NONE Then
            MessageBox.Show("There is no recent analysis file to view.", "View Analysis")
            Exit Sub
        End If

        If VBG.g_ax9resultsDir.Length = 0 Then
            If VBG.g_ax9workingDir.Length = 0 Then
                strWorking = System.IO.Path.GetDirectoryName(strFile) & "\Images"
                VBG.g_ax9workingDir = strWorking
            Else
                strWorking = VBG.g_ax9workingDir
            End If
            VBG.g_ax9resultsDir = System.IO.Path.GetDirectoryName(strFile) & "\Results"
        Else
            strWorking = VBG.g_ax9resultsDir
        End If
        strFilename = System.IO.Path.GetFileName(strFile)
        strSuspect = strWorking & "\" & strFilename & ".ana"

        shellViewsum = """" & VBG.g_strTextViewer & """ """ & strSuspect & """"
        shellText = "Now calling the text file viewer using the following options" & vbCrLf
        x9qobj.LogMessage(shellText)
        x9qobj.LogMessage(shellViewsum)

        Try
            jCount = Shell(shellViewsum, AppWinStyle.NormalFocus)
        Catch ex As Exception
            MessageBox.Show("The text viewer application was not available.", "View Analysis")
        End Try

    End Sub

    ''' <summary>
    ''' Lets the user pick the X9 viewer program; cancelling keeps the previous path. The chosen
    ''' file is not checked, so a wrong choice shows up only when Shell fails in a view handler.
    ''' </summary>
    Private Sub B_X9ViewerBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim dlgFind As New System.Windows.Forms.OpenFileDialog

        If dlgFind.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            VBG.g_strX9Viewer = dlgFind.FileName
        End If

    End Sub

    ''' <summary>
    ''' Sets the program that both the XML report and the PDF report open in; cancelling keeps the
    ''' previous path.
    ''' </summary>
    Private Sub B_XMLViewerBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim dlgFind As New System.Windows.Forms.OpenFileDialog

        If dlgFind.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            VBG.g_strXMLViewer = dlgFind.FileName
        End If

    End Sub

    ''' <summary>
    ''' Sets the text viewer used for NSF and CSV destinations, the pick list, the log, the summary
    ''' and the analysis; cancelling keeps the previous path.
    ''' </summary>
    Private Sub B_txtViewerBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim dlgFind As New System.Windows.Forms.OpenFileDialog

        If dlgFind.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            VBG.g_strTextViewer = dlgFind.FileName
        End If

    End Sub

End Class
