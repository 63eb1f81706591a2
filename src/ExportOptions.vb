''' <summary>
''' The settings file: a plain INI file ([section] lines, then key=value lines), read and written
''' in managed code.
''' </summary>
Public Class ExportOptions

    ''' <summary>
    ''' The full path of the INI file.
    ''' </summary>
    Public Property IniFilePath As String

    ''' <summary>
    ''' The value of key in section, or defaultValue when the file, the section or the key is
    ''' missing.
    ''' </summary>
    Public Function ReadValue(ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String
        If Not IO.File.Exists(IniFilePath) Then Return defaultValue

        Dim w_Section As String = Nothing
        For Each w_Line As String In IO.File.ReadAllLines(IniFilePath)
            Dim w_Text As String = w_Line.Trim()
            Dim w_Opened As String = SectionOf(w_Text)
            If w_Opened IsNot Nothing Then
                w_Section = w_Opened
            ElseIf IsKeyLine(w_Section, w_Text, section, key) Then
                Return w_Text.Substring(w_Text.IndexOf("="c) + 1).Trim()
            End If
        Next
        Return defaultValue
    End Function

    ''' <summary>
    ''' Sets key in section to value, adding the section or the key when missing. Every other
    ''' line of the file stays as it was.
    ''' </summary>
    Public Sub WriteValue(ByVal section As String, ByVal key As String, ByVal value As String)
        Dim w_Lines As New List(Of String)
        If IO.File.Exists(IniFilePath) Then w_Lines.AddRange(IO.File.ReadAllLines(IniFilePath))

        Dim w_Section As String = Nothing
        Dim w_InsertAt As Integer = -1
        For w_Index As Integer = 0 To w_Lines.Count - 1
            Dim w_Text As String = w_Lines(w_Index).Trim()
            Dim w_Opened As String = SectionOf(w_Text)
            If w_Opened IsNot Nothing Then
                w_Section = w_Opened
                If String.Equals(w_Section, section, StringComparison.OrdinalIgnoreCase) Then w_InsertAt = w_Index + 1
            ElseIf IsKeyLine(w_Section, w_Text, section, key) Then
                w_Lines(w_Index) = key & "=" & value
                IO.File.WriteAllLines(IniFilePath, w_Lines)
                Return
            ElseIf w_Text.Length > 0 AndAlso String.Equals(w_Section, section, StringComparison.OrdinalIgnoreCase) Then
                w_InsertAt = w_Index + 1
            End If
        Next

        If w_InsertAt < 0 Then
            w_Lines.Add("[" & section & "]")
            w_InsertAt = w_Lines.Count
        End If
        w_Lines.Insert(w_InsertAt, key & "=" & value)
        IO.File.WriteAllLines(IniFilePath, w_Lines)
    End Sub

    ''' <summary>
    ''' The section that a [section] line opens, or Nothing for any other line.
    ''' </summary>
    Private Shared Function SectionOf(ByVal text As String) As String
        If text.StartsWith("[") AndAlso text.EndsWith("]") Then Return text.Substring(1, text.Length - 2).Trim()
        Return Nothing
    End Function

    ''' <summary>
    ''' True when text is a key=value line of the wanted key, in the wanted section.
    ''' </summary>
    Private Shared Function IsKeyLine(ByVal currentSection As String, ByVal text As String, ByVal section As String, ByVal key As String) As Boolean
        Return String.Equals(currentSection, section, StringComparison.OrdinalIgnoreCase) AndAlso
            text.IndexOf("="c) > 0 AndAlso
            String.Equals(text.Substring(0, text.IndexOf("="c)).Trim(), key, StringComparison.OrdinalIgnoreCase)
    End Function

End Class
