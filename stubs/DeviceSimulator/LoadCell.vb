' The simulated load cell behind the CydeLin models (ILoad.vb, Dq4000Cell.vb): its counts follow
' the applied load (Device.AppliedLoad), and the load it reports is worked out from those counts
' through the coefficients stored in the device, less the tare.
Public Module LoadCell
    ''' <summary>Counts at no load and per unit of load.</summary>
    Public Const ZeroCounts As Double = 1000000, CountsPerUnit As Double = 10000

    ''' <summary>Fixed excitation, reference and temperature channels of the count reply.</summary>
    Public Const CX As Long = 4000000, CR As Long = 1000000, TC As Double = 23.5

    Public Function Counts(load As Double) As Long
        Return CLng(Math.Round(ZeroCounts + load * CountsPerUnit))
    End Function

    ''' <summary>The count reply: cc, cx, cr, tc, a zone field and the load in thousandths.</summary>
    Public Function CountsReply(cc As Long, load As Double) As String
        Return String.Join(" ", cc, CX, CR, TC.ToString(Globalization.CultureInfo.InvariantCulture), 0, Thousandths(load))
    End Function

    Public Function Thousandths(load As Double) As String
        Return (load * 1000).ToString("0.#", Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The stored value of name as a number, 0 when it has none.</summary>
    Public Function Value(p As IDictionary(Of String, String), name As String) As Double
        Dim v As Double
        If p.ContainsKey(name) Then Double.TryParse(p(name), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, v)
        Return v
    End Function

    ''' <summary>The polynomial whose coefficients are stored under names, highest order first.</summary>
    Public Function Polynomial(p As IDictionary(Of String, String), x As Double, ParamArray names As String()) As Double
        Dim y As Double
        For Each name In names
            y = y * x + Value(p, name)
        Next
        Return y
    End Function

    ''' <summary>Compression coefficients, or the tension ones where the load comes out negative and they are stored.</summary>
    Public Function Fit(p As IDictionary(Of String, String), x As Double, compression As String(), tension As String()) As Double
        Dim y = Polynomial(p, x, compression)
        If y < 0 AndAlso tension IsNot Nothing AndAlso p.ContainsKey(tension(0)) Then y = Polynomial(p, x, tension)
        Return y
    End Function

    ''' <summary>Straight lines between the stored points C00/L00 to C(CNP-1)/L(CNP-1), extended past the ends.</summary>
    Public Function PointTable(p As IDictionary(Of String, String), x As Double) As Double
        Dim n = CInt(Value(p, "CNP"))
        If n < 2 Then Return 0
        Dim i = 0
        While i < n - 2 AndAlso x > Value(p, "C" & (i + 1).ToString("00"))
            i += 1
        End While
        Dim c0 = Value(p, "C" & i.ToString("00")), c1 = Value(p, "C" & (i + 1).ToString("00"))
        Dim l0 = Value(p, "L" & i.ToString("00")), l1 = Value(p, "L" & (i + 1).ToString("00"))
        Return If(c1 = c0, l0, l0 + (x - c0) * (l1 - l0) / (c1 - c0))
    End Function

    ''' <summary>Adds the count poll, its stream O0S0, the load poll and the tare CT0 (which stores the counts as FT0) to a model.</summary>
    Public Sub AddPolls(device As Device, commands As IDictionary(Of String, Func(Of String, String)), p As IDictionary(Of String, String),
                        countPoll As String, loadPoll As String, loadOf As Func(Of Double, Double))
        commands(countPoll) = Function(rest)
                                  Dim cc = Counts(device.AppliedLoad)
                                  Return CountsReply(cc, Tared(p, cc, loadOf)) & vbCr & vbLf
                              End Function
        commands("O0S0") = Function(rest)
                               device.Stream = Function() commands(countPoll)("")
                               Return ""
                           End Function
        commands(loadPoll) = Function(rest) Thousandths(Tared(p, Counts(device.AppliedLoad), loadOf)) & vbCr & vbLf
        commands("CT0") = Function(rest)
                              p("FT0") = Counts(device.AppliedLoad).ToString()
                              Return "A" & vbCr & vbLf
                          End Function
    End Sub

    ''' <summary>The reported load: loadOf(counts) less loadOf of the tare counts (FT0, set by CT0) when there are any.</summary>
    Public Function Tared(p As IDictionary(Of String, String), cc As Long, loadOf As Func(Of Double, Double)) As Double
        Return loadOf(cc) - If(p.ContainsKey("FT0"), loadOf(Value(p, "FT0")), 0)
    End Function
End Module
