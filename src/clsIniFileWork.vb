' Reads, writes and deletes entries of the INI file named by the public Path field, through the
' Win32 private-profile functions in NativeMethods. Path has to be set before any call. The
' ReadValue overloads fall back to a 1024-character buffer and return the default when the file is
' absent. GetVersionInfo and GetSetupSearchString use ReadValue to fetch a setup's version data
' and its registry search string. WriteValue, DeleteKey and DeleteSection return their input when
' the file or folder check passes and an empty string otherwise.
Imports log4net

''' <summary>
''' Class for simple ini file handling. For read or write values from or to a ini file
'''usage:
'''Dim api as clsIniFile("D:\test.ini")
'''api.writevalue "Main","Version","1.1"
'''edit your key
'''Dim key as string = GetIniValue("Main","Version")
''' </summary>
Public Class ClsIniFileWork

#Region "Class Variables"

    Private Shared ReadOnly Log As ILog = LogManager.GetLogger(GetType(ClsIniFileWork))

    ''' <summary>
    ''' Full path of the INI file that every method works on; set it before calling them.
    ''' </summary>
    Public Path As String

#End Region


#Region "IniFileWork"

    ''' <summary>
    ''' Read  version information of the selected Setup from Server or File
    ''' </summary>
    ''' <param name="givenRegElement">Selected Setup</param>
    Public Sub GetVersionInfo(ByRef givenRegElement As RegElement)
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)

        Dim sMainVersion As String
        ' Two-step lookup: Main/Version names the section that holds the real entries, so
        ' Version=2.1 leads to section [2.1] and its Version, Date and File keys.
        sMainVersion = ReadValue("Main", "Version", "")

        givenRegElement.OnlineVersion = ReadValue(sMainVersion, "Version", "")
        ' The date "24.12.2026" becomes 20261224; a missing Date key gives 0.
        givenRegElement.FileDate = Convert.ToInt32(TsmUtilities.TsmUtilitiesInstance.ConvertDateFormFileToLong(ReadValue(sMainVersion, "Date", "")))
        givenRegElement.Filename = ReadValue(sMainVersion, "File", "")
    End Sub
    ''' <summary>
    ''' Gets the paths where to find the keys of the given setup
    ''' </summary>
    ''' <param name="sSetup">Setup which is currently checked</param>
    ''' <returns>Path to the keys either from 32bit or 64bit registry base key</returns>
    Public Function GetSetupSearchString(sSetup As String) As String
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        Dim nSearch As Integer = 1
        Dim sSearch As String = "Error"
        GetSetupSearchString = ""
        ' The loop body runs once: an empty read ends it, and both branches of a non-empty read
        ' clear sSearch.
        Do While sSearch <> ""
            sSearch = ReadValue(sSetup, "RegistrySearchString", "")

            If sSearch <> "" Then
                ' A colon marks a list of several registry keys; the value is handed to Firstitem
                ' before it is returned.
                If (InStr(sSearch, ":", vbTextCompare) >= 1) Then
                    'case more than one regkey as value - take the first one
                    Call TsmUtilities.TsmUtilitiesInstance.Firstitem(sSearch, ":")
                    GetSetupSearchString = sSearch
                    sSearch = ""
                Else
                    GetSetupSearchString = sSearch
                    sSearch = ""
                End If
            End If
            nSearch += 1
        Loop
    End Function


    ''' <summary>
    ''' Reads a value from an “ini” file. The call specifies a section in the “ini” file and a
    '''key name. The function searches in the file for a line with a matching section and key
    '''and then returns the associated string value.
    ''' </summary>
    ''' <param name="section">Name of the section in the “ini” file.</param>
    ''' <param name="key">Name of the key to be read in the section.</param>
    ''' <param name="defaultValue">Default value to a found named key. Is returned if the
    ''' requested key could not be found.</param>
    ''' <param name="bufferSize">Size in bytes of the returned string.</param>
    ''' <returns>string of the api took elements.</returns>
    Public Function ReadValue(section As String, key As String,
                              defaultValue As String, bufferSize As Integer) _
        As String
        Log.Logger.Log(Nothing, log4net.Core.Level.Trace, "+++", Nothing)

        ' Without the file, no API call is made and the default is returned directly.
        If Not IO.File.Exists(Path) Then
            Return (defaultValue)
        End If
        ' The API writes into this space-filled buffer and returns the number of characters
        ' copied, not counting the terminating null, and Left$ cuts the result to that length.
        ' Values longer than bufferSize - 1 are truncated, and a missing key yields the default.
        Dim value As String = Space$(bufferSize)
        Dim size As Integer
        size = NativeMethods.GetPrivateProfileString(section, key, defaultValue,
                                                     value, bufferSize, Path)
        'returns empty string if no char matched
        Return (Left$(value, size))
    End Function


    Public Function ReadValue(section As String, key As String,
                              defaultValue As String) As String
        ' Overload with a 1024-character buffer.
        Return (ReadValue(section, key, defaultValue, 1024))
    End Function
    'readvalue with default bufferSize
    Public Function ReadValue(section As String, key As String) As String
        Return (ReadValue(section, key, "", 1024))
    End Function

    ''' <summary>
    ''' Write a value to an ‘ini’ file. The method specifies a section in the “ini” file, the
    '''key name, and a string value.
    ''' </summary>
    '''  <param name="section">
    '''     Name of the id to be written
    ''' </param>
    ''' <param name="key">
    '''     Name of the key to be written
    ''' </param>
    ''' <param name="value">
    '''     The string value to be written
    ''' </param>
    ''' <returns>Any value written or not written into the ini file</returns>
    Public Function WriteValue(section As String, key As String, value As String) As String
        Log.Logger.Log(Nothing, log4net.Core.Level.Trace, "+++", Nothing)

        WriteValue = value

        ' WritePrivateProfileString can create the file but not its folder, so only the folder is
        ' checked. The returned string reflects this check, not the outcome of the API call.
        If IO.Directory.Exists(IO.Path.GetDirectoryName(Path)) Then
            NativeMethods.WritePrivateProfileString(section, key, value, Path)
        Else
            WriteValue = String.Empty
        End If
    End Function

    ''' <summary>
    ''' Deletes a key
    '''This call deletes a key (and its value) in the given section
    ''' </summary>
    ''' <param name="section">Name of the section in the “ini” file.</param>
    ''' <param name="key">Name of the key to be read in the section.</param>
    ''' <returns>The deleted key</returns>
    Public Function DeleteKey(section As String, key As String) As String
        Log.Logger.Log(Nothing, log4net.Core.Level.Trace, "+++", Nothing)

        ' Returns the key when the delete was attempted and an empty string when Path is empty or
        ' its folder is missing. Path is tested for empty first because GetDirectoryName rejects
        ' an empty string.
        DeleteKey = key
        'Check if the directory of the file exists
        If Path = "" Then
            DeleteKey = String.Empty
        ElseIf Not IO.Directory.Exists(IO.Path.GetDirectoryName(Path)) Then
            DeleteKey = String.Empty
        Else
            ' A Nothing value makes WritePrivateProfileString remove the key and its value from
            ' the section.
            NativeMethods.WritePrivateProfileString(section, key, Nothing, Path)
        End If
    End Function
    ''' <summary>
    ''' Deletes a section from an 'ini' file
    '''
    ''' </summary>
    ''' <param name="section">Name of the section in the “ini” File</param>
    ''' <returns>Any Value written or not written into the ini file</returns>
    Public Function DeleteSection(section As String) _
        As String
        Log.Logger.Log(Nothing, log4net.Core.Level.Trace, "+++", Nothing)

        DeleteSection = section
        ' Unlike DeleteKey, this requires the file itself to exist, not just its folder; the
        ' section name is returned when the delete was attempted.
        If Path = "" Then
            DeleteSection = String.Empty
        ElseIf Not IO.File.Exists(Path) Then
            DeleteSection = String.Empty
        Else
            NativeMethods.DeletePrivateProfileSection(section, 0, 0,
                                                      Path)
        End If

    End Function


#End Region

End Class
