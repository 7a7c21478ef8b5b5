''' <summary>
''' Lets the user edit the three external program paths (X9 viewer, XML viewer, text viewer) held in
''' a shared globals object. setlayenscale copies the current paths into the text boxes and shows
''' the dialog modally. Only OK writes the edited text back into that same object, so Cancel or
''' closing the window leaves it unchanged. The browse buttons fill one box from a file picker, and
''' the restore button refills all three boxes, but nothing is saved until OK.
''' </summary>
Public Class ViewFileSetupDialog
    Dim VBG As vbax9globals
    ''' <summary>
    ''' Must be the way the dialog is opened, since it sets VBG, which OK writes to. ShowDialog
    ''' blocks until the dialog closes, so on return the caller's object already holds any accepted
    ''' edits.
    ''' </summary>
    Sub setlayenscale(ByRef ax9globals As vbax9globals)
        VBG = ax9globals
        T_X9Viewer.Text = VBG.g_strX9Viewer
        T_XMLViewer.Text = VBG.g_strXMLViewer
        T_txtViewer.Text = VBG.g_strTextViewer
        Me.ShowDialog()
    End Sub
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Text is stored exactly as typed, including empty strings, with no check that the files
        ' exist.
        VBG.g_strX9Viewer = T_X9Viewer.Text
        VBG.g_strXMLViewer = T_XMLViewer.Text
        VBG.g_strTextViewer = T_txtViewer.Text
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub B_ViewerRestoreDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B_ViewerRestoreDefaults.Click
        Dim mykey As Microsoft.Win32.RegistryKey = Nothing
        Dim strtemp As String = ""
        Dim arrSplit() As String
        Try
            ' Opens the file type's open command read-only. If this throws, or the key is missing,
            ' mykey stays Nothing and the fixed paths below are used.
            mykey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("X9.37 Image Files\shell\open\command\", False)
        Catch ex As Exception
            MsgBox("X9Viewer install directory registry access failed.")
        End Try
        If mykey Is Nothing Then
            ' Registry key path does not exist
            MsgBox("!")
            ' An 8-byte pointer means a 64-bit process, and that picks which fixed path is used.
            If IntPtr.Size = 8 Then ' 64 bit
                Me.T_X9Viewer.Text = "c:\Program Files\MelsaRia\x9viewer\x9viewer.exe"
            Else ' 32 bit
                Me.T_X9Viewer.Text = "C:\Program Files (x86)\MelsaRia\x9Viewer.exe"
            End If
        Else
            Try
                ' Reads the key's default value. If the read fails, strtemp stays empty, the split
                ' below gives one element, and the fallback sets the viewer path to an empty
                ' string.
                strtemp = mykey.GetValue("")
            Catch ex As Exception
                MsgBox("X9Viewer install directory registry key access failed.")
            End Try
            mykey.Close()
            ' The command is split on double quotes, so index 1 is the first quoted part. For
            ' example, "C:\V\v.exe" "%1" gives C:\V\v.exe. An unquoted command names the program
            ' in its first word.
            arrSplit = Split(strtemp, ChrW(34))
            If arrSplit.Length < 2 Then arrSplit = {"", Split(Trim(strtemp), " ")(0)}
            Me.T_X9Viewer.Text = arrSplit(1)
        End If
        ' These two are reset to fixed values whether or not the registry lookup worked.
        Me.T_XMLViewer.Text = "c:\program files\Internet Explorer\iexplore.exe"
        Me.T_txtViewer.Text = "notepad.exe"
    End Sub

    Private Sub B_X9ViewerBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B_X9ViewerBrowse.Click
        Dim fileDialog As New OpenFileDialog
        fileDialog.Title = "Select X9 Viewer"
        fileDialog.Filter = "EXE Files|*.EXE|All Files|*.*"
        ' Cancelling the picker leaves the box's current text unchanged.
        If fileDialog.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        Else
            T_X9Viewer.Text = fileDialog.FileName
        End If
    End Sub

    Private Sub B_XMLViewerBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B_XMLViewerBrowse.Click
        Dim fileDialog As New OpenFileDialog
        fileDialog.Title = "Select XML Viewer"
        fileDialog.Filter = "EXE Files|*.EXE|All Files|*.*"
        If fileDialog.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        Else
            T_XMLViewer.Text = fileDialog.FileName
        End If


    End Sub

    Private Sub B_txtViewerBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B_txtViewerBrowse.Click
        Dim fileDialog As New OpenFileDialog
        fileDialog.Title = "Select Log and Text Viewer"
        fileDialog.Filter = "EXE Files|*.EXE|All Files|*.*"
        If fileDialog.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        Else
            T_txtViewer.Text = fileDialog.FileName
        End If
    End Sub

End Class
