''' <summary>
''' Shown at start when the program runs unlicensed. The caller puts the engine's licence answer
''' into LMText before ShowDialog; OK closes it.
''' </summary>
Public Class FreeVersionDialog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' LMText gets no text in InitializeComponent, so it stays blank unless the caller fills it.
    ''' </summary>
    Friend WithEvents LMText As System.Windows.Forms.Label
    Friend WithEvents FreeText As System.Windows.Forms.Label
    ''' <summary>
    ''' Its DialogResult is OK and it is the AcceptButton, so a click or Enter closes the form with
    ''' no Click handler.
    ''' </summary>
    Friend WithEvents OK_Button As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.FreeText = New System.Windows.Forms.Label
        Me.LMText = New System.Windows.Forms.Label
        Me.OK_Button = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.FreeText.Location = New System.Drawing.Point(16, 16)
        Me.FreeText.Name = "FreeText"
        Me.FreeText.Size = New System.Drawing.Size(400, 40)
        Me.FreeText.Text = "This is the free version of X9 Qualifier. The tests and corrections that need a licence end with a message."
        Me.LMText.Location = New System.Drawing.Point(16, 64)
        Me.LMText.Name = "LMText"
        Me.LMText.Size = New System.Drawing.Size(400, 64)
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_Button.Location = New System.Drawing.Point(172, 140)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(88, 26)
        Me.OK_Button.Text = "OK"
        Me.AcceptButton = Me.OK_Button
        Me.ClientSize = New System.Drawing.Size(432, 180)
        Me.Controls.Add(Me.FreeText)
        Me.Controls.Add(Me.LMText)
        Me.Controls.Add(Me.OK_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FreeVersionDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "X9 Qualifier - Free Version"
        Me.ResumeLayout(False)
    End Sub
End Class
