''' <summary>
''' Reads and writes an INI file ([section] and key=value lines) with .NET's own file calls.
''' </summary>
Public Class CsIniFile

    ''' <summary>
    ''' The value of the key, or strRetFalse when the key is missing or its value is empty.
    ''' </summary>
    Public Function GetINIString(ByVal Section As String, ByVal Key As String, ByVal iniName As String, Optional ByVal strRetFalse As String = "") As String
        Dim lines As List(Of String) = ReadLines(iniName)
        Dim i As Integer = FindKey(lines, Section, Key)
        If i < 0 Then Return strRetFalse
        Dim ret As String = lines(i).Substring(lines(i).IndexOf("=") + 1).Trim()
        If ret = "" Then Return strRetFalse
        Return ret
    End Function

    ''' <summary>
    ''' The value of the key as a whole number, or iDefault when it is missing or not a number.
    ''' </summary>
    Public Function GetINIInt(ByVal Section As String, ByVal Key As String, ByVal iniName As String, Optional ByVal iDefault As Integer = 0) As Integer
        Dim ret As Integer
        If Integer.TryParse(GetINIString(Section, Key, iniName), ret) Then Return ret
        Return iDefault
    End Function

    ''' <summary>
    ''' Writes key=str into the section, adding the section or the key when missing.
    ''' </summary>
    Public Function SetINIString(ByVal Section As String, ByVal Key As String, ByVal str As String, ByVal iniName As String) As Boolean
        Dim lines As List(Of String) = ReadLines(iniName)
        Dim i As Integer = FindKey(lines, Section, Key)
        If i >= 0 Then
            lines(i) = Key & "=" & str
        Else
            Dim s As Integer = lines.FindIndex(Function(l) l.Trim().Equals("[" & Section & "]", StringComparison.OrdinalIgnoreCase))
            If s < 0 Then
                lines.Add("[" & Section & "]")
                s = lines.Count - 1
            End If
            ' After the section's last line.
            Dim e As Integer = s + 1
            While e < lines.Count AndAlso Not lines(e).Trim().StartsWith("[")
                e = e + 1
            End While
            lines.Insert(e, Key & "=" & str)
        End If
        Try
            IO.File.WriteAllLines(iniName, lines)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Private Function ReadLines(ByVal iniName As String) As List(Of String)
        If Not IO.File.Exists(iniName) Then Return New List(Of String)
        Return New List(Of String)(IO.File.ReadAllLines(iniName))
    End Function

    ''' <summary>
    ''' The line of the key in the section, or -1.
    ''' </summary>
    Private Function FindKey(ByVal lines As List(Of String), ByVal Section As String, ByVal Key As String) As Integer
        Dim inSection As Boolean = False
        For i As Integer = 0 To lines.Count - 1
            Dim l As String = lines(i).Trim()
            If l.StartsWith("[") Then
                inSection = l.Equals("[" & Section & "]", StringComparison.OrdinalIgnoreCase)
            ElseIf inSection AndAlso l.Contains("=") AndAlso l.Substring(0, l.IndexOf("=")).Trim().Equals(Key, StringComparison.OrdinalIgnoreCase) Then
                Return i
            End If
        Next
        Return -1
    End Function

End Class
