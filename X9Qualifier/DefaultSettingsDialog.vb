' Lets the user view and edit default folder and file settings held in a vbax9globals object.
' ViewDialog stores that object in VBG, fills the text boxes from it and shows the form modally.
' The browse buttons change only the text boxes, and nothing reaches VBG until OK copies the
' working and results directory boxes back into it. Cancel closes the form without writing
' anything.
#Region " Imports "
#End Region

Partial Public Class DefaultSettingsDialog
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Set only by ViewDialog and read by OK_Button_Click, so the form must be opened through
    ''' ViewDialog rather than a bare ShowDialog, or VBG is still Nothing when OK is clicked.
    ''' </summary>
    Private VBG As vbax9globals

    Public Sub ViewDialog(ByRef ax9globals As vbax9globals)
        VBG = ax9globals
        T_WorkingDir.Text = VBG.g_ax9workingDir
        T_ResultsDir.Text = VBG.g_ax9resultsDir
        T_ReportFile.Text = VBG.g_ReportFile
        T_PickFile.Text = VBG.g_PickFile
        T_AnalysisFile.Text = VBG.g_AnalysisFile
        ' Blocks until OK or Cancel closes the form, so any write-back done in OK_Button_Click has
        ' already happened by the time ViewDialog returns.
        ShowDialog()
    End Sub

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Only these two boxes are copied into VBG here.
        VBG.g_ax9workingDir = T_WorkingDir.Text
        VBG.g_ax9resultsDir = T_ResultsDir.Text
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub B_ReportFileBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles B_ReportFileBrowse.Click
        Dim fileDialog As New OpenFileDialog()
        fileDialog.Title = "Select Report File"
        fileDialog.Filter = "XML Files|*.XML|All Files|*.*"
        ' If the user cancels the picker, the text box keeps its previous value.
        If fileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            T_ReportFile.Text = fileDialog.FileName
        End If
    End Sub

    Private Sub B_PickListFileBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles B_PickListFileBrowse.Click
        Dim fileDialog As New OpenFileDialog()
        fileDialog.Title = "Select Pick List File"
        fileDialog.Filter = "Pick List Files|*.LST|All Files|*.*"
        If fileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            T_PickFile.Text = fileDialog.FileName
        End If
    End Sub

    Private Sub B_AnalysisFileBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles B_AnalysisFileBrowse.Click
        Dim fileDialog As New OpenFileDialog()
        fileDialog.Title = "Select Analysis File"
        fileDialog.Filter = "Analysis Files|*.ANA|All Files|*.*"
        If fileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            T_AnalysisFile.Text = fileDialog.FileName
        End If
    End Sub

    Private Sub B_WorkingDirectoryBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles B_WorkingDirectoryBrowse.Click
        Dim fileDialog As New FolderBrowserDialog()
        fileDialog.Description = "Select Working Directory"
        ' As with the file pickers, cancelling leaves the box unchanged.
        If fileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            T_WorkingDir.Text = fileDialog.SelectedPath
        End If
    End Sub

    Private Sub B_ResultsDirectoryBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles B_ResultsDirectoryBrowse.Click
        Dim fileDialog As New FolderBrowserDialog()
        fileDialog.Description = "Select Results Directory"
        If fileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            T_ResultsDir.Text = fileDialog.SelectedPath
        End If
    End Sub
End Class
