' Simulated FCM interface with a load cell, for CydeLin's FCM screens (a device, not a real one):
' model DI-100 (20-bit counts, 3.51 V excitation), DI-1000 or DI-1000HS-1K (24-bit counts at gain
' 64, 5.05 V). The cell gives 2 mV/V at a load of 100. Answers end in CR LF: a blank line "A"; MODEL
' the model; "?" a version line; ID what SS1 stored; "NAME VALUE" (UNITS, LC, mVolt, mVolt2, ncal,
' CAL, FAZ, CCA to CCD, TCA to TCD...) stores a parameter and answers "A", "NAME" alone answers its
' value, unknown ones "??"; Settings lists the model and every parameter. R answers the counts of
' the applied load, W the load worked out from them (CAL m: from FAZ, mVolt, mVolt2 and LC; CAL C:
' the cubic CCA..CCD, or TCA..TCD below FAZ with ncal 2), less the tare that CT0 takes.
Public Class Fcm
    Inherits Device

    Private Const CellMvPerV As Double = 2, CellLoad As Double = 100, ZeroCounts As Long = 5000
    Private Shared ReadOnly Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
    Private ReadOnly _model As String
    Private ReadOnly _voltsPerCount, _excitation As Double

    Public Sub New(model As String)
        _model = model.ToUpperInvariant()
        If _model = "DI-100" Then
            _excitation = 3.51 : _voltsPerCount = _excitation / 2 / 68 / &HFFFFF
        Else
            _excitation = 5.05 : _voltsPerCount = _excitation / 64 / 16777216
        End If
        For Each p In {"SS1 " & _model.Replace("-", "") & "-0001", "UNITS LB", "LC 100.00", "mVolt 2.000000", "mVolt2 2.000000", "ncal 1", "CAL m", "FAZ " & ZeroCounts}
            Parameters(p.Split(" "c)(0)) = p.Split(" "c)(1)
        Next
        Commands("") = Function(rest) Reply("A")
        Commands("MODEL") = Function(rest) Reply(_model)
        Commands("?") = Function(rest) Reply(_model & " Version 1.20")
        Commands("ID") = Function(rest) Reply(Parameters("SS1"))
        Commands("SETTINGS") = Function(rest) Reply(_model) & String.Concat(Parameters.Select(Function(p) Reply(p.Key & " " & p.Value)))
        ' One conversion takes 20 ms, which paces the polls.
        Commands("R") = Function(rest)
                            Threading.Thread.Sleep(20)
                            Return Reply(Counts().ToString())
                        End Function
        Commands("W") = Function(rest)
                            Threading.Thread.Sleep(20)
                            Return Reply(String.Format(Inv, "{0,10:0.000}", LoadCell.Tared(Parameters, Counts(), AddressOf LoadOf)))
                        End Function
        Commands("CT0") = Function(rest)
                              Threading.Thread.Sleep(20)
                              Parameters("FT0") = Counts().ToString()
                              Return Reply("Tared " & Parameters("FT0"))
                          End Function
    End Sub

    Private Shared Function Reply(text As String) As String
        Return text & vbCr & vbLf
    End Function

    Protected Overrides Function Answer(name As String, rest As String) As String
        If rest <> "" Then Parameters(name) = rest : Return Reply("A")
        Return Reply(If(Parameters.ContainsKey(name), Parameters(name), "??"))
    End Function

    ''' <summary>The counts of the applied load.</summary>
    Private Function Counts() As Long
        Return ZeroCounts + CLng(Math.Round(AppliedLoad / CellLoad * CellMvPerV / 1000 * _excitation / _voltsPerCount))
    End Function

    Private Function LoadOf(cc As Double) As Double
        Dim below = LoadCell.Value(Parameters, "ncal") = 2 AndAlso cc < LoadCell.Value(Parameters, "FAZ")
        If Parameters("CAL").Equals("C", StringComparison.OrdinalIgnoreCase) Then
            Return LoadCell.Polynomial(Parameters, cc, If(below, {"TCA", "TCB", "TCC", "TCD"}, {"CCA", "CCB", "CCC", "CCD"}))
        End If
        Dim mv = LoadCell.Value(Parameters, If(below, "mVolt2", "mVolt"))
        Return If(mv = 0, 0, (cc - LoadCell.Value(Parameters, "FAZ")) * _voltsPerCount * 1000 / _excitation / mv * LoadCell.Value(Parameters, "LC"))
    End Function
End Class
