''' <summary>
''' Reads and writes a Windows-style INI file: [Section] lines followed by key=value lines.
''' Section and key names match without regard to case. A write keeps every other line.
''' </summary>
Public Class ClsIni
    Private ReadOnly iniPath As String

    Public Sub New(path As String)
        iniPath = path
    End Sub

    ''' <summary>
    ''' Returns the value of key in section, or defaultValue when the file, section or key is missing.
    ''' </summary>
    Public Function GetProfileString(section As String, key As String, defaultValue As String) As String
        Dim lines As List(Of String) = ReadLines()
        Dim index As Integer = FindKey(lines, section, key, Nothing)
        If index < 0 Then
            Return defaultValue
        End If
        Return lines(index).Substring(lines(index).IndexOf("="c) + 1).Trim()
    End Function

    ''' <summary>
    ''' Sets key in section to value, creating the file, the section or the key where missing.
    ''' </summary>
    Public Sub WriteProfileString(section As String, key As String, value As String)
        Dim lines As List(Of String) = ReadLines()
        Dim entry As String = key & "=" & value
        Dim sectionEnd As Integer
        Dim index As Integer = FindKey(lines, section, key, sectionEnd)
        If index >= 0 Then
            lines(index) = entry
        ElseIf sectionEnd >= 0 Then
            lines.Insert(sectionEnd, entry)
        Else
            lines.Add("[" & section & "]")
            lines.Add(entry)
        End If
        IO.File.WriteAllLines(iniPath, lines)
    End Sub

    Private Function ReadLines() As List(Of String)
        If IO.File.Exists(iniPath) Then
            Return New List(Of String)(IO.File.ReadAllLines(iniPath))
        End If
        Return New List(Of String)()
    End Function

    ''' <summary>
    ''' Returns the line index of key in section, or -1. sectionEnd is set to the index after the
    ''' section's last non-blank line, or -1 when the section is missing.
    ''' </summary>
    Private Function FindKey(lines As List(Of String), section As String, key As String, ByRef sectionEnd As Integer) As Integer
        Dim inSection As Boolean = False
        sectionEnd = -1
        For i As Integer = 0 To lines.Count - 1
            Dim line As String = lines(i).Trim()
            If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                inSection = String.Equals(line.Substring(1, line.Length - 2).Trim(), section, StringComparison.OrdinalIgnoreCase)
                If inSection Then
                    sectionEnd = i + 1
                End If
            ElseIf inSection AndAlso line <> "" Then
                sectionEnd = i + 1
                Dim equalsIndex As Integer = line.IndexOf("="c)
                If equalsIndex > 0 AndAlso String.Equals(line.Substring(0, equalsIndex).Trim(), key, StringComparison.OrdinalIgnoreCase) Then
                    Return i
                End If
            End If
        Next
        Return -1
    End Function
End Class
