Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    '***************************************************************************************************************
    '***--- METHOD: Initialize Component Part 2 ---***
    '***************************************************************************************************************
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart2()
        '
        'MainX9QTab
        '
        Me.MainX9QTab.Size = New System.Drawing.Size(813, 580)
        Me.MainX9QTab.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.MainX9QTab.TabIndex = 170
        '
        'TestTab
        '
        Me.TestTab.BackColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.TestTab.Controls.Add(Me.T_Filename)
        Me.TestTab.Controls.Add(Me.Panel2)
        Me.TestTab.Controls.Add(Me.SourceFile)
        Me.TestTab.Controls.Add(Me.TabControl1)
        Me.TestTab.Controls.Add(Me.T_QualifierStatus)
        Me.TestTab.Controls.Add(Me.Label5)
        Me.TestTab.Controls.Add(Me.Label4)
        Me.TestTab.Controls.Add(Me.QualifierGo)
        Me.TestTab.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TestTab.Location = New System.Drawing.Point(44, 4)
        Me.TestTab.Name = "TestTab"
        Me.TestTab.Padding = New System.Windows.Forms.Padding(3)
        Me.TestTab.Size = New System.Drawing.Size(765, 572)
        Me.TestTab.TabIndex = 0
        Me.TestTab.Text = "Test   "
        '
        'T_Filename
        '
        Me.T_Filename.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T_Filename.FormattingEnabled = True
        Me.T_Filename.Location = New System.Drawing.Point(112, 26)
        Me.T_Filename.MaxDropDownItems = 5
        Me.T_Filename.Name = "T_Filename"
        Me.T_Filename.Size = New System.Drawing.Size(625, 21)
        Me.T_Filename.TabIndex = 171
        '
        'Panel2
        '
        Me.Panel2.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Panel2.Location = New System.Drawing.Point(571, 192)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(177, 29)
        Me.Panel2.TabIndex = 170
        '
        'SourceFile
        '
        Me.SourceFile.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(174, Byte), Integer), CType(CType(35, Byte), Integer))
        Me.SourceFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SourceFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SourceFile.Location = New System.Drawing.Point(24, 24)
        Me.SourceFile.Name = "SourceFile"
        Me.SourceFile.Size = New System.Drawing.Size(80, 24)
        Me.SourceFile.TabIndex = 0
        Me.SourceFile.Text = "Source:"
        Me.SourceFile.UseVisualStyleBackColor = False
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.TabControl1.Controls.Add(Me.TabTIFF)
        Me.TabControl1.Controls.Add(Me.TabSize)
        Me.TabControl1.Controls.Add(Me.TabQuality)
        Me.TabControl1.Controls.Add(Me.TabMICR)
        Me.TabControl1.Controls.Add(Me.TabCorrectorSetup)
        Me.TabControl1.Controls.Add(Me.TabCorrectMICR)
        Me.TabControl1.Controls.Add(Me.TabOutput)
        Me.TabControl1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl1.ItemSize = New System.Drawing.Size(70, 21)
        Me.TabControl1.Location = New System.Drawing.Point(18, 198)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(718, 365)
        Me.TabControl1.TabIndex = 3
        '
        'TabTIFF
        '
        Me.TabTIFF.BackColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.TabTIFF.Controls.Add(Me.GroupBox6)
        Me.TabTIFF.Controls.Add(Me.GroupBox9)
        Me.TabTIFF.Controls.Add(Me.GroupBox5)
        Me.TabTIFF.Controls.Add(Me.GroupBox1)
        Me.TabTIFF.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.TabTIFF.Location = New System.Drawing.Point(4, 25)
        Me.TabTIFF.Name = "TabTIFF"
        Me.TabTIFF.Size = New System.Drawing.Size(710, 336)
        Me.TabTIFF.TabIndex = 3
        Me.TabTIFF.Text = "Test Selection"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.GroupBox3)
        Me.GroupBox6.Controls.Add(Me.GroupBox2)
        Me.GroupBox6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox6.ForeColor = System.Drawing.Color.Black
        Me.GroupBox6.Location = New System.Drawing.Point(18, 9)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(482, 312)
        Me.GroupBox6.TabIndex = 24
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "TIFF Quality"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.B_OpPrivateTags)
        Me.GroupBox3.Controls.Add(Me.B_OpPrintReady)
        Me.GroupBox3.Controls.Add(Me.B_OpSubFile)
        Me.GroupBox3.Controls.Add(Me.B_OPTIFFOptions)
        Me.GroupBox3.Controls.Add(Me.B_OpMissingTags)
        Me.GroupBox3.Controls.Add(Me.B_OpEndianDir)
        Me.GroupBox3.Controls.Add(Me.B_OpRes200dpi)
        Me.GroupBox3.Controls.Add(Me.B_OpBW)
        Me.GroupBox3.Controls.Add(Me.B_OpDataMismatch)
        Me.GroupBox3.Controls.Add(Me.B_OpWrongDataType)
        Me.GroupBox3.Controls.Add(Me.B_OpNotTIFF)
        Me.GroupBox3.Controls.Add(Me.B_OpMissingImage)
        Me.GroupBox3.Controls.Add(Me.B_OpValidEOFB)
        Me.GroupBox3.Controls.Add(Me.B_OpX937Format)
        Me.GroupBox3.Controls.Add(Me.B_OpResolution)
        Me.GroupBox3.Controls.Add(Me.B_OpCompG4)
        Me.GroupBox3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.Color.Black
        Me.GroupBox3.Location = New System.Drawing.Point(20, 19)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(441, 194)
        Me.GroupBox3.TabIndex = 22
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Variations from X9.100-181"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.B_OpPhotoInterp)
        Me.GroupBox2.Controls.Add(Me.B_OpOrientation)
        Me.GroupBox2.Controls.Add(Me.B_OpMultipleStrips)
        Me.GroupBox2.Controls.Add(Me.B_OpFillOrder)
        Me.GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.Black
        Me.GroupBox2.Location = New System.Drawing.Point(20, 225)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(441, 67)
        Me.GroupBox2.TabIndex = 21
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Variations within X9.100-181"
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.B_OpIRDMicrMismatch)
        Me.GroupBox9.Controls.Add(Me.B_OpMICRMismatch)
        Me.GroupBox9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox9.ForeColor = System.Drawing.Color.Black
        Me.GroupBox9.Location = New System.Drawing.Point(517, 187)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(177, 62)
        Me.GroupBox9.TabIndex = 23
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "MICR Quality"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.B_OpBadChars)
        Me.GroupBox5.Controls.Add(Me.B_OpType)
        Me.GroupBox5.Controls.Add(Me.B_OpBalance)
        Me.GroupBox5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.ForeColor = System.Drawing.Color.Black
        Me.GroupBox5.Location = New System.Drawing.Point(517, 255)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(178, 66)
        Me.GroupBox5.TabIndex = 22
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "X9.37 File Quality"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.B_OpCorners)
        Me.GroupBox1.Controls.Add(Me.B_OpImageSkew)
        Me.GroupBox1.Controls.Add(Me.B_OpSpotNoise)
        Me.GroupBox1.Controls.Add(Me.B_OpImageDarkness)
        Me.GroupBox1.Controls.Add(Me.B_OpDecompression)
        Me.GroupBox1.Controls.Add(Me.B_OpDimensions)
        Me.GroupBox1.Controls.Add(Me.B_OpCompSize)
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Black
        Me.GroupBox1.Location = New System.Drawing.Point(517, 9)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(178, 172)
        Me.GroupBox1.TabIndex = 19
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Image Quality"
        '
        'TabSize
        '
        Me.TabSize.BackColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.TabSize.Controls.Add(Me.Label91)
        Me.TabSize.Controls.Add(Me.PersonalCheckSize)
        Me.TabSize.Controls.Add(Me.GroupBox7)
        Me.TabSize.Controls.Add(Me.ImageDimensions)
        Me.TabSize.Location = New System.Drawing.Point(4, 25)
        Me.TabSize.Name = "TabSize"
        Me.TabSize.Size = New System.Drawing.Size(710, 336)
        Me.TabSize.TabIndex = 9
        Me.TabSize.Text = "  Size"
        '
        'Label91
        '
        Me.Label91.BackColor = System.Drawing.Color.Transparent
        Me.Label91.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label91.Location = New System.Drawing.Point(266, 17)
        Me.Label91.Name = "Label91"
        Me.Label91.Size = New System.Drawing.Size(182, 23)
        Me.Label91.TabIndex = 147
        Me.Label91.Text = "Test Image Size Parameters"
        '
        'PersonalCheckSize
        '
        Me.PersonalCheckSize.Controls.Add(Me.B_DepositSlipAsPCSize)
        Me.PersonalCheckSize.Controls.Add(Me.GroupBox13)
        Me.PersonalCheckSize.Controls.Add(Me.GroupBox17)
        Me.PersonalCheckSize.Controls.Add(Me.T_PCDimMaxHeight)
        Me.PersonalCheckSize.Controls.Add(Me.Label87)
        Me.PersonalCheckSize.Controls.Add(Me.T_PCDimMinHeight)
        Me.PersonalCheckSize.Controls.Add(Me.Label88)
        Me.PersonalCheckSize.Controls.Add(Me.T_PCDimMaxWidth)
        Me.PersonalCheckSize.Controls.Add(Me.Label89)
        Me.PersonalCheckSize.Controls.Add(Me.T_PCDimMinWidth)
        Me.PersonalCheckSize.Controls.Add(Me.Label90)
        Me.PersonalCheckSize.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PersonalCheckSize.ForeColor = System.Drawing.Color.Black
        Me.PersonalCheckSize.Location = New System.Drawing.Point(370, 53)
        Me.PersonalCheckSize.Name = "PersonalCheckSize"
        Me.PersonalCheckSize.Size = New System.Drawing.Size(326, 116)
        Me.PersonalCheckSize.TabIndex = 145
        Me.PersonalCheckSize.TabStop = False
        Me.PersonalCheckSize.Text = "Personal Check Size (inches)"
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.GroupBox16)
        Me.GroupBox13.Controls.Add(Me.TextBox25)
        Me.GroupBox13.Controls.Add(Me.Label77)
        Me.GroupBox13.Controls.Add(Me.TextBox26)
        Me.GroupBox13.Controls.Add(Me.Label78)
        Me.GroupBox13.Controls.Add(Me.TextBox27)
        Me.GroupBox13.Controls.Add(Me.Label79)
        Me.GroupBox13.Controls.Add(Me.TextBox28)
        Me.GroupBox13.Controls.Add(Me.Label80)
        Me.GroupBox13.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox13.ForeColor = System.Drawing.Color.Black
        Me.GroupBox13.Location = New System.Drawing.Point(3, 199)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Size = New System.Drawing.Size(323, 90)
        Me.GroupBox13.TabIndex = 144
        Me.GroupBox13.TabStop = False
        Me.GroupBox13.Text = "Image Dimensions (inches)"
        '
        'GroupBox16
        '
        Me.GroupBox16.Controls.Add(Me.TextBox19)
        Me.GroupBox16.Controls.Add(Me.Label71)
        Me.GroupBox16.Controls.Add(Me.TextBox20)
        Me.GroupBox16.Controls.Add(Me.Label72)
        Me.GroupBox16.Controls.Add(Me.TextBox21)
        Me.GroupBox16.Controls.Add(Me.Label73)
        Me.GroupBox16.Controls.Add(Me.TextBox22)
        Me.GroupBox16.Controls.Add(Me.Label74)
        Me.GroupBox16.Controls.Add(Me.TextBox23)
        Me.GroupBox16.Controls.Add(Me.Label75)
        Me.GroupBox16.Controls.Add(Me.TextBox24)
        Me.GroupBox16.Controls.Add(Me.Label76)
        Me.GroupBox16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox16.ForeColor = System.Drawing.Color.Black
        Me.GroupBox16.Location = New System.Drawing.Point(356, 8)
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.Size = New System.Drawing.Size(323, 129)
        Me.GroupBox16.TabIndex = 143
        Me.GroupBox16.TabStop = False
        Me.GroupBox16.Text = "Image Dimensions (inches)"
        '
        'TextBox19
        '
        Me.TextBox19.Location = New System.Drawing.Point(218, 101)
        Me.TextBox19.Name = "TextBox19"
        Me.TextBox19.Size = New System.Drawing.Size(64, 20)
        Me.TextBox19.TabIndex = 142
        Me.TextBox19.Text = "0"
        '
        'Label71
        '
        Me.Label71.Location = New System.Drawing.Point(32, 100)
        Me.Label71.Name = "Label71"
        Me.Label71.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label71.Size = New System.Drawing.Size(183, 22)
        Me.Label71.TabIndex = 141
        Me.Label71.Text = "Front/Back Max Width Delta:"
        Me.Label71.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBox20
        '
        Me.TextBox20.Location = New System.Drawing.Point(218, 77)
        Me.TextBox20.Name = "TextBox20"
        Me.TextBox20.Size = New System.Drawing.Size(64, 20)
        Me.TextBox20.TabIndex = 140
        Me.TextBox20.Text = "0"
        '
        'Label72
        '
        Me.Label72.Location = New System.Drawing.Point(32, 76)
        Me.Label72.Name = "Label72"
        Me.Label72.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label72.Size = New System.Drawing.Size(183, 22)
        Me.Label72.TabIndex = 139
        Me.Label72.Text = "Front/Back Max Height Delta:"
        Me.Label72.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBox21
        '
        Me.TextBox21.Location = New System.Drawing.Point(245, 48)
        Me.TextBox21.Name = "TextBox21"
        Me.TextBox21.Size = New System.Drawing.Size(64, 20)
        Me.TextBox21.TabIndex = 3
        Me.TextBox21.Text = "0"
        '
        'Label73
        '
        Me.Label73.Location = New System.Drawing.Point(159, 48)
        Me.Label73.Name = "Label73"
        Me.Label73.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label73.Size = New System.Drawing.Size(80, 22)
        Me.Label73.TabIndex = 138
        Me.Label73.Text = "Max Height:"
        Me.Label73.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBox22
        '
        Me.TextBox22.Location = New System.Drawing.Point(245, 24)
        Me.TextBox22.Name = "TextBox22"
        Me.TextBox22.Size = New System.Drawing.Size(64, 20)
        Me.TextBox22.TabIndex = 2
        Me.TextBox22.Text = "0"
        '
        'Label74
        '
        Me.Label74.Location = New System.Drawing.Point(159, 24)
        Me.Label74.Name = "Label74"
        Me.Label74.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label74.Size = New System.Drawing.Size(80, 22)
        Me.Label74.TabIndex = 136
        Me.Label74.Text = "Min Height:"
        Me.Label74.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBox23
        '
        Me.TextBox23.Location = New System.Drawing.Point(93, 48)
        Me.TextBox23.Name = "TextBox23"
        Me.TextBox23.Size = New System.Drawing.Size(55, 20)
        Me.TextBox23.TabIndex = 1
        Me.TextBox23.Text = "0"
        '
        'Label75
        '
        Me.Label75.Location = New System.Drawing.Point(6, 48)
        Me.Label75.Name = "Label75"
        Me.Label75.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label75.Size = New System.Drawing.Size(81, 22)
        Me.Label75.TabIndex = 134
        Me.Label75.Text = "Max Width:"
        Me.Label75.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBox24
        '
        Me.TextBox24.Location = New System.Drawing.Point(93, 24)
        Me.TextBox24.Name = "TextBox24"
        Me.TextBox24.Size = New System.Drawing.Size(55, 20)
        Me.TextBox24.TabIndex = 0
        Me.TextBox24.Text = "0"
        '
        'Label76
        '
        Me.Label76.Location = New System.Drawing.Point(6, 24)
        Me.Label76.Name = "Label76"
        Me.Label76.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label76.Size = New System.Drawing.Size(81, 22)
        Me.Label76.TabIndex = 132
        Me.Label76.Text = "Min Width:"
        Me.Label76.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBox25
        '
        Me.TextBox25.Location = New System.Drawing.Point(245, 53)
        Me.TextBox25.Name = "TextBox25"
        Me.TextBox25.Size = New System.Drawing.Size(64, 21)
        Me.TextBox25.TabIndex = 3
        Me.TextBox25.Text = "0"
        '
        'Label77
        '
        Me.Label77.Location = New System.Drawing.Point(159, 53)
        Me.Label77.Name = "Label77"
        Me.Label77.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label77.Size = New System.Drawing.Size(80, 22)
        Me.Label77.TabIndex = 138
        Me.Label77.Text = "Max Height:"
        Me.Label77.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBox26
        '
        Me.TextBox26.Location = New System.Drawing.Point(245, 24)
        Me.TextBox26.Name = "TextBox26"
        Me.TextBox26.Size = New System.Drawing.Size(64, 21)
        Me.TextBox26.TabIndex = 2
        Me.TextBox26.Text = "0"
        '
        'Label78
        '
        Me.Label78.Location = New System.Drawing.Point(159, 24)
        Me.Label78.Name = "Label78"
        Me.Label78.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label78.Size = New System.Drawing.Size(80, 22)
        Me.Label78.TabIndex = 136
        Me.Label78.Text = "Min Height:"
        Me.Label78.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBox27
        '
        Me.TextBox27.Location = New System.Drawing.Point(93, 53)
        Me.TextBox27.Name = "TextBox27"
        Me.TextBox27.Size = New System.Drawing.Size(55, 21)
        Me.TextBox27.TabIndex = 1
        Me.TextBox27.Text = "0"
        '
        'Label79
        '
        Me.Label79.Location = New System.Drawing.Point(6, 53)
        Me.Label79.Name = "Label79"
        Me.Label79.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label79.Size = New System.Drawing.Size(81, 22)
        Me.Label79.TabIndex = 134
        Me.Label79.Text = "Max Width:"
        Me.Label79.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBox28
        '
        Me.TextBox28.Location = New System.Drawing.Point(93, 24)
        Me.TextBox28.Name = "TextBox28"
        Me.TextBox28.Size = New System.Drawing.Size(55, 21)
        Me.TextBox28.TabIndex = 0
        Me.TextBox28.Text = "0"
        '
        'Label80
        '
        Me.Label80.Location = New System.Drawing.Point(6, 24)
        Me.Label80.Name = "Label80"
        Me.Label80.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label80.Size = New System.Drawing.Size(81, 22)
        Me.Label80.TabIndex = 132
        Me.Label80.Text = "Min Width:"
        Me.Label80.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox17
        '
        Me.GroupBox17.Controls.Add(Me.TextBox29)
        Me.GroupBox17.Controls.Add(Me.Label81)
        Me.GroupBox17.Controls.Add(Me.TextBox30)
        Me.GroupBox17.Controls.Add(Me.Label82)
        Me.GroupBox17.Controls.Add(Me.TextBox31)
        Me.GroupBox17.Controls.Add(Me.Label83)
        Me.GroupBox17.Controls.Add(Me.TextBox32)
        Me.GroupBox17.Controls.Add(Me.Label84)
        Me.GroupBox17.Controls.Add(Me.TextBox33)
        Me.GroupBox17.Controls.Add(Me.Label85)
        Me.GroupBox17.Controls.Add(Me.TextBox34)
        Me.GroupBox17.Controls.Add(Me.Label86)
        Me.GroupBox17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox17.ForeColor = System.Drawing.Color.Black
        Me.GroupBox17.Location = New System.Drawing.Point(356, 8)
        Me.GroupBox17.Name = "GroupBox17"
        Me.GroupBox17.Size = New System.Drawing.Size(323, 129)
        Me.GroupBox17.TabIndex = 143
        Me.GroupBox17.TabStop = False
        Me.GroupBox17.Text = "Image Dimensions (inches)"
        '
        'TextBox29
        '
        Me.TextBox29.Location = New System.Drawing.Point(218, 101)
        Me.TextBox29.Name = "TextBox29"
        Me.TextBox29.Size = New System.Drawing.Size(64, 20)
        Me.TextBox29.TabIndex = 142
        Me.TextBox29.Text = "0"
        '
        'Label81
        '
        Me.Label81.Location = New System.Drawing.Point(32, 100)
        Me.Label81.Name = "Label81"
        Me.Label81.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label81.Size = New System.Drawing.Size(183, 22)
        Me.Label81.TabIndex = 141
        Me.Label81.Text = "Front/Back Max Width Delta:"
        Me.Label81.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBox30
        '
        Me.TextBox30.Location = New System.Drawing.Point(218, 77)
        Me.TextBox30.Name = "TextBox30"
        Me.TextBox30.Size = New System.Drawing.Size(64, 20)
        Me.TextBox30.TabIndex = 140
        Me.TextBox30.Text = "0"
        '
        'Label82
        '
        Me.Label82.Location = New System.Drawing.Point(32, 76)
        Me.Label82.Name = "Label82"
        Me.Label82.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label82.Size = New System.Drawing.Size(183, 22)
        Me.Label82.TabIndex = 139
        Me.Label82.Text = "Front/Back Max Height Delta:"
        Me.Label82.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBox31
        '
        Me.TextBox31.Location = New System.Drawing.Point(245, 48)
        Me.TextBox31.Name = "TextBox31"
        Me.TextBox31.Size = New System.Drawing.Size(64, 20)
        Me.TextBox31.TabIndex = 3
        Me.TextBox31.Text = "0"
        '
        'Label83
        '
        Me.Label83.Location = New System.Drawing.Point(159, 48)
        Me.Label83.Name = "Label83"
        Me.Label83.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label83.Size = New System.Drawing.Size(80, 22)
        Me.Label83.TabIndex = 138
        Me.Label83.Text = "Max Height:"
        Me.Label83.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBox32
        '
        Me.TextBox32.Location = New System.Drawing.Point(245, 24)
        Me.TextBox32.Name = "TextBox32"
        Me.TextBox32.Size = New System.Drawing.Size(64, 20)
        Me.TextBox32.TabIndex = 2
        Me.TextBox32.Text = "0"
        '
        'Label84
        '
        Me.Label84.Location = New System.Drawing.Point(159, 24)
        Me.Label84.Name = "Label84"
        Me.Label84.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label84.Size = New System.Drawing.Size(80, 22)
        Me.Label84.TabIndex = 136
        Me.Label84.Text = "Min Height:"
        Me.Label84.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBox33
        '
        Me.TextBox33.Location = New System.Drawing.Point(93, 48)
        Me.TextBox33.Name = "TextBox33"
        Me.TextBox33.Size = New System.Drawing.Size(55, 20)
        Me.TextBox33.TabIndex = 1
        Me.TextBox33.Text = "0"
        '
        'Label85
        '
        Me.Label85.Location = New System.Drawing.Point(6, 48)
        Me.Label85.Name = "Label85"
        Me.Label85.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label85.Size = New System.Drawing.Size(81, 22)
        Me.Label85.TabIndex = 134
        Me.Label85.Text = "Max Width:"
        Me.Label85.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBox34
        '
        Me.TextBox34.Location = New System.Drawing.Point(93, 24)
        Me.TextBox34.Name = "TextBox34"
        Me.TextBox34.Size = New System.Drawing.Size(55, 20)
        Me.TextBox34.TabIndex = 0
        Me.TextBox34.Text = "0"
        '
        'Label86
        '
        Me.Label86.Location = New System.Drawing.Point(6, 24)
        Me.Label86.Name = "Label86"
        Me.Label86.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label86.Size = New System.Drawing.Size(81, 22)
        Me.Label86.TabIndex = 132
        Me.Label86.Text = "Min Width:"
        Me.Label86.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'T_PCDimMaxHeight
        '
        Me.T_PCDimMaxHeight.BackColor = System.Drawing.Color.White
        Me.T_PCDimMaxHeight.Location = New System.Drawing.Point(245, 47)
        Me.T_PCDimMaxHeight.Name = "T_PCDimMaxHeight"
        Me.T_PCDimMaxHeight.Size = New System.Drawing.Size(64, 21)
        Me.T_PCDimMaxHeight.TabIndex = 3
        Me.T_PCDimMaxHeight.Text = "0"
        '
        'Label87
        '
        Me.Label87.Location = New System.Drawing.Point(159, 47)
        Me.Label87.Name = "Label87"
        Me.Label87.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label87.Size = New System.Drawing.Size(80, 22)
        Me.Label87.TabIndex = 138
        Me.Label87.Text = "Max Height:"
        Me.Label87.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'T_PCDimMinHeight
        '
        Me.T_PCDimMinHeight.BackColor = System.Drawing.Color.White
        Me.T_PCDimMinHeight.Location = New System.Drawing.Point(245, 21)
        Me.T_PCDimMinHeight.Name = "T_PCDimMinHeight"
        Me.T_PCDimMinHeight.Size = New System.Drawing.Size(64, 21)
        Me.T_PCDimMinHeight.TabIndex = 2
        Me.T_PCDimMinHeight.Text = "0"
        '
        'Label88
        '
        Me.Label88.Location = New System.Drawing.Point(159, 21)
        Me.Label88.Name = "Label88"
        Me.Label88.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label88.Size = New System.Drawing.Size(80, 22)
        Me.Label88.TabIndex = 136
        Me.Label88.Text = "Min Height:"
        Me.Label88.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'T_PCDimMaxWidth
        '
        Me.T_PCDimMaxWidth.BackColor = System.Drawing.Color.White
        Me.T_PCDimMaxWidth.Location = New System.Drawing.Point(93, 47)
        Me.T_PCDimMaxWidth.Name = "T_PCDimMaxWidth"
        Me.T_PCDimMaxWidth.Size = New System.Drawing.Size(55, 21)
        Me.T_PCDimMaxWidth.TabIndex = 1
        Me.T_PCDimMaxWidth.Text = "0"
        '
        'Label89
        '
        Me.Label89.Location = New System.Drawing.Point(6, 47)
        Me.Label89.Name = "Label89"
        Me.Label89.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label89.Size = New System.Drawing.Size(81, 22)
        Me.Label89.TabIndex = 134
        Me.Label89.Text = "Max Width:"
        Me.Label89.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'T_PCDimMinWidth
        '
        Me.T_PCDimMinWidth.BackColor = System.Drawing.Color.White
        Me.T_PCDimMinWidth.Location = New System.Drawing.Point(93, 21)
        Me.T_PCDimMinWidth.Name = "T_PCDimMinWidth"
        Me.T_PCDimMinWidth.Size = New System.Drawing.Size(55, 21)
        Me.T_PCDimMinWidth.TabIndex = 0
        Me.T_PCDimMinWidth.Text = "0"
        '
        'Label90
        '
        Me.Label90.Location = New System.Drawing.Point(6, 21)
        Me.Label90.Name = "Label90"
        Me.Label90.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label90.Size = New System.Drawing.Size(81, 22)
        Me.Label90.TabIndex = 132
        Me.Label90.Text = "Min Width:"
        Me.Label90.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.GroupBox11)
        Me.GroupBox7.Controls.Add(Me.T_DimMaxWidthDelta)
        Me.GroupBox7.Controls.Add(Me.Label8)
        Me.GroupBox7.Controls.Add(Me.T_DimMaxHeightDelta)
        Me.GroupBox7.Controls.Add(Me.Label6)
        Me.GroupBox7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox7.ForeColor = System.Drawing.Color.Black
        Me.GroupBox7.Location = New System.Drawing.Point(106, 155)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(239, 76)
        Me.GroupBox7.TabIndex = 146
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Front/Back Dim. Comparison (inches)"
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.TextBox17)
        Me.GroupBox11.Controls.Add(Me.Label52)
        Me.GroupBox11.Controls.Add(Me.TextBox18)
        Me.GroupBox11.Controls.Add(Me.Label53)
        Me.GroupBox11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox11.Location = New System.Drawing.Point(3, 103)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(323, 86)
        Me.GroupBox11.TabIndex = 147
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Front/Back Dimension Comparison (inches)"
        '
        'TextBox17
        '
        Me.TextBox17.Location = New System.Drawing.Point(198, 51)
        Me.TextBox17.Name = "TextBox17"
        Me.TextBox17.Size = New System.Drawing.Size(64, 21)
        Me.TextBox17.TabIndex = 146
        Me.TextBox17.Text = "0"
        '
        'Label52
        '
        Me.Label52.Location = New System.Drawing.Point(38, 50)
        Me.Label52.Name = "Label52"
        Me.Label52.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label52.Size = New System.Drawing.Size(154, 22)
        Me.Label52.TabIndex = 145
        Me.Label52.Text = "Max Width Difference:"
        Me.Label52.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBox18
        '
        Me.TextBox18.Location = New System.Drawing.Point(198, 21)
        Me.TextBox18.Name = "TextBox18"
        Me.TextBox18.Size = New System.Drawing.Size(64, 21)
        Me.TextBox18.TabIndex = 144
        Me.TextBox18.Text = "0"
        '
        'Label53
        '
        Me.Label53.Location = New System.Drawing.Point(41, 20)
        Me.Label53.Name = "Label53"
        Me.Label53.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label53.Size = New System.Drawing.Size(151, 22)
        Me.Label53.TabIndex = 143
        Me.Label53.Text = " Max Height Difference:"
        Me.Label53.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'T_DimMaxWidthDelta
        '
        Me.T_DimMaxWidthDelta.BackColor = System.Drawing.Color.White
        Me.T_DimMaxWidthDelta.Location = New System.Drawing.Point(164, 45)
        Me.T_DimMaxWidthDelta.Name = "T_DimMaxWidthDelta"
        Me.T_DimMaxWidthDelta.Size = New System.Drawing.Size(45, 21)
        Me.T_DimMaxWidthDelta.TabIndex = 146
        Me.T_DimMaxWidthDelta.Text = "0"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(20, 44)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(140, 22)
        Me.Label8.TabIndex = 145
        Me.Label8.Text = "Max Width Difference:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'T_DimMaxHeightDelta
        '
        Me.T_DimMaxHeightDelta.BackColor = System.Drawing.Color.White
        Me.T_DimMaxHeightDelta.Location = New System.Drawing.Point(164, 19)
        Me.T_DimMaxHeightDelta.Name = "T_DimMaxHeightDelta"
        Me.T_DimMaxHeightDelta.Size = New System.Drawing.Size(45, 21)
        Me.T_DimMaxHeightDelta.TabIndex = 144
        Me.T_DimMaxHeightDelta.Text = "0"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(20, 19)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(140, 22)
        Me.Label6.TabIndex = 143
        Me.Label6.Text = " Max Height Difference:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ImageDimensions
        '
        Me.ImageDimensions.Controls.Add(Me.GroupBox8)
        Me.ImageDimensions.Controls.Add(Me.GroupBox4)
        Me.ImageDimensions.Controls.Add(Me.T_DimMaxHeight)
        Me.ImageDimensions.Controls.Add(Me.Label29)
        Me.ImageDimensions.Controls.Add(Me.T_DimMinHeight)
        Me.ImageDimensions.Controls.Add(Me.Label30)
        Me.ImageDimensions.Controls.Add(Me.T_DimMaxWidth)
        Me.ImageDimensions.Controls.Add(Me.Label31)
        Me.ImageDimensions.Controls.Add(Me.T_DimMinWidth)
        Me.ImageDimensions.Controls.Add(Me.Label32)
        Me.ImageDimensions.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ImageDimensions.ForeColor = System.Drawing.Color.Black
        Me.ImageDimensions.Location = New System.Drawing.Point(20, 54)
        Me.ImageDimensions.Name = "ImageDimensions"
        Me.ImageDimensions.Size = New System.Drawing.Size(326, 81)
        Me.ImageDimensions.TabIndex = 143
        Me.ImageDimensions.TabStop = False
        Me.ImageDimensions.Text = "Image Dimensions (inches)"
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.GroupBox10)
        Me.GroupBox8.Controls.Add(Me.TextBox13)
        Me.GroupBox8.Controls.Add(Me.Label48)
        Me.GroupBox8.Controls.Add(Me.TextBox14)
        Me.GroupBox8.Controls.Add(Me.Label49)
        Me.GroupBox8.Controls.Add(Me.TextBox15)
        Me.GroupBox8.Controls.Add(Me.Label50)
        Me.GroupBox8.Controls.Add(Me.TextBox16)
        Me.GroupBox8.Controls.Add(Me.Label51)
        Me.GroupBox8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox8.ForeColor = System.Drawing.Color.Black
        Me.GroupBox8.Location = New System.Drawing.Point(3, 199)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(323, 90)
        Me.GroupBox8.TabIndex = 144
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Image Dimensions (inches)"
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.TextBox7)
        Me.GroupBox10.Controls.Add(Me.Label42)
        Me.GroupBox10.Controls.Add(Me.TextBox8)
        Me.GroupBox10.Controls.Add(Me.Label43)
        Me.GroupBox10.Controls.Add(Me.TextBox9)
        Me.GroupBox10.Controls.Add(Me.Label44)
        Me.GroupBox10.Controls.Add(Me.TextBox10)
        Me.GroupBox10.Controls.Add(Me.Label45)
        Me.GroupBox10.Controls.Add(Me.TextBox11)
        Me.GroupBox10.Controls.Add(Me.Label46)
        Me.GroupBox10.Controls.Add(Me.TextBox12)
        Me.GroupBox10.Controls.Add(Me.Label47)
        Me.GroupBox10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox10.ForeColor = System.Drawing.Color.Black
        Me.GroupBox10.Location = New System.Drawing.Point(356, 8)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(323, 129)
        Me.GroupBox10.TabIndex = 143
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Image Dimensions (inches)"
        '
        'TextBox7
        '
        Me.TextBox7.Location = New System.Drawing.Point(218, 101)
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New System.Drawing.Size(64, 20)
        Me.TextBox7.TabIndex = 142
        Me.TextBox7.Text = "0"
        '
        'Label42
        '
        Me.Label42.Location = New System.Drawing.Point(32, 100)
        Me.Label42.Name = "Label42"
        Me.Label42.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label42.Size = New System.Drawing.Size(183, 22)
        Me.Label42.TabIndex = 141
        Me.Label42.Text = "Front/Back Max Width Delta:"
        Me.Label42.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBox8
        '
        Me.TextBox8.Location = New System.Drawing.Point(218, 77)
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New System.Drawing.Size(64, 20)
        Me.TextBox8.TabIndex = 140
        Me.TextBox8.Text = "0"
        '
        'Label43
        '
        Me.Label43.Location = New System.Drawing.Point(32, 76)
        Me.Label43.Name = "Label43"
        Me.Label43.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label43.Size = New System.Drawing.Size(183, 22)
        Me.Label43.TabIndex = 139
        Me.Label43.Text = "Front/Back Max Height Delta:"
        Me.Label43.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBox9
        '
        Me.TextBox9.Location = New System.Drawing.Point(245, 48)
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.Size = New System.Drawing.Size(64, 20)
        Me.TextBox9.TabIndex = 3
        Me.TextBox9.Text = "0"
        '
        'Label44
        '
        Me.Label44.Location = New System.Drawing.Point(159, 48)
        Me.Label44.Name = "Label44"
        Me.Label44.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label44.Size = New System.Drawing.Size(80, 22)
        Me.Label44.TabIndex = 138
        Me.Label44.Text = "Max Height:"
        Me.Label44.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBox10
        '
        Me.TextBox10.Location = New System.Drawing.Point(245, 24)
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.Size = New System.Drawing.Size(64, 20)
        Me.TextBox10.TabIndex = 2
        Me.TextBox10.Text = "0"
        '
        'Label45
        '
        Me.Label45.Location = New System.Drawing.Point(159, 24)
        Me.Label45.Name = "Label45"
        Me.Label45.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label45.Size = New System.Drawing.Size(80, 22)
        Me.Label45.TabIndex = 136
        Me.Label45.Text = "Min Height:"
        Me.Label45.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBox11
        '
        Me.TextBox11.Location = New System.Drawing.Point(93, 48)
        Me.TextBox11.Name = "TextBox11"
        Me.TextBox11.Size = New System.Drawing.Size(55, 20)
        Me.TextBox11.TabIndex = 1
        Me.TextBox11.Text = "0"
        '
        'Label46
        '
        Me.Label46.Location = New System.Drawing.Point(6, 48)
        Me.Label46.Name = "Label46"
        Me.Label46.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label46.Size = New System.Drawing.Size(81, 22)
        Me.Label46.TabIndex = 134
        Me.Label46.Text = "Max Width:"
        Me.Label46.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBox12
        '
        Me.TextBox12.Location = New System.Drawing.Point(93, 24)
        Me.TextBox12.Name = "TextBox12"
        Me.TextBox12.Size = New System.Drawing.Size(55, 20)
        Me.TextBox12.TabIndex = 0
        Me.TextBox12.Text = "0"
        '
        'Label47
        '
        Me.Label47.Location = New System.Drawing.Point(6, 24)
        Me.Label47.Name = "Label47"
        Me.Label47.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label47.Size = New System.Drawing.Size(81, 22)
        Me.Label47.TabIndex = 132
        Me.Label47.Text = "Min Width:"
        Me.Label47.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBox13
        '
        Me.TextBox13.Location = New System.Drawing.Point(245, 53)
        Me.TextBox13.Name = "TextBox13"
        Me.TextBox13.Size = New System.Drawing.Size(64, 21)
        Me.TextBox13.TabIndex = 3
        Me.TextBox13.Text = "0"
        '
        'Label48
        '
        Me.Label48.Location = New System.Drawing.Point(159, 53)
        Me.Label48.Name = "Label48"
        Me.Label48.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label48.Size = New System.Drawing.Size(80, 22)
        Me.Label48.TabIndex = 138
        Me.Label48.Text = "Max Height:"
        Me.Label48.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBox14
        '
        Me.TextBox14.Location = New System.Drawing.Point(245, 24)
        Me.TextBox14.Name = "TextBox14"
        Me.TextBox14.Size = New System.Drawing.Size(64, 21)
        Me.TextBox14.TabIndex = 2
        Me.TextBox14.Text = "0"
        '
        'Label49
        '
        Me.Label49.Location = New System.Drawing.Point(159, 24)
        Me.Label49.Name = "Label49"
        Me.Label49.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label49.Size = New System.Drawing.Size(80, 22)
        Me.Label49.TabIndex = 136
        Me.Label49.Text = "Min Height:"
        Me.Label49.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBox15
        '
        Me.TextBox15.Location = New System.Drawing.Point(93, 53)
        Me.TextBox15.Name = "TextBox15"
        Me.TextBox15.Size = New System.Drawing.Size(55, 21)
        Me.TextBox15.TabIndex = 1
        Me.TextBox15.Text = "0"
        '
        'Label50
        '
        Me.Label50.Location = New System.Drawing.Point(6, 53)
        Me.Label50.Name = "Label50"
        Me.Label50.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label50.Size = New System.Drawing.Size(81, 22)
        Me.Label50.TabIndex = 134
        Me.Label50.Text = "Max Width:"
        Me.Label50.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBox16
        '
        Me.TextBox16.Location = New System.Drawing.Point(93, 24)
        Me.TextBox16.Name = "TextBox16"
        Me.TextBox16.Size = New System.Drawing.Size(55, 21)
        Me.TextBox16.TabIndex = 0
        Me.TextBox16.Text = "0"
        '
        'Label51
        '
        Me.Label51.Location = New System.Drawing.Point(6, 24)
        Me.Label51.Name = "Label51"
        Me.Label51.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label51.Size = New System.Drawing.Size(81, 22)
        Me.Label51.TabIndex = 132
        Me.Label51.Text = "Min Width:"
        Me.Label51.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.TextBox1)
        Me.GroupBox4.Controls.Add(Me.Label12)
        Me.GroupBox4.Controls.Add(Me.TextBox2)
        Me.GroupBox4.Controls.Add(Me.Label14)
        Me.GroupBox4.Controls.Add(Me.TextBox3)
        Me.GroupBox4.Controls.Add(Me.Label21)
        Me.GroupBox4.Controls.Add(Me.TextBox4)
        Me.GroupBox4.Controls.Add(Me.Label22)
        Me.GroupBox4.Controls.Add(Me.TextBox5)
        Me.GroupBox4.Controls.Add(Me.Label23)
        Me.GroupBox4.Controls.Add(Me.TextBox6)
        Me.GroupBox4.Controls.Add(Me.Label24)
        Me.GroupBox4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.ForeColor = System.Drawing.Color.Black
        Me.GroupBox4.Location = New System.Drawing.Point(356, 8)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(323, 129)
        Me.GroupBox4.TabIndex = 143
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Image Dimensions (inches)"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(218, 101)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(64, 20)
        Me.TextBox1.TabIndex = 142
        Me.TextBox1.Text = "0"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(32, 100)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(183, 22)
        Me.Label12.TabIndex = 141
        Me.Label12.Text = "Front/Back Max Width Delta:"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(218, 77)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(64, 20)
        Me.TextBox2.TabIndex = 140
        Me.TextBox2.Text = "0"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(32, 76)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(183, 22)
        Me.Label14.TabIndex = 139
        Me.Label14.Text = "Front/Back Max Height Delta:"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(245, 48)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(64, 20)
        Me.TextBox3.TabIndex = 3
        Me.TextBox3.Text = "0"
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(159, 48)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(80, 22)
        Me.Label21.TabIndex = 138
        Me.Label21.Text = "Max Height:"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(245, 24)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(64, 20)
        Me.TextBox4.TabIndex = 2
        Me.TextBox4.Text = "0"
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(159, 24)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(80, 22)
        Me.Label22.TabIndex = 136
        Me.Label22.Text = "Min Height:"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(93, 48)
        Me.TextBox5.Name = "TextBox5"
    End Sub

End Class
