Imports System.IO

''' <summary>
''' Reads and writes keys of INI files ([section] and key=value lines). Sections and keys match
''' ignoring case.
''' </summary>
Public Class cIniArray

    ''' <summary>The key's value, or sDefault when the file, the section or the key is missing.</summary>
    Public Function LeeINI(sFileName As String, sSection As String, sKeyName As String, sDefault As String) As String
        If Not File.Exists(sFileName) Then Return sDefault
        Dim lines = File.ReadAllLines(sFileName)
        Dim found = FindKey(lines, sSection, sKeyName)
        If found < 0 Then Return sDefault
        Return lines(found).Substring(lines(found).IndexOf("="c) + 1).Trim()
    End Function

    ''' <summary>Writes the key, making the file, the section or the key when missing.</summary>
    Public Sub GrabaINI(sFileName As String, sSection As String, sKeyName As String, sValue As String)
        Dim lines As New List(Of String)
        If File.Exists(sFileName) Then lines.AddRange(File.ReadAllLines(sFileName))
        Dim entry = sKeyName & "=" & sValue
        Dim found = FindKey(lines.ToArray(), sSection, sKeyName)
        If found >= 0 Then
            lines(found) = entry
        Else
            Dim section = lines.FindIndex(Function(l) IsSection(l, sSection))
            If section < 0 Then
                lines.Add("[" & sSection & "]")
                lines.Add(entry)
            Else
                Dim last = section
                Do While last + 1 < lines.Count AndAlso Not lines(last + 1).TrimStart().StartsWith("[")
                    last += 1
                Loop
                lines.Insert(last + 1, entry)
            End If
        End If
        File.WriteAllLines(sFileName, lines)
    End Sub

    Private Shared Function IsSection(line As String, section As String) As Boolean
        Return String.Equals(line.Trim(), "[" & section & "]", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>The index of the key's line inside the section, or -1.</summary>
    Private Shared Function FindKey(lines As String(), section As String, key As String) As Integer
        Dim inSection = False
        For i = 0 To lines.Length - 1
            Dim line = lines(i).Trim()
            If line.StartsWith("[") Then
                inSection = IsSection(line, section)
            ElseIf inSection AndAlso line.Contains("=") AndAlso
                   String.Equals(line.Substring(0, line.IndexOf("="c)).Trim(), key.Trim(), StringComparison.OrdinalIgnoreCase) Then
                Return i
            End If
        Next
        Return -1
    End Function

End Class
