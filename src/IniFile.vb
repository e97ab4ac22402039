''' <summary>
''' The plug-in's own settings file: [section] lines, each followed by its key=value lines. A value
''' is everything after the first "=", commas and pipes included.
''' </summary>
Public Class IniFile

    Private Sections As New Dictionary(Of String, Dictionary(Of String, String))

    ''' <summary>
    ''' Reads the file. Unless append is True, the keys held so far are dropped first.
    ''' </summary>
    Public Sub Load(ByVal FileName As String, ByVal append As Boolean)
        If Not append Then Sections.Clear()
        Dim section As String = ""
        For Each line As String In IO.File.ReadAllLines(FileName)
            line = line.Trim
            If line.StartsWith("[") And line.EndsWith("]") Then
                section = line.Substring(1, line.Length - 2)
            ElseIf line.Contains("=") Then
                SetKeyValue(section, line.Substring(0, line.IndexOf("=")).Trim, line.Substring(line.IndexOf("=") + 1).Trim)
            End If
        Next
    End Sub

    ''' <summary>
    ''' A missing section or key gives the default.
    ''' </summary>
    Public Function GetKeyValue(ByVal section As String, ByVal key As String, ByVal defaultvalue As String) As String
        If Sections.ContainsKey(section) AndAlso Sections(section).ContainsKey(key) Then Return Sections(section)(key)
        Return defaultvalue
    End Function

    Public Sub SetKeyValue(ByVal section As String, ByVal key As String, ByVal value As String)
        If Not Sections.ContainsKey(section) Then Sections(section) = New Dictionary(Of String, String)
        Sections(section)(key) = value
    End Sub

    Public Sub Save(ByVal FileName As String)
        Dim text As New System.Text.StringBuilder
        For Each section As KeyValuePair(Of String, Dictionary(Of String, String)) In Sections
            text.AppendLine("[" & section.Key & "]")
            For Each key As KeyValuePair(Of String, String) In section.Value
                text.AppendLine(key.Key & "=" & key.Value)
            Next
            text.AppendLine()
        Next
        IO.File.WriteAllText(FileName, text.ToString)
    End Sub

End Class
