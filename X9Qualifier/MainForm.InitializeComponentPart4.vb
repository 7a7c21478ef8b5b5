Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.TabCorrectMICR.Size = New System.Drawing.Size(710, 336)
        Me.TabCorrectMICR.TabIndex = 10
        Me.TabCorrectMICR.Text = "Correct MICR"
        Me.Label102.BackColor = System.Drawing.Color.Transparent
        Me.Label102.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label102.Location = New System.Drawing.Point(295, 56)
        Me.Label102.Name = "Label102"
        Me.Label102.Size = New System.Drawing.Size(157, 25)
        Me.Label102.TabIndex = 211
        Me.Label102.Text = "X9.37 MICR Correction"
        Me.DestinationCorrectMicrFile.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(174, Byte), Integer), CType(CType(35, Byte), Integer))
        Me.DestinationCorrectMicrFile.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DestinationCorrectMicrFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DestinationCorrectMicrFile.Location = New System.Drawing.Point(37, 205)
        Me.DestinationCorrectMicrFile.Name = "DestinationCorrectMicrFile"
        Me.DestinationCorrectMicrFile.Size = New System.Drawing.Size(98, 23)
        Me.DestinationCorrectMicrFile.TabIndex = 207
        Me.DestinationCorrectMicrFile.Text = "Destination:"
        Me.DestinationCorrectMicrFile.UseVisualStyleBackColor = False
        Me.T_CorrectMicrDest.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.T_CorrectMicrDest.BackColor = System.Drawing.Color.White
        Me.T_CorrectMicrDest.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T_CorrectMicrDest.Location = New System.Drawing.Point(141, 205)
        Me.T_CorrectMicrDest.Name = "T_CorrectMicrDest"
        Me.T_CorrectMicrDest.Size = New System.Drawing.Size(533, 20)
        Me.T_CorrectMicrDest.TabIndex = 208
        Me.Label104.BackColor = System.Drawing.Color.Transparent
        Me.Label104.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label104.Location = New System.Drawing.Point(218, 85)
        Me.Label104.Name = "Label104"
        Me.Label104.Size = New System.Drawing.Size(392, 96)
        Me.Label104.TabIndex = 206
        Me.Label104.Text = resources.GetString("Label104.Text")
        Me.CorrectorMicrGo.BackColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(27, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.CorrectorMicrGo.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CorrectorMicrGo.ForeColor = System.Drawing.SystemColors.Control
        Me.CorrectorMicrGo.Location = New System.Drawing.Point(90, 82)
        Me.CorrectorMicrGo.Name = "CorrectorMicrGo"
        Me.CorrectorMicrGo.Size = New System.Drawing.Size(109, 87)
        Me.CorrectorMicrGo.TabIndex = 205
        Me.CorrectorMicrGo.Text = "Correct MICR"
        Me.CorrectorMicrGo.UseVisualStyleBackColor = False
        Me.TabOutput.BackColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.TabOutput.Controls.Add(Me.T_DestRec68Version)
        Me.TabOutput.Controls.Add(Me.T_SourceRec68Version)
        Me.TabOutput.Controls.Add(Me.Label20)
        Me.TabOutput.Controls.Add(Me.Label41)
        Me.TabOutput.Controls.Add(Me.Label2)
        Me.TabOutput.Controls.Add(Me.B_RepairImages)
        Me.TabOutput.Controls.Add(Me.B_ConvertImages)
        Me.TabOutput.Controls.Add(Me.T_MaxImageSize)
        Me.TabOutput.Controls.Add(Me.T_RepairThresh)
        Me.TabOutput.Controls.Add(Me.Label27)
        Me.TabOutput.Controls.Add(Me.Label26)
        Me.TabOutput.Controls.Add(Me.T_DestRec61Version)
        Me.TabOutput.Controls.Add(Me.T_SourceRec61Version)
        Me.TabOutput.Controls.Add(Me.Label19)
        Me.TabOutput.Controls.Add(Me.Label18)
        Me.TabOutput.Controls.Add(Me.Label17)
        Me.TabOutput.Controls.Add(Me.Label16)
        Me.TabOutput.Controls.Add(Me.Label15)
        Me.TabOutput.Controls.Add(Me.C_TIFFByteOrder)
        Me.TabOutput.Controls.Add(Me.C_ByteOrder)
        Me.TabOutput.Controls.Add(Me.C_Encoding)
        Me.TabOutput.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.TabOutput.Location = New System.Drawing.Point(4, 25)
        Me.TabOutput.Name = "TabOutput"
        Me.TabOutput.Size = New System.Drawing.Size(710, 336)
        Me.TabOutput.TabIndex = 7
        Me.TabOutput.Text = "Correct Options"
        Me.T_DestRec68Version.BackColor = System.Drawing.Color.White
        Me.T_DestRec68Version.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T_DestRec68Version.Location = New System.Drawing.Point(450, 194)
        Me.T_DestRec68Version.Name = "T_DestRec68Version"
        Me.T_DestRec68Version.Size = New System.Drawing.Size(32, 21)
        Me.T_DestRec68Version.TabIndex = 144
        Me.T_DestRec68Version.Text = "1"
        Me.T_SourceRec68Version.BackColor = System.Drawing.Color.White
        Me.T_SourceRec68Version.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T_SourceRec68Version.Location = New System.Drawing.Point(450, 154)
        Me.T_SourceRec68Version.Name = "T_SourceRec68Version"
        Me.T_SourceRec68Version.Size = New System.Drawing.Size(32, 21)
        Me.T_SourceRec68Version.TabIndex = 143
        Me.T_SourceRec68Version.Text = "1"
        Me.Label20.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(306, 193)
        Me.Label20.Name = "Label20"
        Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label20.Size = New System.Drawing.Size(141, 24)
        Me.Label20.TabIndex = 146
        Me.Label20.Text = "Dest. Rec. 68 Version:"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label41.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label41.Location = New System.Drawing.Point(290, 153)
        Me.Label41.Name = "Label41"
        Me.Label41.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label41.Size = New System.Drawing.Size(156, 24)
        Me.Label41.TabIndex = 145
        Me.Label41.Text = "Source Rec. 68 Version:"
        Me.Label41.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(241, 27)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(303, 23)
        Me.Label2.TabIndex = 142
        Me.Label2.Text = "Output X9.37 File Format Parameters"
        Me.T_MaxImageSize.BackColor = System.Drawing.Color.White
        Me.T_MaxImageSize.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T_MaxImageSize.Location = New System.Drawing.Point(450, 274)
        Me.T_MaxImageSize.Name = "T_MaxImageSize"
        Me.T_MaxImageSize.Size = New System.Drawing.Size(64, 21)
        Me.T_MaxImageSize.TabIndex = 130
        Me.T_MaxImageSize.Text = "0"
        Me.T_RepairThresh.BackColor = System.Drawing.Color.White
        Me.T_RepairThresh.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T_RepairThresh.Location = New System.Drawing.Point(450, 234)
        Me.T_RepairThresh.Name = "T_RepairThresh"
        Me.T_RepairThresh.Size = New System.Drawing.Size(64, 21)
        Me.T_RepairThresh.TabIndex = 129
        Me.T_RepairThresh.Text = "0"
        Me.Label27.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(302, 273)
        Me.Label27.Name = "Label27"
        Me.Label27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label27.Size = New System.Drawing.Size(144, 24)
        Me.Label27.TabIndex = 141
        Me.Label27.Text = "Repair Max Image Size:"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label26.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.Location = New System.Drawing.Point(309, 233)
        Me.Label26.Name = "Label26"
        Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label26.Size = New System.Drawing.Size(138, 24)
        Me.Label26.TabIndex = 140
        Me.Label26.Text = "Repair Threshold:"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.T_DestRec61Version.BackColor = System.Drawing.Color.White
        Me.T_DestRec61Version.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T_DestRec61Version.Location = New System.Drawing.Point(450, 114)
        Me.T_DestRec61Version.Name = "T_DestRec61Version"
        Me.T_DestRec61Version.Size = New System.Drawing.Size(32, 21)
        Me.T_DestRec61Version.TabIndex = 132
        Me.T_DestRec61Version.Text = "1"
        Me.T_SourceRec61Version.BackColor = System.Drawing.Color.White
        Me.T_SourceRec61Version.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T_SourceRec61Version.Location = New System.Drawing.Point(450, 74)
        Me.T_SourceRec61Version.Name = "T_SourceRec61Version"
        Me.T_SourceRec61Version.Size = New System.Drawing.Size(32, 21)
        Me.T_SourceRec61Version.TabIndex = 131
        Me.T_SourceRec61Version.Text = "1"
        Me.Label19.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(306, 113)
        Me.Label19.Name = "Label19"
        Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label19.Size = New System.Drawing.Size(141, 24)
        Me.Label19.TabIndex = 139
        Me.Label19.Text = "Dest. Rec. 61 Version:"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label18.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(290, 73)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(156, 24)
        Me.Label18.TabIndex = 138
        Me.Label18.Text = "Source Rec. 61 Version:"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label17.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(34, 153)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(129, 24)
        Me.Label17.TabIndex = 137
        Me.Label17.Text = "TIFF Byte Order:"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label16.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(37, 73)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(126, 24)
        Me.Label16.TabIndex = 136
        Me.Label16.Text = "X9.37 Byte Order:"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label16.UseCompatibleTextRendering = True
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(51, 113)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(112, 24)
        Me.Label15.TabIndex = 135
        Me.Label15.Text = "X9.37 Encoding:"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.C_TIFFByteOrder.BackColor = System.Drawing.Color.White
        Me.C_TIFFByteOrder.Enabled = False
        Me.C_TIFFByteOrder.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.C_TIFFByteOrder.ItemHeight = 13
        Me.C_TIFFByteOrder.Items.AddRange(New Object() {"Intel", "Motorola"})
        Me.C_TIFFByteOrder.Location = New System.Drawing.Point(160, 154)
        Me.C_TIFFByteOrder.Name = "C_TIFFByteOrder"
        Me.C_TIFFByteOrder.Size = New System.Drawing.Size(122, 21)
        Me.C_TIFFByteOrder.TabIndex = 128
        Me.C_TIFFByteOrder.Text = "Intel"
        Me.C_ByteOrder.BackColor = System.Drawing.Color.White
        Me.C_ByteOrder.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.C_ByteOrder.ItemHeight = 13
        Me.C_ByteOrder.Items.AddRange(New Object() {"Intel", "Motorola"})
        Me.C_ByteOrder.Location = New System.Drawing.Point(162, 74)
        Me.C_ByteOrder.Name = "C_ByteOrder"
        Me.C_ByteOrder.Size = New System.Drawing.Size(120, 21)
        Me.C_ByteOrder.TabIndex = 127
        Me.C_ByteOrder.Text = "Intel"
        Me.C_Encoding.BackColor = System.Drawing.Color.White
        Me.C_Encoding.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.C_Encoding.ItemHeight = 13
        Me.C_Encoding.Items.AddRange(New Object() {"EBCDIC", "ASCII"})
        Me.C_Encoding.Location = New System.Drawing.Point(162, 114)
        Me.C_Encoding.Name = "C_Encoding"
        Me.C_Encoding.Size = New System.Drawing.Size(120, 21)
        Me.C_Encoding.TabIndex = 126
        Me.C_Encoding.Text = "EBCDIC"
        Me.T_QualifierStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.T_QualifierStatus.BackColor = System.Drawing.Color.White
        Me.T_QualifierStatus.Enabled = False
        Me.T_QualifierStatus.Location = New System.Drawing.Point(112, 156)
        Me.T_QualifierStatus.Name = "T_QualifierStatus"
        Me.T_QualifierStatus.Size = New System.Drawing.Size(625, 21)
        Me.T_QualifierStatus.TabIndex = 3
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(48, 152)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(62, 24)
        Me.Label5.TabIndex = 169
        Me.Label5.Text = "Results:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(210, 76)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(392, 40)
        Me.Label4.TabIndex = 168
        Me.Label4.Text = "Press to perform the selected TIFF and image tests against the X9.37, NSF, CSV, o" & _
            "r TIFF source file."
        Me.QualifierGo.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.QualifierGo.BackColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(27, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.QualifierGo.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QualifierGo.ForeColor = System.Drawing.SystemColors.Control
        Me.QualifierGo.Location = New System.Drawing.Point(89, 64)
        Me.QualifierGo.Name = "QualifierGo"
        Me.QualifierGo.Size = New System.Drawing.Size(88, 64)
        Me.QualifierGo.TabIndex = 2
        Me.QualifierGo.Text = "Test File"
        Me.QualifierGo.UseVisualStyleBackColor = False
        Me.UCDTab.BackColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.UCDTab.Controls.Add(Me.CB_OpenAnalysis)
        Me.UCDTab.Controls.Add(Me.Label9)
        Me.UCDTab.Controls.Add(Me.B_AnalyzeDestination)
        Me.UCDTab.Controls.Add(Me.Label7)
        Me.UCDTab.Controls.Add(Me.B_AnalyzeSource)
        Me.UCDTab.Controls.Add(Me.Label3)
        Me.UCDTab.Controls.Add(Me.C_AnalyzerICLFormat)
        Me.UCDTab.Controls.Add(Me.Label101)
        Me.UCDTab.Controls.Add(Me.B_SourceConvertToUCD)
        Me.UCDTab.Controls.Add(Me.T_SourceConvertToUCD)
        Me.UCDTab.Controls.Add(Me.Label100)
        Me.UCDTab.Controls.Add(Me.B_ConvertToUCD)
        Me.UCDTab.Controls.Add(Me.B_DestinationConvertToUCD)
        Me.UCDTab.Controls.Add(Me.T_DestinationConvertToUCD)
        Me.UCDTab.Location = New System.Drawing.Point(44, 4)
        Me.UCDTab.Name = "UCDTab"
        Me.UCDTab.Padding = New System.Windows.Forms.Padding(3)
        Me.UCDTab.Size = New System.Drawing.Size(765, 572)
        Me.UCDTab.TabIndex = 1
        Me.UCDTab.Text = "UCD   "
        Me.CB_OpenAnalysis.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.CB_OpenAnalysis.AutoSize = True
        Me.CB_OpenAnalysis.Location = New System.Drawing.Point(289, 496)
        Me.CB_OpenAnalysis.Name = "CB_OpenAnalysis"
        Me.CB_OpenAnalysis.Size = New System.Drawing.Size(179, 17)
        Me.CB_OpenAnalysis.TabIndex = 213
        Me.CB_OpenAnalysis.Text = "Open Analysis in X9 Viewer "
        Me.CB_OpenAnalysis.UseVisualStyleBackColor = True
        Me.Label9.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(313, 384)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(392, 48)
        Me.Label9.TabIndex = 212
        Me.Label9.Text = "Press to analyze the destination file according to the selected ICL format."
        Me.B_AnalyzeDestination.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.B_AnalyzeDestination.BackColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(27, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.B_AnalyzeDestination.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_AnalyzeDestination.ForeColor = System.Drawing.SystemColors.Control
        Me.B_AnalyzeDestination.Location = New System.Drawing.Point(89, 376)
        Me.B_AnalyzeDestination.Name = "B_AnalyzeDestination"
        Me.B_AnalyzeDestination.Size = New System.Drawing.Size(200, 48)
        Me.B_AnalyzeDestination.TabIndex = 211
        Me.B_AnalyzeDestination.Text = "Analyze Destination"
        Me.B_AnalyzeDestination.UseVisualStyleBackColor = False
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(313, 312)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(392, 48)
        Me.Label7.TabIndex = 210
        Me.Label7.Text = "Press to analyze the source file according to the selected ICL format."
        Me.B_AnalyzeSource.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.B_AnalyzeSource.BackColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(27, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.B_AnalyzeSource.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_AnalyzeSource.ForeColor = System.Drawing.SystemColors.Control
        Me.B_AnalyzeSource.Location = New System.Drawing.Point(89, 304)
        Me.B_AnalyzeSource.Name = "B_AnalyzeSource"
        Me.B_AnalyzeSource.Size = New System.Drawing.Size(200, 48)
        Me.B_AnalyzeSource.TabIndex = 209
        Me.B_AnalyzeSource.Text = "Analyze Source"
        Me.B_AnalyzeSource.UseVisualStyleBackColor = False
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(169, 456)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(128, 24)
        Me.Label3.TabIndex = 208
        Me.Label3.Text = "ICL Format:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label3.UseCompatibleTextRendering = True
        Me.C_AnalyzerICLFormat.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.C_AnalyzerICLFormat.BackColor = System.Drawing.Color.White
        Me.C_AnalyzerICLFormat.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.C_AnalyzerICLFormat.ItemHeight = 13
        Me.C_AnalyzerICLFormat.Items.AddRange(New Object() {"UCD 187", "UCD FRB", "UCD ViewPointe", "UCD Endpoint", "UCD SVPCO", "DSTU X9.37-2003", "Wachovia DSTU X9.37 with 61", "Wachovia DSTU X9.37 without 61", "X9.100-180-2006", "Canadian X9.100-180-2006", "Wells Fargo (936)"})
        Me.C_AnalyzerICLFormat.Location = New System.Drawing.Point(305, 456)
        Me.C_AnalyzerICLFormat.Name = "C_AnalyzerICLFormat"
        Me.C_AnalyzerICLFormat.Size = New System.Drawing.Size(232, 21)
        Me.C_AnalyzerICLFormat.TabIndex = 207
        Me.C_AnalyzerICLFormat.Text = "UCD 187"
        Me.Label101.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label101.BackColor = System.Drawing.Color.Transparent
        Me.Label101.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label101.Location = New System.Drawing.Point(305, 40)
        Me.Label101.Name = "Label101"
        Me.Label101.Size = New System.Drawing.Size(192, 24)
        Me.Label101.TabIndex = 188
        Me.Label101.Text = "Convert to UCD and Analyze"
        Me.B_SourceConvertToUCD.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(174, Byte), Integer), CType(CType(35, Byte), Integer))
        Me.B_SourceConvertToUCD.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_SourceConvertToUCD.ForeColor = System.Drawing.SystemColors.ControlText
        Me.B_SourceConvertToUCD.Location = New System.Drawing.Point(40, 88)
        Me.B_SourceConvertToUCD.Name = "B_SourceConvertToUCD"
        Me.B_SourceConvertToUCD.Size = New System.Drawing.Size(104, 24)
        Me.B_SourceConvertToUCD.TabIndex = 186
        Me.B_SourceConvertToUCD.Text = "Source:"
        Me.B_SourceConvertToUCD.UseVisualStyleBackColor = False
        Me.T_SourceConvertToUCD.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.T_SourceConvertToUCD.BackColor = System.Drawing.Color.White
        Me.T_SourceConvertToUCD.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T_SourceConvertToUCD.Location = New System.Drawing.Point(152, 88)
        Me.T_SourceConvertToUCD.Name = "T_SourceConvertToUCD"
        Me.T_SourceConvertToUCD.Size = New System.Drawing.Size(561, 20)
        Me.T_SourceConvertToUCD.TabIndex = 187
        Me.Label100.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label100.BackColor = System.Drawing.Color.Transparent
        Me.Label100.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label100.Location = New System.Drawing.Point(257, 144)
        Me.Label100.Name = "Label100"
        Me.Label100.Size = New System.Drawing.Size(336, 56)
        Me.Label100.TabIndex = 185
        Me.Label100.Text = "Press  to convert the Source X9.37 file into a Destination file that is compliant" & _
            " with the Universal Change Document 187 format."
        Me.B_ConvertToUCD.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.B_ConvertToUCD.BackColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(27, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.B_ConvertToUCD.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_ConvertToUCD.ForeColor = System.Drawing.SystemColors.Control
        Me.B_ConvertToUCD.Location = New System.Drawing.Point(121, 144)
        Me.B_ConvertToUCD.Name = "B_ConvertToUCD"
        Me.B_ConvertToUCD.Size = New System.Drawing.Size(128, 56)
        Me.B_ConvertToUCD.TabIndex = 184
        Me.B_ConvertToUCD.Text = "Convert to UCD 187"
        Me.B_ConvertToUCD.UseVisualStyleBackColor = False
        Me.B_DestinationConvertToUCD.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(174, Byte), Integer), CType(CType(35, Byte), Integer))
        Me.B_DestinationConvertToUCD.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_DestinationConvertToUCD.ForeColor = System.Drawing.SystemColors.ControlText
        Me.B_DestinationConvertToUCD.Location = New System.Drawing.Point(40, 232)
        Me.B_DestinationConvertToUCD.Name = "B_DestinationConvertToUCD"
        Me.B_DestinationConvertToUCD.Size = New System.Drawing.Size(104, 24)
        Me.B_DestinationConvertToUCD.TabIndex = 182
        Me.B_DestinationConvertToUCD.Text = "Destination:"
        Me.B_DestinationConvertToUCD.UseVisualStyleBackColor = False
        Me.T_DestinationConvertToUCD.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.T_DestinationConvertToUCD.BackColor = System.Drawing.Color.White
        Me.T_DestinationConvertToUCD.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T_DestinationConvertToUCD.Location = New System.Drawing.Point(152, 232)
        Me.T_DestinationConvertToUCD.Name = "T_DestinationConvertToUCD"
        Me.T_DestinationConvertToUCD.Size = New System.Drawing.Size(561, 20)
        Me.T_DestinationConvertToUCD.TabIndex = 183
        Me.TIFFTab.BackColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.TIFFTab.Controls.Add(Me.SourceTIFFCorrectPath)
        Me.TIFFTab.Controls.Add(Me.B_TIFFCorrectSingleFile)
        Me.TIFFTab.Controls.Add(Me.B_TIFFCorrectRepairImages)
        Me.TIFFTab.Controls.Add(Me.Label96)
        Me.TIFFTab.Controls.Add(Me.TIFFCorrectFiles)
        Me.TIFFTab.Controls.Add(Me.DestTIFFCorrectPath)
        Me.TIFFTab.Controls.Add(Me.T_TIFFCorrectorDest)
        Me.TIFFTab.Controls.Add(Me.T_TIFFCorrectorSource)
        Me.TIFFTab.Controls.Add(Me.Label94)
        Me.TIFFTab.Controls.Add(Me.Label95)
        Me.TIFFTab.Location = New System.Drawing.Point(44, 4)
        Me.TIFFTab.Name = "TIFFTab"
        Me.TIFFTab.Size = New System.Drawing.Size(765, 572)
        Me.TIFFTab.TabIndex = 2
        Me.TIFFTab.Text = "TIFF  "
        Me.SourceTIFFCorrectPath.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(174, Byte), Integer), CType(CType(35, Byte), Integer))
        Me.SourceTIFFCorrectPath.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SourceTIFFCorrectPath.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SourceTIFFCorrectPath.Location = New System.Drawing.Point(54, 192)
        Me.SourceTIFFCorrectPath.Name = "SourceTIFFCorrectPath"
        Me.SourceTIFFCorrectPath.Size = New System.Drawing.Size(100, 23)
        Me.SourceTIFFCorrectPath.TabIndex = 219
        Me.SourceTIFFCorrectPath.Text = "Source:"
        Me.SourceTIFFCorrectPath.UseVisualStyleBackColor = False
        Me.Label96.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label96.BackColor = System.Drawing.Color.Transparent
        Me.Label96.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label96.Location = New System.Drawing.Point(258, 334)
        Me.Label96.Name = "Label96"
        Me.Label96.Size = New System.Drawing.Size(471, 55)
        Me.Label96.TabIndex = 216
        Me.Label96.Text = "Press  to read source TIFF and JPEG files, threshold if grayscale, and output bile" & _
            "vel TIFF files that have tags that conform to the X9.100-181 ""Tough TIFF"" specifi" & _
            "cation."
        Me.TIFFCorrectFiles.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.TIFFCorrectFiles.BackColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(27, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.TIFFCorrectFiles.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TIFFCorrectFiles.ForeColor = System.Drawing.SystemColors.Control
        Me.TIFFCorrectFiles.Location = New System.Drawing.Point(55, 342)
        Me.TIFFCorrectFiles.Name = "TIFFCorrectFiles"
        Me.TIFFCorrectFiles.Size = New System.Drawing.Size(187, 36)
        Me.TIFFCorrectFiles.TabIndex = 215
        Me.TIFFCorrectFiles.Text = "Correct Image Files"
        Me.TIFFCorrectFiles.UseVisualStyleBackColor = False
        Me.DestTIFFCorrectPath.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(174, Byte), Integer), CType(CType(35, Byte), Integer))
        Me.DestTIFFCorrectPath.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DestTIFFCorrectPath.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DestTIFFCorrectPath.Location = New System.Drawing.Point(54, 265)
        Me.DestTIFFCorrectPath.Name = "DestTIFFCorrectPath"
        Me.DestTIFFCorrectPath.Size = New System.Drawing.Size(100, 23)
        Me.DestTIFFCorrectPath.TabIndex = 214
        Me.DestTIFFCorrectPath.Text = "Destination:"
        Me.DestTIFFCorrectPath.UseVisualStyleBackColor = False
        Me.T_TIFFCorrectorDest.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.T_TIFFCorrectorDest.BackColor = System.Drawing.Color.White
        Me.T_TIFFCorrectorDest.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T_TIFFCorrectorDest.Location = New System.Drawing.Point(160, 265)
        Me.T_TIFFCorrectorDest.Name = "T_TIFFCorrectorDest"
        Me.T_TIFFCorrectorDest.Size = New System.Drawing.Size(580, 20)
        Me.T_TIFFCorrectorDest.TabIndex = 213
        Me.T_TIFFCorrectorSource.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.T_TIFFCorrectorSource.BackColor = System.Drawing.Color.White
        Me.T_TIFFCorrectorSource.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T_TIFFCorrectorSource.Location = New System.Drawing.Point(160, 193)
        Me.T_TIFFCorrectorSource.Name = "T_TIFFCorrectorSource"
        Me.T_TIFFCorrectorSource.Size = New System.Drawing.Size(580, 20)
        Me.T_TIFFCorrectorSource.TabIndex = 212
        Me.Label94.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label94.BackColor = System.Drawing.Color.Transparent
        Me.Label94.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label94.Location = New System.Drawing.Point(108, 97)
        Me.Label94.Name = "Label94"
        Me.Label94.Size = New System.Drawing.Size(591, 60)
        Me.Label94.TabIndex = 211
        Me.Label94.Text = resources.GetString("Label94.Text")
        Me.Label95.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label95.BackColor = System.Drawing.Color.Transparent
        Me.Label95.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label95.Location = New System.Drawing.Point(201, 40)
        Me.Label95.Name = "Label95"
        Me.Label95.Size = New System.Drawing.Size(457, 25)
        Me.Label95.TabIndex = 210
        Me.Label95.Text = "Copy and Prepare TIFF/JPEG Image Files for X9.37 Integration"
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Location = New System.Drawing.Point(6, 106)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(48, 486)
        Me.Panel1.TabIndex = 172
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.BackColor = System.Drawing.Color.Silver
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(838, 620)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.MainX9QTab)
        Me.Controls.Add(Me.Label10)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Name = "MainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "X9 Qualifier V3.26"
        Me.MainX9QTab.ResumeLayout(False)
        Me.TestTab.ResumeLayout(False)
        Me.TestTab.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabTIFF.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.TabSize.ResumeLayout(False)
        Me.PersonalCheckSize.ResumeLayout(False)
        Me.PersonalCheckSize.PerformLayout()
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox13.PerformLayout()
        Me.GroupBox16.ResumeLayout(False)
        Me.GroupBox16.PerformLayout()
        Me.GroupBox17.ResumeLayout(False)
        Me.GroupBox17.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.ImageDimensions.ResumeLayout(False)
        Me.ImageDimensions.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.TabQuality.ResumeLayout(False)
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox15.PerformLayout()
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox14.PerformLayout()
        Me.FrontTornCorner.ResumeLayout(False)
        Me.FrontTornCorner.PerformLayout()
        Me.ImageDarkness.ResumeLayout(False)
        Me.ImageDarkness.PerformLayout()
        Me.ImageCompSize.ResumeLayout(False)
        Me.ImageCompSize.PerformLayout()
        Me.TabMICR.ResumeLayout(False)
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.FileCharacterType.ResumeLayout(False)
        Me.FileCharacterType.PerformLayout()
        Me.FileByteOrder.ResumeLayout(False)
        Me.FileByteOrder.PerformLayout()
        Me.MICRMatchConf.ResumeLayout(False)
        Me.MICRMatchConf.PerformLayout()
        Me.TabCorrectorSetup.ResumeLayout(False)
        Me.TabCorrectorSetup.PerformLayout()
        Me.TabCorrectMICR.ResumeLayout(False)
        Me.TabCorrectMICR.PerformLayout()
        Me.TabOutput.ResumeLayout(False)
        Me.TabOutput.PerformLayout()
        Me.UCDTab.ResumeLayout(False)
        Me.UCDTab.PerformLayout()
        Me.TIFFTab.ResumeLayout(False)
        Me.TIFFTab.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
