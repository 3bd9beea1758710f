' Simulated DQ4000. Answers end in CR LF. "NAME VALUE" stores a parameter and acknowledges with
' "A"; "NAME" alone answers its value, and "Sxx" answers what "Cxx" stored (CLC 100, then SLC);
' a blank line answers "A", anything unknown "E". "?" lists the stored parameters, as lines that
' could be written back.
Public Class Dq4000
    Inherits Device

    Public Sub New()
        Commands("") = Function(rest) Reply("A")
        Commands("SAVE") = Function(rest) Reply("A")
        Commands("?") = Function(rest) Reply("DQ4000") & String.Concat(Parameters.Select(Function(p) Reply(p.Key & " " & p.Value)))
    End Sub

    Protected Function Reply(text As String) As String
        Return text & vbCr & vbLf
    End Function

    Protected Overrides Function Answer(name As String, rest As String) As String
        If rest <> "" Then Parameters(name) = rest : Return Reply("A")
        If Parameters.ContainsKey(name) Then Return Reply(Parameters(name))
        If name.StartsWith("S", StringComparison.OrdinalIgnoreCase) AndAlso Parameters.ContainsKey("C" & name.Substring(1)) Then Return Reply(Parameters("C" & name.Substring(1)))
        Return Reply("E")
    End Function
End Class
