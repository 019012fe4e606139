' Stand-in for kernel32's GetPrivateProfileString, a Windows DLL function that can't be had here.
' It reads key=value under [section] from an INI file.
Module Kernel32

    ''' <summary>
    ''' Fills lpReturnedString with the value (at most nSize - 1 characters) and returns the count
    ''' copied; the default is used when the file, section or key is missing.
    ''' </summary>
    Public Function GetPrivateProfileString(ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByRef lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
        Dim value As String = lpDefault
        If IO.File.Exists(lpFileName) Then
            Dim section As String = ""
            For Each line As String In IO.File.ReadAllLines(lpFileName)
                line = line.Trim()
                If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                    section = line.Substring(1, line.Length - 2).Trim()
                ElseIf line.Contains("=") AndAlso String.Equals(section, lpApplicationName, StringComparison.OrdinalIgnoreCase) _
                        AndAlso String.Equals(line.Substring(0, line.IndexOf("=")).Trim(), lpKeyName, StringComparison.OrdinalIgnoreCase) Then
                    value = line.Substring(line.IndexOf("=") + 1).Trim()
                    Exit For
                End If
            Next
        End If
        If value.Length > nSize - 1 Then value = value.Substring(0, nSize - 1)
        lpReturnedString = value & Mid(lpReturnedString, value.Length + 1)
        Return value.Length
    End Function

End Module
