''' <summary>
''' Reads and writes a classic Windows INI file of [section] lines and key=value lines. Section
''' and key names are compared without case. The file is read anew on every call, so a value
''' written through another instance is seen at once. A missing file, section or key gives the
''' default.
''' </summary>
Public Class Inireader
    Private ReadOnly mPath As String

    Public Sub New(ByVal path As String)
        mPath = path
    End Sub

    ''' <summary>
    ''' Returns the value of key in section, trimmed and without enclosing quotes. A key written
    ''' with nothing after "=" gives "", not the default.
    ''' </summary>
    Public Function ReadString(ByVal section As String, ByVal key As String, Optional ByVal defaultValue As String = "") As String
        Dim lines = ReadLines()
        Dim first = FindSection(lines, section)
        If first < 0 Then Return defaultValue
        For i = first + 1 To SectionEnd(lines, first) - 1
            If SameName(KeyOf(lines(i)), key) Then
                Dim value = lines(i).Substring(lines(i).IndexOf("="c) + 1).Trim
                ' As in Windows, one pair of matching quotes around the value is dropped.
                If value.Length >= 2 AndAlso (value(0) = """"c OrElse value(0) = "'"c) AndAlso value(value.Length - 1) = value(0) Then
                    value = value.Substring(1, value.Length - 2)
                End If
                Return value
            End If
        Next
        Return defaultValue
    End Function

    ''' <summary>ReadString under the name the callers of IniFile (an alias of this class) use.</summary>
    Public Function GetString(ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String
        Return ReadString(section, key, defaultValue)
    End Function

    ''' <summary>
    ''' Returns the leading number of the value as a whole number ("12.7" gives 12, "abc" gives
    ''' 0), or defaultValue when the key is missing.
    ''' </summary>
    Public Function ReadInteger(ByVal section As String, ByVal key As String, Optional ByVal defaultValue As Integer = 0) As Integer
        Dim value = ReadString(section, key, Nothing)
        If value Is Nothing Then Return defaultValue
        Return CInt(Fix(Val(value)))
    End Function

    ''' <summary>
    ''' Returns the entries of section as written, "name=value", in file order. Blank lines and
    ''' ";" comments are left out. A missing section gives an empty array.
    ''' </summary>
    Public Function GetSectionKeys(ByVal section As String) As String()
        Dim lines = ReadLines()
        Dim first = FindSection(lines, section)
        Dim entries As New List(Of String)
        If first >= 0 Then
            For i = first + 1 To SectionEnd(lines, first) - 1
                Dim s = lines(i).Trim
                If s.Length > 0 AndAlso Not s.StartsWith(";") Then entries.Add(s)
            Next
        End If
        Return entries.ToArray
    End Function

    ''' <summary>
    ''' Sets key in section to value. The file and the section are created when missing, an
    ''' existing key has its line replaced, a new key is added after the section's last entry, and
    ''' every other line is kept.
    ''' </summary>
    Public Sub Write(ByVal section As String, ByVal key As String, ByVal value As String)
        Dim lines = ReadLines()
        Dim newLine = key & "=" & value
        Dim first = FindSection(lines, section)
        If first < 0 Then
            lines.Add("[" & section & "]")
            lines.Add(newLine)
        Else
            Dim last = SectionEnd(lines, first)
            Dim insertAt = first + 1
            Dim found = False
            For i = first + 1 To last - 1
                If SameName(KeyOf(lines(i)), key) Then
                    lines(i) = newLine
                    found = True
                    Exit For
                End If
                If lines(i).Trim.Length > 0 Then insertAt = i + 1
            Next
            If Not found Then lines.Insert(insertAt, newLine)
        End If
        ' GetBytes writes no byte-order mark, which a classic INI file does not have.
        File.WriteAllBytes(mPath, Encoding.Default.GetBytes(String.Join(vbCrLf, lines) & vbCrLf))
    End Sub

    Private Function ReadLines() As List(Of String)
        If Not File.Exists(mPath) Then Return New List(Of String)
        Return New List(Of String)(File.ReadAllLines(mPath, Encoding.Default))
    End Function

    ''' <summary>
    ''' Index of the first "[section]" line, or -1.
    ''' </summary>
    Private Shared Function FindSection(ByVal lines As List(Of String), ByVal section As String) As Integer
        For i = 0 To lines.Count - 1
            If SameName(SectionOf(lines(i)), section) Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Index of the next section line after first, or the line count.
    ''' </summary>
    Private Shared Function SectionEnd(ByVal lines As List(Of String), ByVal first As Integer) As Integer
        For i = first + 1 To lines.Count - 1
            If SectionOf(lines(i)) IsNot Nothing Then Return i
        Next
        Return lines.Count
    End Function

    Private Shared Function SectionOf(ByVal line As String) As String
        Dim s = line.Trim
        If Not s.StartsWith("[") OrElse s.IndexOf("]"c) < 0 Then Return Nothing
        Return s.Substring(1, s.IndexOf("]"c) - 1).Trim
    End Function

    ''' <summary>
    ''' The key name of a key=value line, or Nothing for a comment or a line without "=".
    ''' </summary>
    Private Shared Function KeyOf(ByVal line As String) As String
        Dim s = line.Trim
        If s.StartsWith(";") OrElse s.IndexOf("="c) < 0 Then Return Nothing
        Return s.Substring(0, s.IndexOf("="c)).Trim
    End Function

    Private Shared Function SameName(ByVal found As String, ByVal wanted As String) As Boolean
        Return found IsNot Nothing AndAlso String.Equals(found, If(wanted, "").Trim, StringComparison.OrdinalIgnoreCase)
    End Function
End Class
