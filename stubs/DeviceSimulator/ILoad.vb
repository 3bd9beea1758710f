' Simulated iLoad sensor for CydeLin (a device, not a real one), with one of the firmwares that
' CydeLin tells apart by its answer to "?": production, ProdU, v7H, v8D, v9C, v9E, CSD1, v9APWL
' or v9P (model "iLoad-v9P" and so on; "iLoad" alone is v9C). Answers end in CR LF: a blank line
' "A"; MODEL "iLoad", "CSD" on CSD1 and "E" on production, ProdU and v7H, which don't know it; "?"
' the name and the firmware ("Firmware v9P", "Firmware 1.0" on production). "NAME VALUE" stores
' a parameter and answers "A"; "NAME" alone answers its value, "Sxx" what "Cxx" stored, unknown
' ones "E". CF and QF choose the cubic or the quadratic coefficients (read back as SF). The count
' poll (S on v8D, v9C, v9E, v9APWL and v9P, else o0s1), the load poll (W, else o0w1) and the tare
' CT0 answer from the load cell (LoadCell.vb).
Public Class ILoad
    Inherits Device

    Private Shared ReadOnly Firmwares As String() = {"production", "ProdU", "v7H", "v8D", "v9C", "v9E", "CSD1", "v9APWL", "v9P"}
    Private ReadOnly _firmware As String

    ''' <summary>Nothing unless model is iLoad or iLoad-FIRMWARE.</summary>
    Public Shared Function Create(model As String) As Device
        Dim parts = model.Split("-"c)
        If Not parts(0).Equals("iLoad", StringComparison.OrdinalIgnoreCase) Then Return Nothing
        Dim firmware = Firmwares.FirstOrDefault(Function(f) f.Equals(If(parts.Length > 1, parts(1), "v9C"), StringComparison.OrdinalIgnoreCase))
        Return If(firmware Is Nothing, Nothing, New ILoad(firmware))
    End Function

    Private Sub New(firmware As String)
        _firmware = firmware
        Dim sw = {"v8D", "v9C", "v9E", "v9APWL", "v9P"}.Contains(firmware)
        Commands("") = Function(rest) Reply("A")
        Commands("SAVE") = Function(rest) Reply("A")
        Commands("MODEL") = Function(rest) Reply(If(firmware = "CSD1", "CSD", If({"production", "ProdU", "v7H"}.Contains(firmware), "E", "iLoad")))
        Commands("?") = Function(rest) Reply("iLoad") & Reply("Firmware " & If(firmware = "production", "1.0", firmware))
        Commands("CF") = Function(rest) Store("CF", "C")
        Commands("QF") = Function(rest) Store("CF", "Q")
        LoadCell.AddPolls(Me, Commands, Parameters, If(sw, "S", "o0s1"), If(sw, "W", "o0w1"), AddressOf LoadOf)
        For Each p In {"CS1 iLoad-0001", "CS0 SKU-100", "CLC 100", "CPS 10", "CSS 1", "CLA 0", "CK0 0"}
            Store(p.Split(" "c)(0), p.Split(" "c)(1))
        Next
        ' Coefficients that read the applied load before any calibration: load = counts / 10000 - 100.
        Select Case firmware
            Case "production" : Store("CQA", "0") : Store("CQB", "1.0E-4") : Store("CQC", "-100")
            Case "ProdU", "v7H" : Store("CQA", "0") : Store("CQB", "0") : Store("CQC", "1.0E-4") : Store("CQD", "-100") : Store("CF", "C")
            Case "v9APWL", "v9P" : Store("C00", "1000000") : Store("L00", "0") : Store("C01", "2000000") : Store("L01", "100") : Store("CNP", "2")
            Case Else : Store("CCA", "0") : Store("CCB", "0") : Store("CCC", "1.0E-4") : Store("CCD", "-100") : Store("CF", "C")
        End Select
    End Sub

    Private Function Store(name As String, value As String) As String
        Parameters(name) = value
        Return Reply("A")
    End Function

    Private Shared Function Reply(text As String) As String
        Return text & vbCr & vbLf
    End Function

    Protected Overrides Function Answer(name As String, rest As String) As String
        If rest <> "" Then Return Store(name, rest)
        If Parameters.ContainsKey(name) Then Return Reply(Parameters(name))
        If name.StartsWith("S", StringComparison.OrdinalIgnoreCase) AndAlso Parameters.ContainsKey("C" & name.Substring(1)) Then Return Reply(Parameters("C" & name.Substring(1)))
        Return Reply("E")
    End Function

    Private Function LoadOf(x As Double) As Double
        Dim quadratic = Parameters.ContainsKey("CF") AndAlso Parameters("CF") = "Q"
        Select Case _firmware
            Case "v9APWL", "v9P" : Return PointTable(Parameters, x)
            Case "production" : Return Polynomial(Parameters, x, "CQA", "CQB", "CQC")
            Case "ProdU" : Return Fit(Parameters, x, {"CQA", "CQB", "CQC", "CQD"}, {"CA2", "CB2", "CC2", "CD2"})
            Case "v7H" : Return If(quadratic, Polynomial(Parameters, x, "CQA", "CQB", "CQC"), Polynomial(Parameters, x, "CQA", "CQB", "CQC", "CQD"))
            Case Else
                Return If(quadratic, Fit(Parameters, x, {"CQA", "CQB", "CQC"}, {"TQA", "TQB", "TQC"}),
                          Fit(Parameters, x, {"CCA", "CCB", "CCC", "CCD"}, {"TCA", "TCB", "TCC", "TCD"}))
        End Select
    End Function
End Class
