' Keeps a most-recent-first list of up to five input file names in g_strInputFilenames and mirrors
' it into T_Filename's items.
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

    ' holds the five most recent input file names


    Public Sub addToRecentFileList(ByVal strInputName As String)
        Dim nIndex As Integer = 0
        Dim strTemp As String = ""

        ' Afterwards nIndex is the name's slot, or 5 when it is absent.
        For nIndex = 0 To 4
            strTemp = g_strInputFilenames(nIndex)
            If strTemp = strInputName Then Exit For
        Next

        ' A match in slot 4 needs no removal because the shift below drops slot 4.
        If nIndex < 4 Then
            While nIndex < 4
                strTemp = g_strInputFilenames(nIndex + 1)
                g_strInputFilenames(nIndex) = strTemp
                nIndex = nIndex + 1
            End While

            g_strInputFilenames(4) = ""
        End If

        ' Copies from the top down, slot 3 into 4 first, so nothing is overwritten before it
        ' moves.
        For nIndex = 1 To 4
            strTemp = g_strInputFilenames(4 - nIndex)
            g_strInputFilenames(5 - nIndex) = strTemp
        Next

        g_strInputFilenames(0) = strInputName

        With T_Filename
            .Items.Clear()
            For nIndex = 0 To 4
                ' Empty slots are left out of the list.
                If g_strInputFilenames(nIndex).Length > 0 Then
                    .Items.Add(g_strInputFilenames(nIndex))
                End If
            Next
            .Text = g_strInputFilenames(0)
        End With
    End Sub
End Class
