''' <summary>
''' Handles the About dialog's controls: clicking the link label opens a web address through
''' Process.Start, and the OK button closes the form.
''' </summary>
Public Class AboutDlgForm

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' The address is passed to Process.Start rather than opened by the dialog itself.
        Process.Start("http://www.x9works.example")
    End Sub

    Private Sub AboutOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutOK.Click
        Me.Close()
    End Sub

    Private Sub AboutDlgForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

End Class
