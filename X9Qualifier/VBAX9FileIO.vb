Imports System.IO
Imports System.Reflection

''' <summary>
''' The settings file. Every setting is a String field named s_ and the key it is stored under,
''' for example s_DimMinWidth is the line "DimMinWidth=4.2". Flags hold "Yes" or "No". The five
''' recent input files are the keys InputFilename1 to InputFilename5. Custom presets (.QPR) are
''' files of the same form.
''' </summary>
Public Class VBAX9FileIO
    Private VBG As vbax9globals

    Public Const INI_FILENAME As String = "X9Qualifier.ini"
    Public Const INI_SECTION As String = "[X9Qualifier]"

    ''' <summary>
    ''' The INI named with -i on the command line. When it is set, it is read and written instead
    ''' of the INI in VBG.g_originalDir. It is not itself a setting.
    ''' </summary>
    Public s_AlternateINI As String = ""

    Public s_FileName As String = ""
    Public s_InputFilenames() As String = New String(4) {"", "", "", "", ""}
    Public s_AuxFileName As String = ""
    Public s_DestinationFile As String = ""
    Public s_DestinationCorrectMicrFile As String = ""
    Public s_WorkingDirectory As String = ""
    Public s_ResultsDirectory As String = ""
    Public s_SourceConvertToUCD As String = ""
    Public s_DestinationConvertToUCD As String = ""
    Public s_ReportFile As String = ""
    Public s_PickFile As String = ""
    Public s_AnalysisFile As String = ""
    Public s_ReturnCodeData As String = ""
    Public s_SourceRec61Version As String = "1"
    Public s_DestRec61Version As String = "1"
    Public s_SourceRec68Version As String = "1"
    Public s_DestRec68Version As String = "1"
    Public s_Encoding As String = "EBCDIC"
    Public s_ByteOrder As String = "Intel"
    Public s_TIFFByteOrder As String = "Intel"
    Public s_OpTypeEncoding As String = "Unspecified"
    Public s_OpTypeByteOrder As String = "Unspecified"
    Public s_RepairMaxImageSize As String = "140000"
    Public s_RepairThreshold As String = "6"

    ' Thresholds start at the values CommandLineMode falls back to when one cannot be read.
    Public s_DimMinWidth As String = "4.2"
    Public s_DimMaxWidth As String = "9.4"
    Public s_DimMinHeight As String = "2.28"
    Public s_DimMaxHeight As String = "4.52"
    Public s_PCDimMinWidth As String = "4.2"
    Public s_PCDimMaxWidth As String = "6.25"
    Public s_PCDimMinHeight As String = "2.28"
    Public s_PCDimMaxHeight As String = "4.52"
    Public s_DimMaxHeightDelta As String = "0.6"
    Public s_DimMaxWidthDelta As String = "0.5"
    Public s_CompMinFrontSize As String = "414"
    Public s_CompMaxFrontSize As String = "140000"
    Public s_CompMinBackSize As String = "414"
    Public s_CompMaxBackSize As String = "100000"
    Public s_DarkMinFront As String = "2.1"
    Public s_DarkMaxFront As String = "39"
    Public s_DarkMinBack As String = "0"
    Public s_DarkMaxBack As String = "39"
    Public s_ConfMinAuxOnUs As String = "94"
    Public s_ConfMinRoute As String = "94"
    Public s_ConfMinOnUs As String = "94"
    Public s_ConfMinAmount As String = "0"
    Public s_MinMicrConfidence As String = "80"
    Public s_MinRCCThreshold As String = "100"
    Public s_FrontSkew As String = "10"
    Public s_BackSkew As String = "10"
    Public s_FTCUpperLeft As String = "1"
    Public s_FTCLowerLeft As String = "1"
    Public s_FTCUpperRight As String = "1"
    Public s_FTCLowerRight As String = "1"
    Public s_BTCUpperLeft As String = "1"
    Public s_BTCLowerLeft As String = "1"
    Public s_BTCUpperRight As String = "1"
    Public s_BTCLowerRight As String = "1"
    Public s_FrontSpotWidth As String = "3"
    Public s_FrontSpotHeight As String = "3"
    Public s_FrontSpotDensity As String = "100"
    Public s_BackSpotWidth As String = "3"
    Public s_BackSpotHeight As String = "3"
    Public s_BackSpotDensity As String = "100"

    Public s_DepositSlipAsPCSize As String = "No"
    Public s_TestAllItems As String = "No"
    Public s_TestMicrUpsideDown As String = "No"
    Public s_OpValidEOFB As String = "No"
    Public s_OpCompG4 As String = "No"
    Public s_OpCompSize As String = "No"
    Public s_OpDimensions As String = "No"
    Public s_OpDecompression As String = "No"
    Public s_OpDarkness As String = "No"
    Public s_OpSpotNoise As String = "No"
    Public s_OpImageSkew As String = "No"
    Public s_OpCorners As String = "No"
    Public s_OpMICRMismatch As String = "No"
    Public s_OpIRDMicrMismatch As String = "No"
    Public s_OpResolution As String = "No"
    Public s_OpBW As String = "No"
    Public s_OpMissingImage As String = "No"
    Public s_OpNotTIFF As String = "No"
    Public s_OpWrongDataType As String = "No"
    Public s_OpDataMismatch As String = "No"
    Public s_OpOrientation As String = "No"
    Public s_OpMultipleStrips As String = "No"
    Public s_OpX937Format As String = "No"
    Public s_OpRes200dpi As String = "No"
    Public s_OpFillOrder As String = "No"
    Public s_OpPhotoInterp As String = "No"
    Public s_OpEndianDir As String = "No"
    Public s_OpMissingTags As String = "No"
    Public s_OPTIFFOptions As String = "No"
    Public s_OpSubFile As String = "No"
    Public s_OpPrivateTags As String = "No"
    Public s_OpPrintReady As String = "No"
    Public s_OpBalance As String = "No"
    Public s_OpType As String = "No"
    Public s_OpBadChars As String = "No"
    Public s_CB_OpenAnalysis As String = "No"
    Public s_ConvertImages As String = "Yes"
    Public s_RepairImages As String = "No"
    Public s_TIFFCorrectSingleFile As String = "No"
    Public s_TIFFCorrectRepairImages As String = "No"
    Public s_ConvertNonABAtoCredit As String = "No"
    Public s_T_TIFFCorrectorSource As String = ""
    Public s_T_TIFFCorrectorDest As String = ""
    Public s_C_AnalyzerICLFormat As String = "UCD 187"

    ''' <summary>
    ''' The X9 viewer starts in the program folder, where the format analysis library lies.
    ''' </summary>
    Public s_X9Viewer As String = System.Windows.Forms.Application.StartupPath & "\x9viewer.exe"
    Public s_XMLViewer As String = ""
    Public s_txtViewer As String = ""

    ''' <summary>
    ''' The application log, a name under VBG.g_originalDir or a full path, and whether
    ''' VBG.logMessage writes to it.
    ''' </summary>
    Public s_LogFile As String = "X9Qualifier.log"
    Public s_LogEnable As String = "Yes"

    Public Sub New(ByRef ax9globals As vbax9globals)
        VBG = ax9globals
    End Sub

    ''' <summary>
    ''' Reads the INI named with -i, or else the one in VBG.g_originalDir. With no INI there the
    ''' defaults stay and VBG.g_defaultSettings is 1. Returns False when the INI named with -i is
    ''' missing or an INI cannot be read.
    ''' </summary>
    Public Function F_LoadSettings() As Boolean
        Dim strINI As String = F_SettingsFilename()

        VBG.g_defaultSettings = 0
        If Not File.Exists(strINI) Then
            If s_AlternateINI.Length > 0 Then
                Return False
            End If
            VBG.g_defaultSettings = 1
            F_SetLog()
            Return True
        End If
        Return F_LoadSettingsFile(strINI)
    End Function

    ''' <summary>
    ''' Writes every setting to the INI that F_LoadSettings reads.
    ''' </summary>
    Public Function F_SaveSettings() As Boolean
        Return F_SaveSettingsFile(F_SettingsFilename())
    End Function

    ''' <summary>
    ''' Reads the settings from strFilename. A key the file does not hold keeps its value, and an
    ''' unknown key is ignored.
    ''' </summary>
    Public Function F_LoadSettingsFile(ByVal strFilename As String) As Boolean
        Dim strLine As String
        Dim nPos As Integer
        Try
            For Each strLine In File.ReadAllLines(strFilename)
                nPos = strLine.IndexOf("="c)
                If nPos > 0 Then
                    F_SetSetting(strLine.Substring(0, nPos).Trim(), strLine.Substring(nPos + 1))
                End If
            Next
        Catch ex As Exception
            Return False
        End Try
        F_SetLog()
        Return True
    End Function

    ''' <summary>
    ''' Writes every setting to strFilename, one "key=value" line each.
    ''' </summary>
    Public Function F_SaveSettingsFile(ByVal strFilename As String) As Boolean
        Dim aLines As New List(Of String)
        Dim nI As Integer
        aLines.Add(INI_SECTION)
        For Each oField As FieldInfo In F_SettingFields()
            aLines.Add(oField.Name.Substring(2) & "=" & CStr(oField.GetValue(Me)))
        Next
        For nI = 0 To 4
            aLines.Add("InputFilename" & CStr(nI + 1) & "=" & s_InputFilenames(nI))
        Next
        Try
            If Path.GetDirectoryName(strFilename).Length > 0 Then
                Directory.CreateDirectory(Path.GetDirectoryName(strFilename))
            End If
            File.WriteAllLines(strFilename, aLines.ToArray())
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Private Function F_SettingsFilename() As String
        If s_AlternateINI.Length > 0 Then
            Return s_AlternateINI
        End If
        Return VBG.g_originalDir & "\" & INI_FILENAME
    End Function

    ''' <summary>
    ''' The String fields that are settings: all s_ fields but s_AlternateINI.
    ''' </summary>
    Private Function F_SettingFields() As List(Of FieldInfo)
        Dim aFields As New List(Of FieldInfo)
        For Each oField As FieldInfo In Me.GetType().GetFields()
            If oField.Name.StartsWith("s_") AndAlso oField.FieldType Is GetType(String) AndAlso oField.Name <> "s_AlternateINI" Then
                aFields.Add(oField)
            End If
        Next
        Return aFields
    End Function

    Private Sub F_SetSetting(ByVal strKey As String, ByVal strValue As String)
        Dim nIndex As Integer
        If strKey.StartsWith("InputFilename") AndAlso Integer.TryParse(strKey.Substring(13), nIndex) Then
            If nIndex >= 1 And nIndex <= 5 Then
                s_InputFilenames(nIndex - 1) = strValue
            End If
            Exit Sub
        End If
        For Each oField As FieldInfo In F_SettingFields()
            If oField.Name = "s_" & strKey Then
                oField.SetValue(Me, strValue)
            End If
        Next
    End Sub

    Private Sub F_SetLog()
        VBG.g_LogFile = s_LogFile
        VBG.g_LogEnable = (s_LogEnable = "Yes")
    End Sub
End Class
