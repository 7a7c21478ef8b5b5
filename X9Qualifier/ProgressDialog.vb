Imports MelsaRia.X9Lib

Public Class ProgressDialog
    Private bCancel As Boolean = False
    Private x9qobj As MelsaRia.X9Lib.IX9Lib

    Public Sub New(ByVal x9qobj As MelsaRia.X9Lib.IX9Lib)
        Me.x9qobj = x9qobj
        InitializeComponent()
    End Sub
    Public Function progressFunc(ByVal totalItems As Integer, ByVal currentItems As Integer, ByVal description As String) As X9ProgressStatus
        Dim pct As Double

        ' A zero total would make pct NaN or infinite, and CInt would then fail.
        If totalItems = 0 Then
            pct = 0
        Else
            ' For example, 3 of 8 items gives 37.5.
            pct = (100 * currentItems) / totalItems
        End If
        L_Progress.Text = "Item " & currentItems & " out of " & totalItems & " - " & pct.ToString("F1") & "% complete"
        ' The clamp comes after the label is set, so the label still shows the true figure while
        ' the bar stays within its 0 to 100 range.
        If pct > 100 Then pct = 100  ' Ignore errors
        ProgressBar1.Value = CInt(pct)
        ' Notice lockup here unless all these components are done...
        Application.DoEvents()
        ProgressBar1.Refresh()
        Me.Refresh()
        ' The Cancel click is handled during DoEvents, before bCancel is tested. So is the main
        ' form's Cancel Current Operation, which sets Stop.
        Application.DoEvents()
        ' bCancel is never reset, so every later call reports cancel.
        If bCancel Or x9qobj.ProgressStatus = X9ProgressStatus.Stop Then
            x9qobj.ProgressStatus = X9ProgressStatus.Stop
            Return X9ProgressStatus.Stop
        End If
        x9qobj.ProgressStatus = X9ProgressStatus.Go
        Return X9ProgressStatus.Go
    End Function

    Private Sub B_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B_Cancel.Click
        bCancel = True
    End Sub
End Class
