''' <summary>
''' One INI file ([Section] lines followed by Key=Value lines). Writing keeps every other line as it
''' is; a missing file, section or key is created.
''' </summary>
Public Class INIFile

    Private _filename As String

    Public Sub New(ByVal FileName As String)
        _filename = FileName
    End Sub

    ''' <summary>
    ''' Sets Key in Section to Value. Section and key names are matched without regard to case.
    ''' </summary>
    Public Sub WriteString(ByVal Section As String, ByVal Key As String, ByVal Value As String)
        Dim lines As New ArrayList
        If IO.File.Exists(_filename) Then lines.AddRange(IO.File.ReadAllLines(_filename))

        Dim sectionLine As Integer = -1
        For n As Integer = 0 To lines.Count - 1
            If String.Equals(CStr(lines(n)).Trim, "[" & Section & "]", StringComparison.OrdinalIgnoreCase) Then
                sectionLine = n
                Exit For
            End If
        Next
        If sectionLine = -1 Then
            lines.Add("[" & Section & "]")
            lines.Add(Key & "=" & Value)
        Else
            ' The section runs to the next [..] line or the end of the file.
            Dim i As Integer = sectionLine + 1
            Dim insertAt As Integer = i
            Do While i < lines.Count AndAlso Not lines(i).TrimStart.StartsWith("[")
                Dim eq As Integer = lines(i).IndexOf("="c)
                If eq > 0 AndAlso String.Equals(lines(i).Substring(0, eq).Trim, Key, StringComparison.OrdinalIgnoreCase) Then
                    lines(i) = Key & "=" & Value
                    IO.File.WriteAllLines(_filename, CType(lines.ToArray(GetType(String)), String()))
                    Exit Sub
                End If
                If lines(i).Trim <> "" Then insertAt = i + 1
                i += 1
            Loop
            lines.Insert(insertAt, Key & "=" & Value)
        End If
        IO.File.WriteAllLines(_filename, CType(lines.ToArray(GetType(String)), String()))
    End Sub

End Class
