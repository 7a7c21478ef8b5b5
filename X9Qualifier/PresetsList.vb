''' <summary>
''' The recent custom presets files, newest first, listed below a separator at the foot of a menu.
''' The list is kept between runs in the user's settings (GetSetting/SaveSetting, section
''' "PresetsList", keys FileName1 to FileName&lt;maxEntries&gt;). Clicking an entry raises
''' LoadPresetsFile with its file name.
''' </summary>
Public Class PresetsList
    Private m_ApplicationName As String
    Private m_INIFileDirectory As String
    Private m_FileMenu As System.Windows.Forms.Menu
    Private m_NumEntries As Integer
    Private m_FileNames As Collection
    Private m_MenuItems As Collection

    Public Event LoadPresetsFile(ByVal file_name As String)

    ''' <summary>
    ''' Entries for files in strINIFileDirectory show the file name alone, others the full path.
    ''' </summary>
    Public Sub New(ByVal strApplicationName As String, ByVal strINIFileDirectory As String, ByVal oFileMenu As System.Windows.Forms.Menu, ByVal nNumEntries As Integer)
        m_ApplicationName = strApplicationName
        m_INIFileDirectory = strINIFileDirectory
        m_FileMenu = oFileMenu
        m_NumEntries = nNumEntries
        m_FileNames = New Collection
        m_MenuItems = New Collection
        LoadPresetsList()
        ShowPresetsList()
    End Sub

    ''' <summary>
    ''' Puts strFilename at the top of the list, dropping the oldest entry past maxEntries.
    ''' </summary>
    Public Sub Add(ByVal strFilename As String)
        If m_FileNames.Contains(strFilename) Then
            m_FileNames.Remove(strFilename)
        End If
        If m_FileNames.Count > 0 Then
            m_FileNames.Add(strFilename, strFilename, 1)
        Else
            m_FileNames.Add(strFilename, strFilename)
        End If
        While m_FileNames.Count > m_NumEntries
            m_FileNames.Remove(m_FileNames.Count)
        End While
        SavePresetsList()
    End Sub

    Public Sub Remove(ByVal strFilename As String)
        If m_FileNames.Contains(strFilename) Then
            m_FileNames.Remove(strFilename)
            SavePresetsList()
        End If
    End Sub

    Public Sub RemoveAll()
        m_FileNames.Clear()
        SavePresetsList()
    End Sub

    Private Sub LoadPresetsList()

        Dim st As String = ""
        Dim i As Integer

        ' Reads FileName1 through FileName<m_NumEntries> from the registry and skips empty ones.
        ' Each name is its own key, so a repeat makes Collection.Add throw. m_FileNames must
        ' already exist.
        For i = 1 To m_NumEntries
            st = GetSetting(m_ApplicationName, "PresetsList", "FileName" & CStr(i), "")
            If st.Length > 0 Then
                m_FileNames.Add(st, st)
            End If
        Next i


    End Sub

    ''' <summary>
    ''' Stores every slot, an empty one as "", then rebuilds the menu entries.
    ''' </summary>
    Private Sub SavePresetsList()
        Dim i As Integer
        For i = 1 To m_NumEntries
            If i <= m_FileNames.Count Then
                SaveSetting(m_ApplicationName, "PresetsList", "FileName" & CStr(i), CStr(m_FileNames(i)))
            Else
                SaveSetting(m_ApplicationName, "PresetsList", "FileName" & CStr(i), "")
            End If
        Next i
        ShowPresetsList()
    End Sub

    Private Sub ShowPresetsList()
        Dim oItem As System.Windows.Forms.MenuItem
        Dim strFilename As String
        Dim i As Integer

        For Each oItem In m_MenuItems
            m_FileMenu.MenuItems.Remove(oItem)
        Next
        m_MenuItems.Clear()
        If m_FileNames.Count = 0 Then
            Exit Sub
        End If

        oItem = New System.Windows.Forms.MenuItem("-")
        m_FileMenu.MenuItems.Add(oItem)
        m_MenuItems.Add(oItem)
        For i = 1 To m_FileNames.Count
            strFilename = CStr(m_FileNames(i))
            If String.Equals(IO.Path.GetDirectoryName(strFilename), m_INIFileDirectory, StringComparison.OrdinalIgnoreCase) Then
                oItem = New System.Windows.Forms.MenuItem("&" & CStr(i) & " " & IO.Path.GetFileName(strFilename))
            Else
                oItem = New System.Windows.Forms.MenuItem("&" & CStr(i) & " " & strFilename)
            End If
            oItem.Tag = strFilename
            AddHandler oItem.Click, AddressOf PresetsItem_Click
            m_FileMenu.MenuItems.Add(oItem)
            m_MenuItems.Add(oItem)
        Next i
    End Sub

    Private Sub PresetsItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent LoadPresetsFile(CStr(CType(sender, System.Windows.Forms.MenuItem).Tag))
    End Sub
End Class
