Option Compare Text

Imports System.IO

''' <summary>
''' Reads and writes the program's INI file: [section] lines, each followed by key=value lines.
''' Sections and keys match without regard to case. Every call reads the whole file, and every write
''' saves it at once. Keys read before any Section is set are those above the first [section] line.
''' </summary>
Public Class LvIniFile
    ''' <summary>
    ''' One file per program, named after the program, in the user's application data folder:
    ''' %APPDATA%\name.ini on Windows, ~/.config/name.ini on Linux.
    ''' </summary>
    Public Shared Property FileName As String = Path.Combine(
        Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData),
        If(Reflection.Assembly.GetEntryAssembly()?.GetName.Name, "LvMfgUserControls") & ".ini")
    Public Property Section As String = String.Empty

    Public Function GetString(ByVal key As String, ByVal defaultValue As String) As String
        Dim lines As List(Of String) = ReadLines()
        Dim i As Integer = FindKey(lines, key)
        If i < 0 Then Return defaultValue
        Return lines(i).Substring(lines(i).IndexOf("="c) + 1).Trim
    End Function
    Public Function GetInteger(ByVal key As String, ByVal defaultValue As Integer) As Integer
        Dim value As Integer
        Return If(Integer.TryParse(GetString(key, ""), value), value, defaultValue)
    End Function
    Public Function GetDouble(ByVal key As String, ByVal defaultValue As Double) As Double
        Dim value As Double
        Return If(Double.TryParse(GetString(key, ""), value), value, defaultValue)
    End Function
    Public Sub WriteString(ByVal key As String, ByVal value As String)
        Dim lines As List(Of String) = ReadLines()
        Dim i As Integer = FindKey(lines, key)
        If i < 0 Then
            Dim header As Integer = FindSection(lines)
            If header = -2 Then
                lines.Add("[" & Section & "]")
                header = lines.Count - 1
            End If
            i = SectionEnd(lines, header)
            ' New keys go after the section's last entry, ahead of any blank lines.
            Do While i > header + 1 AndAlso lines(i - 1).Trim.Length = 0
                i -= 1
            Loop
            lines.Insert(i, "")
        End If
        lines(i) = key & "=" & value
        Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(FileName)))
        File.WriteAllLines(FileName, lines)
    End Sub
    Public Sub WriteInteger(ByVal key As String, ByVal value As Integer)
        WriteString(key, value.ToString)
    End Sub
    Public Function GetAllSectionNames() As String()
        Return (From l In ReadLines() Let t = l.Trim Where t.StartsWith("[") AndAlso t.EndsWith("]")
                Select t.Substring(1, t.Length - 2).Trim).ToArray
    End Function

    Private Shared Function ReadLines() As List(Of String)
        If Not File.Exists(FileName) Then Return New List(Of String)
        Return File.ReadAllLines(FileName).ToList
    End Function
    ''' <summary>
    ''' Index of the section's header line; -1 when no section is set (the lines above the first
    ''' header), -2 when the file has no such section.
    ''' </summary>
    Private Function FindSection(ByVal lines As List(Of String)) As Integer
        If String.IsNullOrEmpty(Section) Then Return -1
        Dim i As Integer = lines.FindIndex(Function(l) l.Trim = "[" & Section.Trim & "]")
        Return If(i < 0, -2, i)
    End Function
    Private Shared Function SectionEnd(ByVal lines As List(Of String), ByVal header As Integer) As Integer
        Dim i As Integer = header + 1
        Do While i < lines.Count AndAlso Not lines(i).TrimStart.StartsWith("[")
            i += 1
        Loop
        Return i
    End Function
    Private Function FindKey(ByVal lines As List(Of String), ByVal key As String) As Integer
        Dim header As Integer = FindSection(lines)
        If header = -2 Then Return -1
        For i As Integer = header + 1 To SectionEnd(lines, header) - 1
            Dim eq As Integer = lines(i).IndexOf("="c)
            If eq > 0 AndAlso lines(i).Substring(0, eq).Trim = key Then Return i
        Next
        Return -1
    End Function
End Class
