''' <summary>
''' Reads a Windows-style .ini file ([section], key=value). A missing file reads as empty.
''' </summary>
Public Class INIReader
    Implements IDisposable

    Private ReadOnly Sections As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)

    Public Sub New(ByVal Path As String)
        If Not IO.File.Exists(Path) Then Exit Sub
        Dim Current As Dictionary(Of String, String) = Nothing
        For Each RawLine As String In IO.File.ReadAllLines(Path)
            Dim Line As String = RawLine.Trim
            If Line.Length = 0 OrElse Line.StartsWith(";") OrElse Line.StartsWith("#") Then Continue For
            If Line.StartsWith("[") AndAlso Line.EndsWith("]") Then
                Dim Name As String = Line.Substring(1, Line.Length - 2).Trim
                If Not Sections.TryGetValue(Name, Current) Then
                    Current = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                    Sections.Add(Name, Current)
                End If
            ElseIf Current IsNot Nothing AndAlso Line.Contains("=") Then
                Dim i As Integer = Line.IndexOf("="c)
                Current(Line.Substring(0, i).Trim) = Line.Substring(i + 1).Trim
            End If
        Next
    End Sub

    ''' <summary>The value, or an empty string when the section or key is missing.</summary>
    Public Function GetValue(ByVal Section As String, ByVal Key As String) As String
        Dim s As Dictionary(Of String, String) = Nothing
        Dim v As String = Nothing
        If Sections.TryGetValue(Section, s) AndAlso s.TryGetValue(Key, v) Then Return v
        Return String.Empty
    End Function

    ''' <summary>The keys of a section, in file order; none when the section is missing.</summary>
    Public Function GetKeys(ByVal Section As String) As String()
        Dim s As Dictionary(Of String, String) = Nothing
        If Sections.TryGetValue(Section, s) Then Return s.Keys.ToArray
        Return New String() {}
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Sections.Clear()
    End Sub

End Class
