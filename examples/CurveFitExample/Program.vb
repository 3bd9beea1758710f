' Fits a few calibration points (counts against load) with each fit of LvCurveFitLib and prints them.
Module Program
    Sub Main()
        ' Counts rise to 4600 at load 100 and come back, ending at 20, so the rising and falling
        ' runs differ at each load.
        Dim counts As Double() = {0, 1000, 2100, 3300, 4600, 3350, 2150, 1050, 20}
        Dim loads As Double() = {0, 25, 50, 75, 100, 75, 50, 25, 0}
        ' The one-way piecewise fits get only the first five points, the rising run from 0 to
        ' 4600.
        Dim upCounts = counts.Take(5).ToList(), upLoads = loads.Take(5).ToList()
        Dim fits As New List(Of LvCurveFit) From {
            New LvLinearFit(counts, loads, 100), New LvQuadraticFit(counts, loads, 100),
            New LvCubicFitMathNet(counts, loads, 100), New LvPwl1Way(upCounts, upLoads, 100),
            New LvPwl2Way(counts, loads, 100), New LvPwlWithOffset(upCounts, upLoads, 100)}
        For Each fit In fits
            fit.Fit()
            Console.Write("{0,-10} fitted={1} R2={2:0.000000}", fit.FitMethod, fit.IsFitted, fit.RSquared())
            ' Coefficients print only for fits derived from LvPolyFit, from k0 upwards; TryCast
            ' gives Nothing for the others.
            Dim poly = TryCast(fit, LvPolyFit)
            If poly IsNot Nothing Then
                For i = 0 To poly.Order
                    Console.Write(" k{0}={1:0.000000E0}", i, poly.Coeff(i))
                Next
            End If
            ' The two-way fit is read on the chosen curve: 2100 rising and 2150 falling, each
            ' being the counts at load 50.
            If TypeOf fit Is LvPwl2Way Then
                Console.Write(" up(2100)={0:0.000} down(2150)={1:0.000}", DirectCast(fit, LvPwl2Way).y(2100, LvPwl2Way.Enum_CurveToUse.XGoingUp), DirectCast(fit, LvPwl2Way).y(2150, LvPwl2Way.Enum_CurveToUse.XComingDown))
            Else
                Console.Write(" y(2100)={0:0.000} FS error={1:0.000}% zero return={2:0.000}%", fit.y(2100), fit.FullScaleErrorPercent, fit.ZeroReturnErrorPercent)
            End If
            Console.WriteLine()
        Next
    End Sub
End Module
