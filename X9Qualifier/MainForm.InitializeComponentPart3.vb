Partial Public Class MainForm
    Inherits System.Windows.Forms.Form


    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart3()
        '
        'TextBox5
        '
        Me.TextBox5.Size = New System.Drawing.Size(55, 20)
        Me.TextBox5.TabIndex = 1
        Me.TextBox5.Text = "0"
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(6, 48)
        Me.Label23.Name = "Label23"
        Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label23.Size = New System.Drawing.Size(81, 22)
        Me.Label23.TabIndex = 134
        Me.Label23.Text = "Max Width:"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(93, 24)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(55, 20)
        Me.TextBox6.TabIndex = 0
        Me.TextBox6.Text = "0"
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(6, 24)
        Me.Label24.Name = "Label24"
        Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label24.Size = New System.Drawing.Size(81, 22)
        Me.Label24.TabIndex = 132
        Me.Label24.Text = "Min Width:"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'T_DimMaxHeight
        '
        Me.T_DimMaxHeight.BackColor = System.Drawing.Color.White
        Me.T_DimMaxHeight.Location = New System.Drawing.Point(245, 47)
        Me.T_DimMaxHeight.Name = "T_DimMaxHeight"
        Me.T_DimMaxHeight.Size = New System.Drawing.Size(64, 21)
        Me.T_DimMaxHeight.TabIndex = 3
        Me.T_DimMaxHeight.Text = "0"
        '
        'Label29
        '
        Me.Label29.Location = New System.Drawing.Point(159, 47)
        Me.Label29.Name = "Label29"
        Me.Label29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label29.Size = New System.Drawing.Size(80, 22)
        Me.Label29.TabIndex = 138
        Me.Label29.Text = "Max Height:"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'T_DimMinHeight
        '
        Me.T_DimMinHeight.BackColor = System.Drawing.Color.White
        Me.T_DimMinHeight.Location = New System.Drawing.Point(245, 21)
        Me.T_DimMinHeight.Name = "T_DimMinHeight"
        Me.T_DimMinHeight.Size = New System.Drawing.Size(64, 21)
        Me.T_DimMinHeight.TabIndex = 2
        Me.T_DimMinHeight.Text = "0"
        '
        'Label30
        '
        Me.Label30.Location = New System.Drawing.Point(159, 21)
        Me.Label30.Name = "Label30"
        Me.Label30.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label30.Size = New System.Drawing.Size(80, 22)
        Me.Label30.TabIndex = 136
        Me.Label30.Text = "Min Height:"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'T_DimMaxWidth
        '
        Me.T_DimMaxWidth.BackColor = System.Drawing.Color.White
        Me.T_DimMaxWidth.Location = New System.Drawing.Point(93, 47)
        Me.T_DimMaxWidth.Name = "T_DimMaxWidth"
        Me.T_DimMaxWidth.Size = New System.Drawing.Size(55, 21)
        Me.T_DimMaxWidth.TabIndex = 1
        Me.T_DimMaxWidth.Text = "0"
        '
        'Label31
        '
        Me.Label31.Location = New System.Drawing.Point(6, 47)
        Me.Label31.Name = "Label31"
        Me.Label31.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label31.Size = New System.Drawing.Size(81, 22)
        Me.Label31.TabIndex = 134
        Me.Label31.Text = "Max Width:"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'T_DimMinWidth
        '
        Me.T_DimMinWidth.BackColor = System.Drawing.Color.White
        Me.T_DimMinWidth.Location = New System.Drawing.Point(93, 21)
        Me.T_DimMinWidth.Name = "T_DimMinWidth"
        Me.T_DimMinWidth.Size = New System.Drawing.Size(55, 21)
        Me.T_DimMinWidth.TabIndex = 0
        Me.T_DimMinWidth.Text = "0"
        '
        'Label32
        '
        Me.Label32.Location = New System.Drawing.Point(6, 21)
        Me.Label32.Name = "Label32"
        Me.Label32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label32.Size = New System.Drawing.Size(81, 22)
        Me.Label32.TabIndex = 132
        Me.Label32.Text = "Min Width:"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TabQuality
        '
        Me.TabQuality.BackColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.TabQuality.Controls.Add(Me.Label92)
        Me.TabQuality.Controls.Add(Me.GroupBox15)
        Me.TabQuality.Controls.Add(Me.GroupBox14)
        Me.TabQuality.Controls.Add(Me.FrontTornCorner)
        Me.TabQuality.Controls.Add(Me.ImageDarkness)
        Me.TabQuality.Controls.Add(Me.ImageCompSize)
        Me.TabQuality.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabQuality.Location = New System.Drawing.Point(4, 25)
        Me.TabQuality.Name = "TabQuality"
        Me.TabQuality.Size = New System.Drawing.Size(710, 336)
        Me.TabQuality.TabIndex = 4
        Me.TabQuality.Text = " Quality"
        '
        'Label92
        '
        Me.Label92.BackColor = System.Drawing.Color.Transparent
        Me.Label92.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label92.Location = New System.Drawing.Point(260, 16)
        Me.Label92.Name = "Label92"
        Me.Label92.Size = New System.Drawing.Size(276, 23)
        Me.Label92.TabIndex = 151
        Me.Label92.Text = "Test Image Quality Parameters"
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.Label63)
        Me.GroupBox15.Controls.Add(Me.Label62)
        Me.GroupBox15.Controls.Add(Me.T_BackSkew)
        Me.GroupBox15.Controls.Add(Me.T_FrontSkew)
        Me.GroupBox15.ForeColor = System.Drawing.Color.Black
        Me.GroupBox15.Location = New System.Drawing.Point(416, 219)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Size = New System.Drawing.Size(120, 76)
        Me.GroupBox15.TabIndex = 150
        Me.GroupBox15.TabStop = False
        Me.GroupBox15.Text = "Skew (degrees)"
        '
        'Label63
        '
        Me.Label63.Location = New System.Drawing.Point(14, 44)
        Me.Label63.Name = "Label63"
        Me.Label63.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label63.Size = New System.Drawing.Size(42, 22)
        Me.Label63.TabIndex = 147
        Me.Label63.Text = "Back:"
        Me.Label63.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label62
        '
        Me.Label62.Location = New System.Drawing.Point(10, 19)
        Me.Label62.Name = "Label62"
        Me.Label62.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label62.Size = New System.Drawing.Size(47, 22)
        Me.Label62.TabIndex = 146
        Me.Label62.Text = "Front:"
        Me.Label62.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'T_BackSkew
        '
        Me.T_BackSkew.BackColor = System.Drawing.Color.White
        Me.T_BackSkew.Location = New System.Drawing.Point(60, 45)
        Me.T_BackSkew.Name = "T_BackSkew"
        Me.T_BackSkew.Size = New System.Drawing.Size(43, 21)
        Me.T_BackSkew.TabIndex = 145
        Me.T_BackSkew.Text = "0"
        '
        'T_FrontSkew
        '
        Me.T_FrontSkew.BackColor = System.Drawing.Color.White
        Me.T_FrontSkew.Location = New System.Drawing.Point(60, 19)
        Me.T_FrontSkew.Name = "T_FrontSkew"
        Me.T_FrontSkew.Size = New System.Drawing.Size(43, 21)
        Me.T_FrontSkew.TabIndex = 144
        Me.T_FrontSkew.Text = "0"
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.T_SpotBackDensity)
        Me.GroupBox14.Controls.Add(Me.Label67)
        Me.GroupBox14.Controls.Add(Me.Label68)
        Me.GroupBox14.Controls.Add(Me.T_SpotBackHeight)
        Me.GroupBox14.Controls.Add(Me.T_SpotBackWidth)
        Me.GroupBox14.Controls.Add(Me.Label69)
        Me.GroupBox14.Controls.Add(Me.T_SpotFrontDensity)
        Me.GroupBox14.Controls.Add(Me.Label64)
        Me.GroupBox14.Controls.Add(Me.Label65)
        Me.GroupBox14.Controls.Add(Me.T_SpotFrontHeight)
        Me.GroupBox14.Controls.Add(Me.T_SpotFrontWidth)
        Me.GroupBox14.Controls.Add(Me.Label66)
        Me.GroupBox14.ForeColor = System.Drawing.Color.Black
        Me.GroupBox14.Location = New System.Drawing.Point(18, 185)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Size = New System.Drawing.Size(374, 110)
        Me.GroupBox14.TabIndex = 149
        Me.GroupBox14.TabStop = False
        Me.GroupBox14.Text = "Spot Noise (pixels)"
        '
        'T_SpotBackDensity
        '
        Me.T_SpotBackDensity.BackColor = System.Drawing.Color.White
        Me.T_SpotBackDensity.Location = New System.Drawing.Point(309, 70)
        Me.T_SpotBackDensity.Name = "T_SpotBackDensity"
        Me.T_SpotBackDensity.Size = New System.Drawing.Size(40, 21)
        Me.T_SpotBackDensity.TabIndex = 176
        Me.T_SpotBackDensity.Text = "0"
        '
        'Label67
        '
        Me.Label67.Location = New System.Drawing.Point(221, 70)
        Me.Label67.Name = "Label67"
        Me.Label67.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label67.Size = New System.Drawing.Size(87, 36)
        Me.Label67.TabIndex = 177
        Me.Label67.Text = "Back Density:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(per inch)"
        Me.Label67.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label68
        '
        Me.Label68.Location = New System.Drawing.Point(224, 44)
        Me.Label68.Name = "Label68"
        Me.Label68.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label68.Size = New System.Drawing.Size(84, 22)
        Me.Label68.TabIndex = 175
        Me.Label68.Text = "Back Height:"
        Me.Label68.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'T_SpotBackHeight
        '
        Me.T_SpotBackHeight.BackColor = System.Drawing.Color.White
        Me.T_SpotBackHeight.Location = New System.Drawing.Point(309, 44)
        Me.T_SpotBackHeight.Name = "T_SpotBackHeight"
        Me.T_SpotBackHeight.Size = New System.Drawing.Size(40, 21)
        Me.T_SpotBackHeight.TabIndex = 174
        Me.T_SpotBackHeight.Text = "0"
        '
        'T_SpotBackWidth
        '
        Me.T_SpotBackWidth.BackColor = System.Drawing.Color.White
        Me.T_SpotBackWidth.Location = New System.Drawing.Point(309, 18)
        Me.T_SpotBackWidth.Name = "T_SpotBackWidth"
        Me.T_SpotBackWidth.Size = New System.Drawing.Size(40, 21)
        Me.T_SpotBackWidth.TabIndex = 172
        Me.T_SpotBackWidth.Text = "0"
        '
        'Label69
        '
        Me.Label69.Location = New System.Drawing.Point(224, 18)
        Me.Label69.Name = "Label69"
        Me.Label69.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label69.Size = New System.Drawing.Size(84, 22)
        Me.Label69.TabIndex = 173
        Me.Label69.Text = "Back Width:"
        Me.Label69.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'T_SpotFrontDensity
        '
        Me.T_SpotFrontDensity.BackColor = System.Drawing.Color.White
        Me.T_SpotFrontDensity.Location = New System.Drawing.Point(133, 70)
        Me.T_SpotFrontDensity.Name = "T_SpotFrontDensity"
        Me.T_SpotFrontDensity.Size = New System.Drawing.Size(39, 21)
        Me.T_SpotFrontDensity.TabIndex = 170
        Me.T_SpotFrontDensity.Text = "0"
        '
        'Label64
        '
        Me.Label64.Location = New System.Drawing.Point(44, 70)
        Me.Label64.Name = "Label64"
        Me.Label64.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label64.Size = New System.Drawing.Size(87, 36)
        Me.Label64.TabIndex = 171
        Me.Label64.Text = "Front Density:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(per inch)"
        Me.Label64.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label65
        '
        Me.Label65.Location = New System.Drawing.Point(47, 43)
        Me.Label65.Name = "Label65"
        Me.Label65.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label65.Size = New System.Drawing.Size(84, 22)
        Me.Label65.TabIndex = 169
        Me.Label65.Text = "Front Height:"
        Me.Label65.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'T_SpotFrontHeight
        '
        Me.T_SpotFrontHeight.BackColor = System.Drawing.Color.White
        Me.T_SpotFrontHeight.Location = New System.Drawing.Point(133, 44)
        Me.T_SpotFrontHeight.Name = "T_SpotFrontHeight"
        Me.T_SpotFrontHeight.Size = New System.Drawing.Size(39, 21)
        Me.T_SpotFrontHeight.TabIndex = 168
        Me.T_SpotFrontHeight.Text = "0"
        '
        'T_SpotFrontWidth
        '
        Me.T_SpotFrontWidth.BackColor = System.Drawing.Color.White
        Me.T_SpotFrontWidth.Location = New System.Drawing.Point(133, 18)
        Me.T_SpotFrontWidth.Name = "T_SpotFrontWidth"
        Me.T_SpotFrontWidth.Size = New System.Drawing.Size(39, 21)
        Me.T_SpotFrontWidth.TabIndex = 166
        Me.T_SpotFrontWidth.Text = "0"
        '
        'Label66
        '
        Me.Label66.Location = New System.Drawing.Point(47, 18)
        Me.Label66.Name = "Label66"
        Me.Label66.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label66.Size = New System.Drawing.Size(84, 22)
        Me.Label66.TabIndex = 167
        Me.Label66.Text = "Front Width:"
        Me.Label66.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FrontTornCorner
        '
        Me.FrontTornCorner.Controls.Add(Me.Label58)
        Me.FrontTornCorner.Controls.Add(Me.T_BTCLowerRight)
        Me.FrontTornCorner.Controls.Add(Me.T_BTCUpperRight)
        Me.FrontTornCorner.Controls.Add(Me.Label59)
        Me.FrontTornCorner.Controls.Add(Me.Label60)
        Me.FrontTornCorner.Controls.Add(Me.T_BTCLowerLeft)
        Me.FrontTornCorner.Controls.Add(Me.T_BTCUpperLeft)
        Me.FrontTornCorner.Controls.Add(Me.Label61)
        Me.FrontTornCorner.Controls.Add(Me.Label56)
        Me.FrontTornCorner.Controls.Add(Me.T_FTCLowerRight)
        Me.FrontTornCorner.Controls.Add(Me.T_FTCUpperRight)
        Me.FrontTornCorner.Controls.Add(Me.Label57)
        Me.FrontTornCorner.Controls.Add(Me.Label55)
        Me.FrontTornCorner.Controls.Add(Me.T_FTCLowerLeft)
        Me.FrontTornCorner.Controls.Add(Me.T_FTCUpperLeft)
        Me.FrontTornCorner.Controls.Add(Me.Label54)
        Me.FrontTornCorner.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FrontTornCorner.ForeColor = System.Drawing.Color.Black
        Me.FrontTornCorner.Location = New System.Drawing.Point(17, 42)
        Me.FrontTornCorner.Name = "FrontTornCorner"
        Me.FrontTornCorner.Size = New System.Drawing.Size(375, 125)
        Me.FrontTornCorner.TabIndex = 146
        Me.FrontTornCorner.TabStop = False
        Me.FrontTornCorner.Text = "Turned Corners (inches)"
        '
        'Label58
        '
        Me.Label58.Location = New System.Drawing.Point(193, 95)
        Me.Label58.Name = "Label58"
        Me.Label58.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label58.Size = New System.Drawing.Size(114, 22)
        Me.Label58.TabIndex = 175
        Me.Label58.Text = "Back Lower Right:"
        Me.Label58.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'T_BTCLowerRight
        '
        Me.T_BTCLowerRight.BackColor = System.Drawing.Color.White
        Me.T_BTCLowerRight.Location = New System.Drawing.Point(310, 96)
        Me.T_BTCLowerRight.Name = "T_BTCLowerRight"
        Me.T_BTCLowerRight.Size = New System.Drawing.Size(39, 21)
        Me.T_BTCLowerRight.TabIndex = 174
        Me.T_BTCLowerRight.Text = "0"
        '
        'T_BTCUpperRight
        '
        Me.T_BTCUpperRight.BackColor = System.Drawing.Color.White
        Me.T_BTCUpperRight.Location = New System.Drawing.Point(310, 70)
        Me.T_BTCUpperRight.Name = "T_BTCUpperRight"
        Me.T_BTCUpperRight.Size = New System.Drawing.Size(39, 21)
        Me.T_BTCUpperRight.TabIndex = 172
        Me.T_BTCUpperRight.Text = "0"
        '
        'Label59
        '
        Me.Label59.Location = New System.Drawing.Point(190, 70)
        Me.Label59.Name = "Label59"
        Me.Label59.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label59.Size = New System.Drawing.Size(117, 22)
        Me.Label59.TabIndex = 173
        Me.Label59.Text = "Back Upper Right:"
        Me.Label59.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label60
        '
        Me.Label60.Location = New System.Drawing.Point(203, 43)
        Me.Label60.Name = "Label60"
        Me.Label60.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label60.Size = New System.Drawing.Size(104, 22)
        Me.Label60.TabIndex = 171
        Me.Label60.Text = "Back Lower Left:"
        Me.Label60.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'T_BTCLowerLeft
        '
        Me.T_BTCLowerLeft.BackColor = System.Drawing.Color.White
        Me.T_BTCLowerLeft.Location = New System.Drawing.Point(310, 44)
        Me.T_BTCLowerLeft.Name = "T_BTCLowerLeft"
        Me.T_BTCLowerLeft.Size = New System.Drawing.Size(39, 21)
        Me.T_BTCLowerLeft.TabIndex = 170
        Me.T_BTCLowerLeft.Text = "0"
        '
        'T_BTCUpperLeft
        '
        Me.T_BTCUpperLeft.BackColor = System.Drawing.Color.White
        Me.T_BTCUpperLeft.Location = New System.Drawing.Point(310, 18)
        Me.T_BTCUpperLeft.Name = "T_BTCUpperLeft"
        Me.T_BTCUpperLeft.Size = New System.Drawing.Size(39, 21)
        Me.T_BTCUpperLeft.TabIndex = 168
        Me.T_BTCUpperLeft.Text = "0"
        '
        'Label61
        '
        Me.Label61.Location = New System.Drawing.Point(206, 18)
        Me.Label61.Name = "Label61"
        Me.Label61.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label61.Size = New System.Drawing.Size(101, 22)
        Me.Label61.TabIndex = 169
        Me.Label61.Text = "Back Upper Left:"
        Me.Label61.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label56
        '
        Me.Label56.Location = New System.Drawing.Point(6, 95)
        Me.Label56.Name = "Label56"
        Me.Label56.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label56.Size = New System.Drawing.Size(125, 22)
        Me.Label56.TabIndex = 159
        Me.Label56.Text = "Front Lower Right:"
        Me.Label56.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'T_FTCLowerRight
        '
        Me.T_FTCLowerRight.BackColor = System.Drawing.Color.White
        Me.T_FTCLowerRight.Location = New System.Drawing.Point(134, 96)
        Me.T_FTCLowerRight.Name = "T_FTCLowerRight"
        Me.T_FTCLowerRight.Size = New System.Drawing.Size(39, 21)
        Me.T_FTCLowerRight.TabIndex = 158
        Me.T_FTCLowerRight.Text = "0"
        '
        'T_FTCUpperRight
        '
        Me.T_FTCUpperRight.BackColor = System.Drawing.Color.White
        Me.T_FTCUpperRight.Location = New System.Drawing.Point(134, 70)
        Me.T_FTCUpperRight.Name = "T_FTCUpperRight"
        Me.T_FTCUpperRight.Size = New System.Drawing.Size(39, 21)
        Me.T_FTCUpperRight.TabIndex = 156
        Me.T_FTCUpperRight.Text = "0"
        '
        'Label57
        '
        Me.Label57.Location = New System.Drawing.Point(8, 70)
        Me.Label57.Name = "Label57"
        Me.Label57.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label57.Size = New System.Drawing.Size(123, 22)
        Me.Label57.TabIndex = 157
        Me.Label57.Text = "Front Upper Right:"
        Me.Label57.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label55
        '
        Me.Label55.Location = New System.Drawing.Point(29, 43)
        Me.Label55.Name = "Label55"
        Me.Label55.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label55.Size = New System.Drawing.Size(102, 22)
        Me.Label55.TabIndex = 155
        Me.Label55.Text = "Front Lower Left:"
        Me.Label55.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'T_FTCLowerLeft
        '
        Me.T_FTCLowerLeft.BackColor = System.Drawing.Color.White
        Me.T_FTCLowerLeft.Location = New System.Drawing.Point(134, 44)
        Me.T_FTCLowerLeft.Name = "T_FTCLowerLeft"
        Me.T_FTCLowerLeft.Size = New System.Drawing.Size(39, 21)
        Me.T_FTCLowerLeft.TabIndex = 154
        Me.T_FTCLowerLeft.Text = "0"
        '
        'T_FTCUpperLeft
        '
        Me.T_FTCUpperLeft.BackColor = System.Drawing.Color.White
        Me.T_FTCUpperLeft.Location = New System.Drawing.Point(134, 18)
        Me.T_FTCUpperLeft.Name = "T_FTCUpperLeft"
        Me.T_FTCUpperLeft.Size = New System.Drawing.Size(39, 21)
        Me.T_FTCUpperLeft.TabIndex = 152
        Me.T_FTCUpperLeft.Text = "0"
        '
        'Label54
        '
        Me.Label54.Location = New System.Drawing.Point(29, 18)
        Me.Label54.Name = "Label54"
        Me.Label54.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label54.Size = New System.Drawing.Size(102, 22)
        Me.Label54.TabIndex = 153
        Me.Label54.Text = "Front Upper Left:"
        Me.Label54.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ImageDarkness
        '
        Me.ImageDarkness.Controls.Add(Me.T_DarkMaxBack)
        Me.ImageDarkness.Controls.Add(Me.Label25)
        Me.ImageDarkness.Controls.Add(Me.T_DarkMinBack)
        Me.ImageDarkness.Controls.Add(Me.Label28)
        Me.ImageDarkness.Controls.Add(Me.T_DarkMaxFront)
        Me.ImageDarkness.Controls.Add(Me.Label37)
        Me.ImageDarkness.Controls.Add(Me.T_DarkMinFront)
        Me.ImageDarkness.Controls.Add(Me.Label38)
        Me.ImageDarkness.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ImageDarkness.ForeColor = System.Drawing.Color.Black
        Me.ImageDarkness.Location = New System.Drawing.Point(415, 42)
        Me.ImageDarkness.Name = "ImageDarkness"
        Me.ImageDarkness.Size = New System.Drawing.Size(282, 81)
        Me.ImageDarkness.TabIndex = 144
        Me.ImageDarkness.TabStop = False
        Me.ImageDarkness.Text = "Image Darkness (percent)"
        '
        'T_DarkMaxBack
        '
        Me.T_DarkMaxBack.BackColor = System.Drawing.Color.White
        Me.T_DarkMaxBack.Location = New System.Drawing.Point(221, 46)
        Me.T_DarkMaxBack.Name = "T_DarkMaxBack"
        Me.T_DarkMaxBack.Size = New System.Drawing.Size(43, 21)
        Me.T_DarkMaxBack.TabIndex = 150
        Me.T_DarkMaxBack.Text = "0"
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(144, 46)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(72, 22)
        Me.Label25.TabIndex = 154
        Me.Label25.Text = "Max Back:"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'T_DarkMinBack
        '
        Me.T_DarkMinBack.BackColor = System.Drawing.Color.White
        Me.T_DarkMinBack.Location = New System.Drawing.Point(221, 21)
        Me.T_DarkMinBack.Name = "T_DarkMinBack"
        Me.T_DarkMinBack.Size = New System.Drawing.Size(43, 21)
        Me.T_DarkMinBack.TabIndex = 149
        Me.T_DarkMinBack.Text = "0"
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(140, 21)
        Me.Label28.Name = "Label28"
        Me.Label28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label28.Size = New System.Drawing.Size(75, 22)
        Me.Label28.TabIndex = 153
        Me.Label28.Text = "Min Back:"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'T_DarkMaxFront
        '
        Me.T_DarkMaxFront.BackColor = System.Drawing.Color.White
        Me.T_DarkMaxFront.Location = New System.Drawing.Point(87, 46)
        Me.T_DarkMaxFront.Name = "T_DarkMaxFront"
        Me.T_DarkMaxFront.Size = New System.Drawing.Size(39, 21)
        Me.T_DarkMaxFront.TabIndex = 148
        Me.T_DarkMaxFront.Text = "0"
        '
        'Label37
        '
        Me.Label37.Location = New System.Drawing.Point(13, 46)
        Me.Label37.Name = "Label37"
        Me.Label37.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label37.Size = New System.Drawing.Size(68, 22)
        Me.Label37.TabIndex = 152
        Me.Label37.Text = "Max Front:"
        Me.Label37.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'T_DarkMinFront
        '
        Me.T_DarkMinFront.BackColor = System.Drawing.Color.White
        Me.T_DarkMinFront.Location = New System.Drawing.Point(87, 21)
        Me.T_DarkMinFront.Name = "T_DarkMinFront"
        Me.T_DarkMinFront.Size = New System.Drawing.Size(39, 21)
        Me.T_DarkMinFront.TabIndex = 147
        Me.T_DarkMinFront.Text = "0"
        '
        'Label38
        '
        Me.Label38.Location = New System.Drawing.Point(13, 21)
        Me.Label38.Name = "Label38"
        Me.Label38.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label38.Size = New System.Drawing.Size(68, 22)
        Me.Label38.TabIndex = 151
        Me.Label38.Text = "Min Front:"
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ImageCompSize
        '
        Me.ImageCompSize.Controls.Add(Me.T_CompMaxBackSize)
        Me.ImageCompSize.Controls.Add(Me.Label33)
        Me.ImageCompSize.Controls.Add(Me.T_CompMinBackSize)
        Me.ImageCompSize.Controls.Add(Me.Label34)
        Me.ImageCompSize.Controls.Add(Me.T_CompMaxFrontSize)
        Me.ImageCompSize.Controls.Add(Me.Label35)
        Me.ImageCompSize.Controls.Add(Me.T_CompMinFrontSize)
        Me.ImageCompSize.Controls.Add(Me.Label36)
        Me.ImageCompSize.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ImageCompSize.ForeColor = System.Drawing.Color.Black
        Me.ImageCompSize.Location = New System.Drawing.Point(415, 130)
        Me.ImageCompSize.Name = "ImageCompSize"
        Me.ImageCompSize.Size = New System.Drawing.Size(282, 76)
        Me.ImageCompSize.TabIndex = 143
        Me.ImageCompSize.TabStop = False
        Me.ImageCompSize.Text = "Image Compression Size (bytes)"
        '
        'T_CompMaxBackSize
        '
        Me.T_CompMaxBackSize.BackColor = System.Drawing.Color.White
        Me.T_CompMaxBackSize.Location = New System.Drawing.Point(210, 45)
        Me.T_CompMaxBackSize.Name = "T_CompMaxBackSize"
        Me.T_CompMaxBackSize.Size = New System.Drawing.Size(54, 21)
        Me.T_CompMaxBackSize.TabIndex = 3
        Me.T_CompMaxBackSize.Text = "0"
        '
        'Label33
        '
        Me.Label33.Location = New System.Drawing.Point(140, 45)
        Me.Label33.Name = "Label33"
        Me.Label33.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label33.Size = New System.Drawing.Size(65, 22)
        Me.Label33.TabIndex = 146
        Me.Label33.Text = "Max Back:"
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'T_CompMinBackSize
        '
        Me.T_CompMinBackSize.BackColor = System.Drawing.Color.White
        Me.T_CompMinBackSize.Location = New System.Drawing.Point(210, 19)
        Me.T_CompMinBackSize.Name = "T_CompMinBackSize"
        Me.T_CompMinBackSize.Size = New System.Drawing.Size(54, 21)
        Me.T_CompMinBackSize.TabIndex = 2
        Me.T_CompMinBackSize.Text = "0"
        '
        'Label34
        '
        Me.Label34.Location = New System.Drawing.Point(140, 19)
        Me.Label34.Name = "Label34"
        Me.Label34.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label34.Size = New System.Drawing.Size(65, 22)
        Me.Label34.TabIndex = 144
        Me.Label34.Text = "Min Back:"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'T_CompMaxFrontSize
        '
        Me.T_CompMaxFrontSize.BackColor = System.Drawing.Color.White
        Me.T_CompMaxFrontSize.Location = New System.Drawing.Point(82, 45)
        Me.T_CompMaxFrontSize.Name = "T_CompMaxFrontSize"
        Me.T_CompMaxFrontSize.Size = New System.Drawing.Size(50, 21)
        Me.T_CompMaxFrontSize.TabIndex = 1
        Me.T_CompMaxFrontSize.Text = "0"
        '
        'Label35
        '
        Me.Label35.Location = New System.Drawing.Point(11, 45)
        Me.Label35.Name = "Label35"
        Me.Label35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label35.Size = New System.Drawing.Size(68, 22)
        Me.Label35.TabIndex = 142
        Me.Label35.Text = "Max Front:"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'T_CompMinFrontSize
        '
        Me.T_CompMinFrontSize.BackColor = System.Drawing.Color.White
        Me.T_CompMinFrontSize.Location = New System.Drawing.Point(82, 19)
        Me.T_CompMinFrontSize.Name = "T_CompMinFrontSize"
        Me.T_CompMinFrontSize.Size = New System.Drawing.Size(50, 21)
        Me.T_CompMinFrontSize.TabIndex = 0
        Me.T_CompMinFrontSize.Text = "0"
        '
        'Label36
        '
        Me.Label36.Location = New System.Drawing.Point(11, 19)
        Me.Label36.Name = "Label36"
        Me.Label36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label36.Size = New System.Drawing.Size(68, 22)
        Me.Label36.TabIndex = 140
        Me.Label36.Text = "Min Front:"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TabMICR
        '
        Me.TabMICR.BackColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.TabMICR.Controls.Add(Me.GroupBox12)
        Me.TabMICR.Controls.Add(Me.Label93)
        Me.TabMICR.Controls.Add(Me.FileCharacterType)
        Me.TabMICR.Controls.Add(Me.FileByteOrder)
        Me.TabMICR.Controls.Add(Me.MICRMatchConf)
        Me.TabMICR.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.TabMICR.Location = New System.Drawing.Point(4, 25)
        Me.TabMICR.Name = "TabMICR"
        Me.TabMICR.Size = New System.Drawing.Size(710, 336)
        Me.TabMICR.TabIndex = 8
        Me.TabMICR.Text = "MICR/X9.37"
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.T_MinRCCThreshold)
        Me.GroupBox12.Controls.Add(Me.Label97)
        Me.GroupBox12.Controls.Add(Me.T_MinMicrConfidence)
        Me.GroupBox12.Controls.Add(Me.Label99)
        Me.GroupBox12.Controls.Add(Me.B_TestMicrUpsideDown)
        Me.GroupBox12.Controls.Add(Me.B_TestAllItems)
        Me.GroupBox12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GroupBox12.ForeColor = System.Drawing.Color.Black
        Me.GroupBox12.Location = New System.Drawing.Point(29, 217)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(655, 96)
        Me.GroupBox12.TabIndex = 153
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "MICR Processing Options"
        '
        'T_MinRCCThreshold
        '
        Me.T_MinRCCThreshold.BackColor = System.Drawing.Color.White
        Me.T_MinRCCThreshold.Location = New System.Drawing.Point(381, 59)
        Me.T_MinRCCThreshold.Name = "T_MinRCCThreshold"
        Me.T_MinRCCThreshold.Size = New System.Drawing.Size(38, 21)
        Me.T_MinRCCThreshold.TabIndex = 164
        Me.T_MinRCCThreshold.Text = "100"
        '
        'Label97
        '
        Me.Label97.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label97.Location = New System.Drawing.Point(166, 59)
        Me.Label97.Name = "Label97"
        Me.Label97.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label97.Size = New System.Drawing.Size(209, 22)
        Me.Label97.TabIndex = 163
        Me.Label97.Text = "Not Originally Paper Threshold:"
        Me.Label97.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'T_MinMicrConfidence
        '
        Me.T_MinMicrConfidence.BackColor = System.Drawing.Color.White
        Me.T_MinMicrConfidence.Location = New System.Drawing.Point(585, 28)
        Me.T_MinMicrConfidence.Name = "T_MinMicrConfidence"
        Me.T_MinMicrConfidence.Size = New System.Drawing.Size(38, 21)
        Me.T_MinMicrConfidence.TabIndex = 162
        Me.T_MinMicrConfidence.Text = "0"
        '
        'Label99
        '
        Me.Label99.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label99.Location = New System.Drawing.Point(443, 28)
        Me.Label99.Name = "Label99"
        Me.Label99.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label99.Size = New System.Drawing.Size(136, 22)
        Me.Label99.TabIndex = 161
        Me.Label99.Text = "Min Read Confidence:"
        Me.Label99.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label93
        '
        Me.Label93.BackColor = System.Drawing.Color.Transparent
        Me.Label93.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label93.Location = New System.Drawing.Point(259, 17)
        Me.Label93.Name = "Label93"
        Me.Label93.Size = New System.Drawing.Size(258, 23)
        Me.Label93.TabIndex = 152
        Me.Label93.Text = "Test MICR/X9.37 Parameters"
        '
        'FileCharacterType
        '
        Me.FileCharacterType.Controls.Add(Me.FCT_EBCDIC)
        Me.FileCharacterType.Controls.Add(Me.FCT_ASCII)
        Me.FileCharacterType.Controls.Add(Me.FCT_Unspecified)
        Me.FileCharacterType.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileCharacterType.ForeColor = System.Drawing.Color.Black
        Me.FileCharacterType.Location = New System.Drawing.Point(482, 44)
        Me.FileCharacterType.Name = "FileCharacterType"
        Me.FileCharacterType.Size = New System.Drawing.Size(203, 157)
        Me.FileCharacterType.TabIndex = 148
        Me.FileCharacterType.TabStop = False
        Me.FileCharacterType.Text = "X9.37 File Character Type"
        '
        'FCT_EBCDIC
        '
        Me.FCT_EBCDIC.AutoSize = True
        Me.FCT_EBCDIC.Location = New System.Drawing.Point(55, 109)
        Me.FCT_EBCDIC.Name = "FCT_EBCDIC"
        Me.FCT_EBCDIC.Size = New System.Drawing.Size(65, 17)
        Me.FCT_EBCDIC.TabIndex = 5
        Me.FCT_EBCDIC.TabStop = True
        Me.FCT_EBCDIC.Text = "EBCDIC"
        Me.FCT_EBCDIC.UseVisualStyleBackColor = True
        '
        'FCT_ASCII
        '
        Me.FCT_ASCII.AutoSize = True
        Me.FCT_ASCII.Location = New System.Drawing.Point(55, 73)
        Me.FCT_ASCII.Name = "FCT_ASCII"
        Me.FCT_ASCII.Size = New System.Drawing.Size(57, 17)
        Me.FCT_ASCII.TabIndex = 4
        Me.FCT_ASCII.TabStop = True
        Me.FCT_ASCII.Text = "ASCII"
        Me.FCT_ASCII.UseVisualStyleBackColor = True
        '
        'FCT_Unspecified
        '
        Me.FCT_Unspecified.AutoSize = True
        Me.FCT_Unspecified.Location = New System.Drawing.Point(55, 37)
        Me.FCT_Unspecified.Name = "FCT_Unspecified"
        Me.FCT_Unspecified.Size = New System.Drawing.Size(90, 17)
        Me.FCT_Unspecified.TabIndex = 3
        Me.FCT_Unspecified.TabStop = True
        Me.FCT_Unspecified.Text = "Unspecified"
        Me.FCT_Unspecified.UseVisualStyleBackColor = True
        '
        'FileByteOrder
        '
        Me.FileByteOrder.Controls.Add(Me.FBO_Motorola)
        Me.FileByteOrder.Controls.Add(Me.FBO_Intel)
        Me.FileByteOrder.Controls.Add(Me.FBO_Unspecified)
        Me.FileByteOrder.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileByteOrder.ForeColor = System.Drawing.Color.Black
        Me.FileByteOrder.Location = New System.Drawing.Point(285, 44)
        Me.FileByteOrder.Name = "FileByteOrder"
        Me.FileByteOrder.Size = New System.Drawing.Size(173, 157)
        Me.FileByteOrder.TabIndex = 147
        Me.FileByteOrder.TabStop = False
        Me.FileByteOrder.Text = "X9.37 File Byte Order"
        '
        'FBO_Motorola
        '
        Me.FBO_Motorola.AutoSize = True
        Me.FBO_Motorola.Location = New System.Drawing.Point(43, 109)
        Me.FBO_Motorola.Name = "FBO_Motorola"
        Me.FBO_Motorola.Size = New System.Drawing.Size(76, 17)
        Me.FBO_Motorola.TabIndex = 2
        Me.FBO_Motorola.TabStop = True
        Me.FBO_Motorola.Text = "Motorola"
        Me.FBO_Motorola.UseVisualStyleBackColor = True
        '
        'FBO_Intel
        '
        Me.FBO_Intel.AutoSize = True
        Me.FBO_Intel.Location = New System.Drawing.Point(43, 73)
        Me.FBO_Intel.Name = "FBO_Intel"
        Me.FBO_Intel.Size = New System.Drawing.Size(52, 17)
        Me.FBO_Intel.TabIndex = 1
        Me.FBO_Intel.TabStop = True
        Me.FBO_Intel.Text = "Intel"
        Me.FBO_Intel.UseVisualStyleBackColor = True
        '
        'FBO_Unspecified
        '
        Me.FBO_Unspecified.AutoSize = True
        Me.FBO_Unspecified.Location = New System.Drawing.Point(43, 37)
        Me.FBO_Unspecified.Name = "FBO_Unspecified"
        Me.FBO_Unspecified.Size = New System.Drawing.Size(90, 17)
        Me.FBO_Unspecified.TabIndex = 0
        Me.FBO_Unspecified.TabStop = True
        Me.FBO_Unspecified.Text = "Unspecified"
        Me.FBO_Unspecified.UseVisualStyleBackColor = True
        '
        'MICRMatchConf
        '
        Me.MICRMatchConf.Controls.Add(Me.T_ConfMinAmount)
        Me.MICRMatchConf.Controls.Add(Me.T_ConfMinOnUs)
        Me.MICRMatchConf.Controls.Add(Me.T_ConfMinRoute)
        Me.MICRMatchConf.Controls.Add(Me.T_ConfMinAuxOnUs)
        Me.MICRMatchConf.Controls.Add(Me.T_MMCMinAmount)
        Me.MICRMatchConf.Controls.Add(Me.T_MMCMinOnUs)
        Me.MICRMatchConf.Controls.Add(Me.Label39)
        Me.MICRMatchConf.Controls.Add(Me.Label40)
        Me.MICRMatchConf.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MICRMatchConf.ForeColor = System.Drawing.Color.Black
        Me.MICRMatchConf.Location = New System.Drawing.Point(29, 44)
        Me.MICRMatchConf.Name = "MICRMatchConf"
        Me.MICRMatchConf.Size = New System.Drawing.Size(233, 157)
        Me.MICRMatchConf.TabIndex = 146
        Me.MICRMatchConf.TabStop = False
        Me.MICRMatchConf.Text = "MICR Match Confidence (percent)"
        '
        'T_ConfMinAmount
        '
        Me.T_ConfMinAmount.BackColor = System.Drawing.Color.White
        Me.T_ConfMinAmount.Location = New System.Drawing.Point(151, 118)
        Me.T_ConfMinAmount.Name = "T_ConfMinAmount"
        Me.T_ConfMinAmount.Size = New System.Drawing.Size(39, 21)
        Me.T_ConfMinAmount.TabIndex = 160
        Me.T_ConfMinAmount.Text = "0"
        '
        'T_ConfMinOnUs
        '
        Me.T_ConfMinOnUs.BackColor = System.Drawing.Color.White
        Me.T_ConfMinOnUs.Location = New System.Drawing.Point(151, 88)
        Me.T_ConfMinOnUs.Name = "T_ConfMinOnUs"
        Me.T_ConfMinOnUs.Size = New System.Drawing.Size(39, 21)
        Me.T_ConfMinOnUs.TabIndex = 159
        Me.T_ConfMinOnUs.Text = "0"
        '
        'T_ConfMinRoute
        '
        Me.T_ConfMinRoute.BackColor = System.Drawing.Color.White
        Me.T_ConfMinRoute.Location = New System.Drawing.Point(151, 58)
        Me.T_ConfMinRoute.Name = "T_ConfMinRoute"
        Me.T_ConfMinRoute.Size = New System.Drawing.Size(39, 21)
        Me.T_ConfMinRoute.TabIndex = 158
        Me.T_ConfMinRoute.Text = "0"
        '
        'T_ConfMinAuxOnUs
        '
        Me.T_ConfMinAuxOnUs.BackColor = System.Drawing.Color.White
        Me.T_ConfMinAuxOnUs.Location = New System.Drawing.Point(151, 28)
        Me.T_ConfMinAuxOnUs.Name = "T_ConfMinAuxOnUs"
        Me.T_ConfMinAuxOnUs.Size = New System.Drawing.Size(39, 21)
        Me.T_ConfMinAuxOnUs.TabIndex = 157
        Me.T_ConfMinAuxOnUs.Text = "0"
        '
        'T_MMCMinAmount
        '
        Me.T_MMCMinAmount.Location = New System.Drawing.Point(38, 118)
        Me.T_MMCMinAmount.Name = "T_MMCMinAmount"
        Me.T_MMCMinAmount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.T_MMCMinAmount.Size = New System.Drawing.Size(108, 22)
        Me.T_MMCMinAmount.TabIndex = 156
        Me.T_MMCMinAmount.Text = "Min Amount:"
        Me.T_MMCMinAmount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'T_MMCMinOnUs
        '
        Me.T_MMCMinOnUs.Location = New System.Drawing.Point(38, 87)
        Me.T_MMCMinOnUs.Name = "T_MMCMinOnUs"
        Me.T_MMCMinOnUs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.T_MMCMinOnUs.Size = New System.Drawing.Size(108, 22)
        Me.T_MMCMinOnUs.TabIndex = 155
        Me.T_MMCMinOnUs.Text = "Min OnUs:"
        Me.T_MMCMinOnUs.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label39
        '
        Me.Label39.Location = New System.Drawing.Point(41, 57)
        Me.Label39.Name = "Label39"
        Me.Label39.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label39.Size = New System.Drawing.Size(105, 22)
        Me.Label39.TabIndex = 154
        Me.Label39.Text = "Min Route:"
        Me.Label39.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label40
        '
        Me.Label40.Location = New System.Drawing.Point(41, 27)
        Me.Label40.Name = "Label40"
        Me.Label40.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label40.Size = New System.Drawing.Size(105, 22)
        Me.Label40.TabIndex = 153
        Me.Label40.Text = "Min Aux OnUs:"
        Me.Label40.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TabCorrectorSetup
        '
        Me.TabCorrectorSetup.BackColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.TabCorrectorSetup.Controls.Add(Me.Label11)
        Me.TabCorrectorSetup.Controls.Add(Me.CorrectorGoBadChar)
        Me.TabCorrectorSetup.Controls.Add(Me.Label1)
        Me.TabCorrectorSetup.Controls.Add(Me.Label70)
        Me.TabCorrectorSetup.Controls.Add(Me.CorrectorGoAll)
        Me.TabCorrectorSetup.Controls.Add(Me.DestinationCorrectFile)
        Me.TabCorrectorSetup.Controls.Add(Me.T_CorrectorDest)
        Me.TabCorrectorSetup.Controls.Add(Me.Label13)
        Me.TabCorrectorSetup.Controls.Add(Me.CorrectorGo)
        Me.TabCorrectorSetup.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.TabCorrectorSetup.Location = New System.Drawing.Point(4, 25)
        Me.TabCorrectorSetup.Name = "TabCorrectorSetup"
        Me.TabCorrectorSetup.Size = New System.Drawing.Size(710, 336)
        Me.TabCorrectorSetup.TabIndex = 5
        Me.TabCorrectorSetup.Text = "Correct X9.37"
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(215, 208)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(401, 71)
        Me.Label11.TabIndex = 204
        Me.Label11.Text = "Press  to correct bad characters in the selected source X9.37 file.  These charac" & _
            "ters will be replaced by asterisks (*)."
        '
        'CorrectorGoBadChar
        '
        Me.CorrectorGoBadChar.BackColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(27, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.CorrectorGoBadChar.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CorrectorGoBadChar.ForeColor = System.Drawing.SystemColors.Control
        Me.CorrectorGoBadChar.Location = New System.Drawing.Point(67, 205)
        Me.CorrectorGoBadChar.Name = "CorrectorGoBadChar"
        Me.CorrectorGoBadChar.Size = New System.Drawing.Size(127, 60)
        Me.CorrectorGoBadChar.TabIndex = 203
        Me.CorrectorGoBadChar.Text = "Correct Bad Characters"
        Me.CorrectorGoBadChar.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(291, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(143, 25)
        Me.Label1.TabIndex = 202
        Me.Label1.Text = "X9.37 File Correction"
        '
        'Label70
        '
        Me.Label70.BackColor = System.Drawing.Color.Transparent
        Me.Label70.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label70.Location = New System.Drawing.Point(216, 131)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(392, 71)
        Me.Label70.TabIndex = 174
        Me.Label70.Text = "Press  to correct as many non-conforming items as possible in the selected source" & _
            " X9.37 file.  The result will be placed in the destination file."
        '
        'CorrectorGoAll
        '
        Me.CorrectorGoAll.BackColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(27, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.CorrectorGoAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CorrectorGoAll.ForeColor = System.Drawing.SystemColors.Control
        Me.CorrectorGoAll.Location = New System.Drawing.Point(115, 128)
        Me.CorrectorGoAll.Name = "CorrectorGoAll"
        Me.CorrectorGoAll.Size = New System.Drawing.Size(80, 56)
        Me.CorrectorGoAll.TabIndex = 173
        Me.CorrectorGoAll.Text = "Correct All"
        Me.CorrectorGoAll.UseVisualStyleBackColor = False
        '
        'DestinationCorrectFile
        '
        Me.DestinationCorrectFile.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(174, Byte), Integer), CType(CType(35, Byte), Integer))
        Me.DestinationCorrectFile.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DestinationCorrectFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DestinationCorrectFile.Location = New System.Drawing.Point(33, 300)
        Me.DestinationCorrectFile.Name = "DestinationCorrectFile"
        Me.DestinationCorrectFile.Size = New System.Drawing.Size(98, 23)
        Me.DestinationCorrectFile.TabIndex = 171
        Me.DestinationCorrectFile.Text = "Destination:"
        Me.DestinationCorrectFile.UseVisualStyleBackColor = False
        '
        'T_CorrectorDest
        '
        Me.T_CorrectorDest.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.T_CorrectorDest.BackColor = System.Drawing.Color.White
        Me.T_CorrectorDest.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T_CorrectorDest.Location = New System.Drawing.Point(137, 300)
        Me.T_CorrectorDest.Name = "T_CorrectorDest"
        Me.T_CorrectorDest.Size = New System.Drawing.Size(533, 20)
        Me.T_CorrectorDest.TabIndex = 172
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(214, 56)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(392, 71)
        Me.Label13.TabIndex = 170
        Me.Label13.Text = "Press  to correct the selected source X9.37 file, converting the four TIFF tags t" & _
            "hat are variations within X9.100-181 as needed.  The result will be placed in the" & _
            " destination file."
        '
        'CorrectorGo
        '
        Me.CorrectorGo.BackColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(27, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.CorrectorGo.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CorrectorGo.ForeColor = System.Drawing.SystemColors.Control
        Me.CorrectorGo.Location = New System.Drawing.Point(115, 53)
        Me.CorrectorGo.Name = "CorrectorGo"
        Me.CorrectorGo.Size = New System.Drawing.Size(80, 56)
        Me.CorrectorGo.TabIndex = 126
        Me.CorrectorGo.Text = "Correct Subset"
        Me.CorrectorGo.UseVisualStyleBackColor = False
        '
        'TabCorrectMICR
        '
        Me.TabCorrectMICR.BackColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.TabCorrectMICR.Controls.Add(Me.Label102)
        Me.TabCorrectMICR.Controls.Add(Me.DestinationCorrectMicrFile)
        Me.TabCorrectMICR.Controls.Add(Me.T_CorrectMicrDest)
        Me.TabCorrectMICR.Controls.Add(Me.Label104)
        Me.TabCorrectMICR.Controls.Add(Me.CorrectorMicrGo)
        Me.TabCorrectMICR.Location = New System.Drawing.Point(4, 25)
        Me.TabCorrectMICR.Name = "TabCorrectMICR"
    End Sub

End Class
