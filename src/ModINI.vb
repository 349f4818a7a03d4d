''' <summary>
''' Keeps application settings in settings.ini next to the executable, under one "Settings" section,
''' through the Win32 private-profile API. GetSetting and MassSave fix the file and section. Both
''' route through INIRead and INIWrite, which accept any file, section and key. Every value is read
''' and written as a string.
''' </summary>
Module modINI
    Private Declare Unicode Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringW" ( _
    ByVal lpApplicationName As String, _
    ByVal lpKeyName As String, _
    ByVal lpString As String, _
    ByVal lpFileName As String) As Integer

    Private Declare Unicode Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringW" ( _
    ByVal lpApplicationName As String, _
    ByVal lpKeyName As String, _
    ByVal lpDefault As String, _
    ByVal lpReturnedString As String, _
    ByVal nSize As Integer, _
    ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' The path is built once, when the module is first used.
    ''' </summary>
    Private sPath As String = Application.StartupPath & "\settings.ini"

    Function GetSetting(ByVal sSet As String) As String
        ' A missing key gives the empty default, so callers get "" and not Nothing.
        Return INIRead(sPath, "Settings", sSet, "")
    End Function

    ''' <summary>
    ''' Each of the eight keys must be present, because a missing one gives Nothing and ToString
    ''' then throws after the earlier keys are already written.
    ''' </summary>
    Sub MassSave(ByVal vals As Hashtable)
        INIWrite(sPath, "Settings", "max_recent_results", vals("max_recent_results").ToString)
        INIWrite(sPath, "Settings", "max_search_results", vals("max_search_results").ToString)
        INIWrite(sPath, "Settings", "file_size", vals("file_size").ToString)

        INIWrite(sPath, "Settings", "text_life", vals("text_life").ToString)
        INIWrite(sPath, "Settings", "file_life", vals("file_life").ToString)
        INIWrite(sPath, "Settings", "text_life_val", vals("text_life_val").ToString)
        INIWrite(sPath, "Settings", "file_life_val", vals("file_life_val").ToString)
        INIWrite(sPath, "Settings", "theme", vals("theme").ToString)
    End Sub

    Function INIRead(ByVal INIPath As String, _
    ByVal SectionName As String, _
    ByVal KeyName As String, _
    ByVal DefaultValue As String) As String
        Dim rStr As String
        Dim ret As Integer

        ' The API fills this 1024-character buffer, so longer values come back truncated.
        rStr = Space(1024)

        ret = GetPrivateProfileString(SectionName, _
        KeyName, _
        DefaultValue, _
        rStr, _
        rStr.Length, _
        INIPath)

        ' ret counts the characters copied, without the terminator. For a stored "dark", ret is 4
        ' and Substring drops the trailing padding spaces.
        If ret > 0 Then
            Return rStr.Substring(0, ret)
        Else
            Return ""
        End If
    End Function

    Sub INIWrite(ByVal INIPath As String, _
    ByVal SectionName As String, _
    ByVal KeyName As String, _
    ByVal TheValue As String)
        ' The API creates the file and the section if they don't exist, and the return value is
        ' not checked.
        WritePrivateProfileString(SectionName, _
            KeyName, TheValue, INIPath)
    End Sub
End Module
