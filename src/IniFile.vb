Imports System.IO

''' <summary>
''' Reads and writes [Section] Key=Value files: the settings (GLB_INIFilePath) and the results
''' file the parent program reads (GLB_AppResultsFilePath). It never throws: an empty path or a
''' file that cannot be read gives the defaults, and a write that fails writes nothing.
''' </summary>
Public Class IniFile

    ''' <summary>
    ''' Only the path is kept. Each read and write opens the file again, so changes made by other
    ''' code between calls are seen.
    ''' </summary>
    Private PRV_FilePath As String

    Public Sub New(ByVal file_path As String)
        PRV_FilePath = file_path
    End Sub

    ''' <summary>
    ''' The whole file is read into a list of lines, one line is changed or added, and the whole
    ''' list is written back.
    ''' </summary>
    Public Sub WriteString(ByVal section As String, ByVal key As String, ByVal value As String, Optional ByVal comment As String = "")
        Try
            If PRV_FilePath = "" Then Exit Sub
            Dim lines As New List(Of String)
            If File.Exists(PRV_FilePath) Then lines.AddRange(File.ReadAllLines(PRV_FilePath))
            Dim section_line As Integer = FindSection(lines, section)
            ' A missing section is added at the end of the file, with this key as its only entry.
            If section_line < 0 Then
                lines.Add("[" & section & "]")
                lines.Add(key & "=" & value)
            Else
                Dim key_line As Integer = FindKey(lines, section_line, key)
                If key_line >= 0 Then
                    ' The whole key line is replaced, so any spacing or trailing text on it is
                    ' lost.
                    lines(key_line) = key & "=" & value
                Else
                    'After the last non-blank line of the section.
                    Dim insert_at As Integer = section_line + 1
                    ' Scans forward to the next section header, or to the end of the file.
                    Do While insert_at < lines.Count AndAlso Not lines(insert_at).Trim.StartsWith("[")
                        insert_at += 1
                    Loop
                    ' Steps back over blank lines so they stay between sections. For example, with
                    ' "[A]", "x=1", "", "[B]", the scan stops at "[B]" (index 3) and steps back to
                    ' 2, so the new key goes right after "x=1".
                    Do While insert_at > section_line + 1 AndAlso lines(insert_at - 1).Trim = ""
                        insert_at -= 1
                    Loop
                    lines.Insert(insert_at, key & "=" & value)
                End If
            End If
            File.WriteAllLines(PRV_FilePath, lines)
        Catch ex As Exception
        End Try
    End Sub

    Private Function ReadValue(ByVal section As String, ByVal key As String, ByVal default_value As String) As String
        Try
            If PRV_FilePath = "" OrElse Not File.Exists(PRV_FilePath) Then Return default_value
            Dim lines As New List(Of String)(File.ReadAllLines(PRV_FilePath))
            ' A missing section gives -1, which FindKey also returns as -1, so the default is
            ' used.
            Dim key_line As Integer = FindKey(lines, FindSection(lines, section), key)
            If key_line < 0 Then Return default_value
            ' Everything after the first "=" is the value, so "a=b=c" reads as "b=c".
            Return lines(key_line).Substring(lines(key_line).IndexOf("="c) + 1).Trim
        Catch ex As Exception
            Return default_value
        End Try
    End Function

    Public Function GetInteger(ByVal section As String, ByVal key As String, ByVal default_value As Integer, Optional ByVal comment As String = "") As Integer
        Dim value As Integer
        ' Passing "" means both a missing key and text that does not parse, such as "12.5", return
        ' default_value.
        If Integer.TryParse(ReadValue(section, key, ""), value) Then Return value
        Return default_value
    End Function

    Public Function GetBoolean(ByVal section As String, ByVal key As String, ByVal default_value As Boolean, Optional ByVal comment As String = "") As Boolean
        ' Case is ignored, so "TRUE" and "False" are read. Any other text, such as "yes", gives
        ' the default.
        Dim value As String = ReadValue(section, key, "").ToLowerInvariant
        If value = "1" OrElse value = "true" Then Return True
        If value = "0" OrElse value = "false" Then Return False
        Return default_value
    End Function

    Public Sub WriteInteger(ByVal section As String, ByVal key As String, ByVal value As Integer, Optional ByVal comment As String = "")
        WriteString(section, key, value.ToString, comment)
    End Sub

    Public Sub WriteBoolean(ByVal section As String, ByVal key As String, ByVal value As Boolean, Optional ByVal comment As String = "")
        ' Writes "1" or "0", which GetBoolean reads back.
        WriteString(section, key, If(value, "1", "0"), comment)
    End Sub

    Private Shared Function FindSection(ByVal lines As List(Of String), ByVal section As String) As Integer
        ' Headers match after trimming and ignoring case, and the first matching header is used.
        Return lines.FindIndex(Function(l) String.Equals(l.Trim, "[" & section & "]", StringComparison.OrdinalIgnoreCase))
    End Function

    Private Shared Function FindKey(ByVal lines As List(Of String), ByVal section_line As Integer, ByVal key As String) As Integer
        If section_line < 0 Then Return -1
        For i As Integer = section_line + 1 To lines.Count - 1
            Dim line As String = lines(i).Trim
            ' The search stops at the next header, so a key is only found inside its own section.
            If line.StartsWith("[") Then Exit For
            Dim pos As Integer = line.IndexOf("="c)
            ' pos > 0 skips lines with no "=" and lines that start with "=". Keys match ignoring
            ' case, and the first match is returned.
            If pos > 0 AndAlso String.Equals(line.Substring(0, pos).Trim, key, StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Return -1
    End Function

End Class
