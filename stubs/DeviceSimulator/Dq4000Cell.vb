' Simulated DQ4000 with a load cell, for CydeLin (a device, not a real one): the DQ4000 of
' Dq4000.vb, which also answers MODEL ("DQ4000"), the channel select S0 to S9 (answered with the
' command; S alone answers the channel), the count poll o0s1, the load poll o0w1 and the tare CT0
' from the load cell (LoadCell.vb). Until written, a parameter reads as its default below, which
' "?" does not list.
Public Class Dq4000Cell
    Inherits Dq4000

    Private _channel As String = "1"
    Private ReadOnly Defaults As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"CS1", "DQ4000-0001"}, {"CS0", "SKU-100"}, {"CLC", "100"}, {"CPS", "10"}, {"CSS", "1"}, {"CLA", "0"}, {"CK0", "0"},
        {"CCA", "0"}, {"CCB", "0"}, {"CCC", "1.0E-4"}, {"CCD", "-100"}, {"FIT", "C"}}

    Public Sub New()
        Commands("MODEL") = Function(rest) Reply("DQ4000")
        Commands("S") = Function(rest) Reply(_channel)
        For ch = 0 To 9
            Dim n = ch.ToString()
            Commands("S" & n) = Function(rest)
                                    _channel = n
                                    Return Reply("S" & n)
                                End Function
        Next
        LoadCell.AddPolls(Me, Commands, Parameters, "o0s1", "o0w1", AddressOf LoadOf)
    End Sub

    Protected Overrides Function Answer(name As String, rest As String) As String
        Dim stored = MyBase.Answer(name, rest)
        If rest <> "" OrElse stored <> Reply("E") Then Return stored
        Dim key = If(Defaults.ContainsKey(name), name, "C" & name.Substring(1))
        Return If(Defaults.ContainsKey(key), Reply(Defaults(key)), stored)
    End Function

    Private Function LoadOf(x As Double) As Double
        Dim p As New Dictionary(Of String, String)(Defaults, StringComparer.OrdinalIgnoreCase)
        For Each kv In Parameters
            p(kv.Key) = kv.Value
        Next
        If p("FIT") = "Q" Then Return Fit(p, x, {"CQA", "CQB", "CQC"}, {"TQA", "TQB", "TQC"})
        Return Fit(p, x, {"CCA", "CCB", "CCC", "CCD"}, {"TCA", "TCB", "TCC", "TCD"})
    End Function
End Class
