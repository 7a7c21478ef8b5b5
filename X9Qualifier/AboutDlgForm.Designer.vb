<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AboutDlgForm
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents AboutOK As System.Windows.Forms.Button
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents AboutAx9LibVersion As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents AboutX9QVersion As System.Windows.Forms.Label
    Friend WithEvents AboutAMPLibLicense As System.Windows.Forms.Label
    Friend WithEvents AboutCOMVersion As System.Windows.Forms.Label
    Friend WithEvents AboutAMPLibLicenseDetails As System.Windows.Forms.Label
    Friend WithEvents AboutEditionStyle As System.Windows.Forms.Label
    Friend WithEvents AboutAx9LibLicense As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AboutDlgForm))
        Me.AboutOK = New System.Windows.Forms.Button
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.Label11 = New System.Windows.Forms.Label
        Me.AboutAx9LibVersion = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.AboutX9QVersion = New System.Windows.Forms.Label
        Me.AboutAx9LibLicense = New System.Windows.Forms.Label
        Me.AboutAMPLibLicense = New System.Windows.Forms.Label
        Me.AboutCOMVersion = New System.Windows.Forms.Label
        Me.AboutAMPLibLicenseDetails = New System.Windows.Forms.Label
        Me.AboutEditionStyle = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'AboutOK
        '
        Me.AboutOK.Location = New System.Drawing.Point(305, 223)
        Me.AboutOK.Name = "AboutOK"
        Me.AboutOK.Size = New System.Drawing.Size(75, 23)
        Me.AboutOK.TabIndex = 0
        Me.AboutOK.Text = "OK"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.BackColor = System.Drawing.Color.Transparent
        Me.LinkLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel1.LinkArea = New System.Windows.Forms.LinkArea(14, 19)
        Me.LinkLabel1.Location = New System.Drawing.Point(240, 73)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LinkLabel1.Size = New System.Drawing.Size(240, 19)
        Me.LinkLabel1.TabIndex = 170
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Contact us at www.x9works.example or"
        Me.LinkLabel1.UseCompatibleTextRendering = True
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(240, 90)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(240, 19)
        Me.Label11.TabIndex = 169
        Me.Label11.Text = "Phone: 555.010.0100"
        '
        'AboutAx9LibVersion
        '
        Me.AboutAx9LibVersion.BackColor = System.Drawing.Color.Transparent
        Me.AboutAx9LibVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AboutAx9LibVersion.Location = New System.Drawing.Point(240, 107)
        Me.AboutAx9LibVersion.Name = "AboutAx9LibVersion"
        Me.AboutAx9LibVersion.Size = New System.Drawing.Size(240, 17)
        Me.AboutAx9LibVersion.TabIndex = 168
        Me.AboutAx9LibVersion.Text = "AX9Lib Version 5.2.0.0"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(239, 56)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(241, 17)
        Me.Label9.TabIndex = 167
        Me.Label9.Text = "Copyright (c) 2015 - Northwind Software, Inc."
        '
        'AboutX9QVersion
        '
        Me.AboutX9QVersion.BackColor = System.Drawing.Color.Transparent
        Me.AboutX9QVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AboutX9QVersion.Location = New System.Drawing.Point(239, 22)
        Me.AboutX9QVersion.Name = "AboutX9QVersion"
        Me.AboutX9QVersion.Size = New System.Drawing.Size(241, 17)
        Me.AboutX9QVersion.TabIndex = 166
        Me.AboutX9QVersion.Text = "X9.37 Qualifier"
        '
        'AboutAx9LibLicense
        '
        Me.AboutAx9LibLicense.BackColor = System.Drawing.Color.Transparent
        Me.AboutAx9LibLicense.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AboutAx9LibLicense.Location = New System.Drawing.Point(241, 141)
        Me.AboutAx9LibLicense.Name = "AboutAx9LibLicense"
        Me.AboutAx9LibLicense.Size = New System.Drawing.Size(239, 19)
        Me.AboutAx9LibLicense.TabIndex = 171
        Me.AboutAx9LibLicense.Text = "License: Free Version"
        '
        'AboutAMPLibLicense
        '
        Me.AboutAMPLibLicense.BackColor = System.Drawing.Color.Transparent
        Me.AboutAMPLibLicense.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AboutAMPLibLicense.Location = New System.Drawing.Point(241, 158)
        Me.AboutAMPLibLicense.Name = "AboutAMPLibLicense"
        Me.AboutAMPLibLicense.Size = New System.Drawing.Size(239, 18)
        Me.AboutAMPLibLicense.TabIndex = 172
        Me.AboutAMPLibLicense.Text = "AMPLib Functions Not Available"
        '
        'AboutCOMVersion
        '
        Me.AboutCOMVersion.BackColor = System.Drawing.Color.Transparent
        Me.AboutCOMVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AboutCOMVersion.Location = New System.Drawing.Point(240, 124)
        Me.AboutCOMVersion.Name = "AboutCOMVersion"
        Me.AboutCOMVersion.Size = New System.Drawing.Size(240, 19)
        Me.AboutCOMVersion.TabIndex = 173
        Me.AboutCOMVersion.Text = "X9QLib COM Version 1.4.3.9"
        '
        'AboutAMPLibLicenseDetails
        '
        Me.AboutAMPLibLicenseDetails.BackColor = System.Drawing.Color.Transparent
        Me.AboutAMPLibLicenseDetails.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AboutAMPLibLicenseDetails.Location = New System.Drawing.Point(241, 176)
        Me.AboutAMPLibLicenseDetails.Name = "AboutAMPLibLicenseDetails"
        Me.AboutAMPLibLicenseDetails.Size = New System.Drawing.Size(239, 42)
        Me.AboutAMPLibLicenseDetails.TabIndex = 174
        '
        'AboutEditionStyle
        '
        Me.AboutEditionStyle.BackColor = System.Drawing.Color.Transparent
        Me.AboutEditionStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AboutEditionStyle.Location = New System.Drawing.Point(239, 39)
        Me.AboutEditionStyle.Name = "AboutEditionStyle"
        Me.AboutEditionStyle.Size = New System.Drawing.Size(241, 19)
        Me.AboutEditionStyle.TabIndex = 175
        Me.AboutEditionStyle.Text = "Basic Edition"
        '
        'AboutDlgForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(481, 278)
        Me.Controls.Add(Me.AboutEditionStyle)
        Me.Controls.Add(Me.AboutAMPLibLicenseDetails)
        Me.Controls.Add(Me.AboutCOMVersion)
        Me.Controls.Add(Me.AboutAMPLibLicense)
        Me.Controls.Add(Me.AboutAx9LibLicense)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.AboutAx9LibVersion)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.AboutX9QVersion)
        Me.Controls.Add(Me.AboutOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AboutDlgForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "About X9 Qualifier"
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
