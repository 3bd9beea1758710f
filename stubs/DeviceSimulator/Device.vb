' Base of the simulated devices: collects characters into CR-ended command lines and answers
' each. A device keeps its parameters; a model adds commands to Commands in its constructor
' (name, then a function of the rest of the line that returns the answer).
Public MustInherit Class Device
    Protected ReadOnly Parameters As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Protected ReadOnly Commands As New Dictionary(Of String, Func(Of String, String))(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly _line As New Text.StringBuilder

    ''' <summary>File that holds the applied load; it can be rewritten while the simulator runs.</summary>
    Public Property LoadFile As String = ""

    Public Shared Function Create(model As String) As Device
        Select Case model.ToUpperInvariant()
            Case "DQ4000" : Return New Dq4000Cell()
            Case "DI-100", "DI-1000", "DI-1000HS-1K" : Return New Fcm(model)
            Case Else : Return ILoad.Create(model)
        End Select
    End Function

    Private _appliedLoad As Double

    ''' <summary>The applied load read from LoadFile, 0 while there is none; the last one while the file is being rewritten.</summary>
    Public ReadOnly Property AppliedLoad As Double
        Get
            Dim value As Double
            If File.Exists(LoadFile) AndAlso Double.TryParse(File.ReadAllText(LoadFile).Trim, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, value) Then _appliedLoad = value
            Return _appliedLoad
        End Get
    End Property

    ''' <summary>While set, its answer is sent again and again (a count stream), until a character arrives.</summary>
    Public Property Stream As Func(Of String)

    ''' <summary>Takes one received character; returns the answer once a line is complete.</summary>
    Public Overridable Function Receive(c As Char) As String
        Stream = Nothing
        If c = vbLf Then Return ""
        If c <> vbCr Then _line.Append(c) : Return ""
        Dim line = _line.ToString.Trim
        _line.Clear()
        Dim space = line.IndexOf(" "c)
        Dim name = If(space < 0, line, line.Substring(0, space))
        Dim rest = If(space < 0, "", line.Substring(space + 1).Trim)
        If Commands.ContainsKey(name) Then Return Commands(name)(rest)
        Return Answer(name, rest)
    End Function

    ''' <summary>A line that no command takes.</summary>
    Protected MustOverride Function Answer(name As String, rest As String) As String
End Class
