' Progress dialog whose cancel button zeroes MainForm's shared TIFF-correction flag, then closes
' returning a Cancel result.
Option Strict On
Option Explicit On

Public Class CorrectProgress

   Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CorrectTIFFCancelButton.Click
      MainForm.g_nTIFFCorrectDirEnable = 0
      Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
      Me.Close()
   End Sub
End Class
