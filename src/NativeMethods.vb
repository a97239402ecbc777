' The Windows calls of the program. The private-profile (INI file) functions keep the Win32
' signatures that the callers use but are written in managed code, so they work on real INI files
' on every platform: sections in brackets, key=value lines, case-insensitive names. The window
' calls have nothing to act on outside Windows and do nothing.
Imports System.Text

Friend NotInheritable Class NativeMethods

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Copies the value of key in section, or defaultValue, into buffer (cut to size - 1 characters)
    ''' and returns the number of characters copied.
    ''' </summary>
    Public Shared Function GetPrivateProfileString(section As String, key As String, defaultValue As String,
                                                   ByRef buffer As String, size As Integer, fileName As String) As Integer
        Dim value As String = If(defaultValue, "")
        Dim lines As List(Of String) = ReadLines(fileName)
        Dim index As Integer = FindKey(lines, FindSection(lines, section), key)
        If index >= 0 Then
            Dim line As String = lines(index)
            value = line.Substring(line.IndexOf("="c) + 1).Trim()
        End If
        If value.Length > size - 1 Then value = value.Substring(0, Math.Max(size - 1, 0))
        buffer = value & buffer.Substring(Math.Min(value.Length, buffer.Length))
        Return value.Length
    End Function

    ''' <summary>
    ''' Writes key=value into section, adding the section or key when missing. A value of Nothing
    ''' deletes the key, a key of Nothing the whole section.
    ''' </summary>
    Public Shared Function WritePrivateProfileString(section As String, key As String, value As String, fileName As String) As Boolean
        Dim lines As List(Of String) = ReadLines(fileName)
        Dim sectionIndex As Integer = FindSection(lines, section)
        If key Is Nothing Then
            If sectionIndex >= 0 Then
                lines.RemoveRange(sectionIndex, SectionEnd(lines, sectionIndex) - sectionIndex)
            End If
        Else
            Dim keyIndex As Integer = FindKey(lines, sectionIndex, key)
            If value Is Nothing Then
                If keyIndex >= 0 Then lines.RemoveAt(keyIndex)
            ElseIf keyIndex >= 0 Then
                lines(keyIndex) = key & "=" & value
            ElseIf sectionIndex >= 0 Then
                Dim insertAt As Integer = SectionEnd(lines, sectionIndex)
                While insertAt > sectionIndex + 1 AndAlso lines(insertAt - 1).Trim() = ""
                    insertAt -= 1
                End While
                lines.Insert(insertAt, key & "=" & value)
            Else
                lines.Add("[" & section & "]")
                lines.Add(key & "=" & value)
            End If
        End If
        File.WriteAllLines(fileName, lines, Encoding.Default)
        Return True
    End Function

    Public Shared Function DeletePrivateProfileSection(section As String, key As Integer, value As Integer, fileName As String) As Boolean
        Return WritePrivateProfileString(section, Nothing, Nothing, fileName)
    End Function

    Public Shared Function GetUserDefaultUILanguage() As Integer
        Return Globalization.CultureInfo.CurrentUICulture.LCID
    End Function

    Public Shared Function SetForegroundWindow(hWnd As IntPtr) As Boolean
        Return False
    End Function

    Public Shared Function ShowWindow(hWnd As Integer, nCmdShow As Integer) As Boolean
        Return False
    End Function

    Private Shared Function ReadLines(fileName As String) As List(Of String)
        If Not File.Exists(fileName) Then Return New List(Of String)
        Return New List(Of String)(File.ReadAllLines(fileName, Encoding.Default))
    End Function

    Private Shared Function FindSection(lines As List(Of String), section As String) As Integer
        For i As Integer = 0 To lines.Count - 1
            Dim line As String = lines(i).Trim()
            If line.StartsWith("[") AndAlso line.EndsWith("]") AndAlso
               String.Equals(line.Substring(1, line.Length - 2).Trim(), section, StringComparison.OrdinalIgnoreCase) Then
                Return i
            End If
        Next
        Return -1
    End Function

    Private Shared Function SectionEnd(lines As List(Of String), sectionIndex As Integer) As Integer
        Dim i As Integer = sectionIndex + 1
        While i < lines.Count AndAlso Not lines(i).Trim().StartsWith("[")
            i += 1
        End While
        Return i
    End Function

    Private Shared Function FindKey(lines As List(Of String), sectionIndex As Integer, key As String) As Integer
        If sectionIndex < 0 Then Return -1
        For i As Integer = sectionIndex + 1 To SectionEnd(lines, sectionIndex) - 1
            Dim separator As Integer = lines(i).IndexOf("="c)
            If separator > 0 AndAlso String.Equals(lines(i).Substring(0, separator).Trim(), key, StringComparison.OrdinalIgnoreCase) Then
                Return i
            End If
        Next
        Return -1
    End Function

End Class
