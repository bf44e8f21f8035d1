''' <summary>
''' Windows-style ini file of [Section] and key=value lines; names are matched without case.
''' </summary>
Public Class IniFile
    Private ReadOnly Put As String

    Public Sub New(ByVal path As String)
        Put = path
    End Sub

    ''' <summary>The key's value, or def when the file, section or key is missing.</summary>
    Public Function GetString(ByVal section As String, ByVal key As String, ByVal def As String) As String
        Dim st As List(Of String) = Stroki()
        Dim i As Integer = Naiti(st, section, key)
        If i < 0 Then Return def
        Return st(i).Substring(st(i).IndexOf("="c) + 1).Trim()
    End Function

    Public Function GetInteger(ByVal section As String, ByVal key As String, ByVal def As Integer) As Integer
        Dim n As Integer
        If Integer.TryParse(GetString(section, key, ""), n) Then Return n
        Return def
    End Function

    ''' <summary>Replaces the key's value, or adds the key (and its section, and the file).</summary>
    Public Sub WriteInteger(ByVal section As String, ByVal key As String, ByVal value As Integer)
        Dim st As List(Of String) = Stroki()
        Dim i As Integer = Naiti(st, section, key)
        If i >= 0 Then
            st(i) = key & "=" & value
        Else
            i = st.FindIndex(Function(s) Sekcia(s, section))
            If i < 0 Then st.Add("[" & section & "]") : i = st.Count - 1
            st.Insert(i + 1, key & "=" & value)
        End If
        IO.File.WriteAllLines(Put, st)
    End Sub

    ' The line of the key inside the section, or -1.
    Private Function Naiti(ByVal st As List(Of String), ByVal section As String, ByVal key As String) As Integer
        Dim v As Boolean = False
        For i As Integer = 0 To st.Count - 1
            Dim s As String = st(i).Trim()
            If s.StartsWith("[") Then
                v = Sekcia(s, section)
            ElseIf v And s.Contains("=") Then
                If String.Equals(s.Substring(0, s.IndexOf("="c)).Trim(), key, StringComparison.OrdinalIgnoreCase) Then Return i
            End If
        Next
        Return -1
    End Function

    Private Function Sekcia(ByVal s As String, ByVal section As String) As Boolean
        Return String.Equals(s.Trim(), "[" & section & "]", StringComparison.OrdinalIgnoreCase)
    End Function

    Private Function Stroki() As List(Of String)
        If IO.File.Exists(Put) Then Return New List(Of String)(IO.File.ReadAllLines(Put))
        Return New List(Of String)
    End Function
End Class
