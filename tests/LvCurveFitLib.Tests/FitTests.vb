''' <summary>
''' Checks the LvCurveFitLib fits against data with known answers. The polynomial fits on x = 0 to 5
''' must recover exact coefficients, with Coeff(0) the constant, and an R² of 1. The line through
''' (0,0), (1,2) and (2,1) is y = 0.5 + 0.5x, with residuals −0.5, 1 and −0.5, so R² = 1 − 1.5/2 =
''' 0.25. Piecewise fits stay unfitted until Fit is called and with fewer than four points. A
''' two-way fit keeps separate rising and falling curves and throws when no curve is named. The
''' offset fit's Tare shifts the caller's x list in place.
''' </summary>
Public Class FitTests
    Private Shared ReadOnly Xs As Double() = {0, 1, 2, 3, 4, 5}

    Private Shared Function Points(f As Func(Of Double, Double)) As Double()
        Return Xs.Select(f).ToArray()
    End Function

    <Fact>
    Public Sub PolynomialFitsRecoverKnownCurves()
        Dim line As New LvLinearFit(Xs, Points(Function(x) 1 + 2 * x), 10)
        Dim parabola As New LvQuadraticFit(Xs, Points(Function(x) 1 + 2 * x + 3 * x * x), 10)
        Dim cubic As New LvCubicFitMathNet(Xs.ToList(), Points(Function(x) 4 - x + 0.5 * x * x + 0.25 * x * x * x).ToList(), 10)
        Dim expected = {New Double() {1, 2}, New Double() {1, 2, 3}, New Double() {4, -1, 0.5, 0.25}}
        Dim fits As LvPolyFit() = {line, parabola, cubic}
        For f = 0 To 2
            fits(f).Fit()
            Assert.True(fits(f).IsFitted)
            Assert.Equal(f + 1, fits(f).Order)
            For i = 0 To f + 1
                Assert.Equal(expected(f)(i), fits(f).Coeff(CUShort(i)), 6)
            Next
            Assert.Equal(1.0, fits(f).RSquared(), 9)
        Next
        Assert.Equal(1 + 2 * 2.5 + 3 * 2.5 * 2.5, parabola.y(2.5), 6)
        Assert.Equal(LvCurveFit.Enum_FIT_TYPE.Cubic, cubic.FitMethod)
    End Sub

    <Fact>
    Public Sub RSquaredOfAnInexactLine()
        Dim fit As New LvLinearFit(New Double() {0, 1, 2}, New Double() {0, 2, 1}, 10)
        fit.Fit()
        Assert.Equal(0.25, fit.RSquared(), 9)
    End Sub

    <Fact>
    Public Sub ErrorPercentsOfAKnownResidualSet()
        ' Best line 0.3 + 0.8x leaves residuals 0.3, 0.1, -1.1, 0.7.
        Dim fit As New LvLinearFit(New Double() {0, 1, 2, 3}, New Double() {0, 1, 3, 2}, 10)
        fit.Fit()
        Assert.Equal(11.0, fit.FullScaleErrorPercent, 9)
        Assert.Equal(4.0, fit.ZeroReturnErrorPercent, 9)
    End Sub

    <Fact>
    Public Sub PiecewiseFitsNeedFourPoints()
        Dim three As New LvPwl1Way(New Double() {0, 1, 2}, New Double() {0, 1, 2}, 2)
        three.Fit()
        Assert.False(three.IsFitted)
        Dim four As New LvPwl1Way(New Double() {0, 1, 2, 4}, New Double() {0, 1, 2, 3}, 3)
        Assert.False(four.IsFitted)
        four.Fit()
        Assert.True(four.IsFitted)
        Assert.Equal(2.5, four.y(3), 9)
        ' Three up and two down points leave the down curve short.
        Dim shortDown As New LvPwl2Way(New Double() {0, 1, 2, 3, 1}, New Double() {0, 1, 2, 3, 1}, 3)
        shortDown.Fit()
        Assert.False(shortDown.IsFitted)
    End Sub

    <Fact>
    Public Sub TwoWayFitKeepsOneCurveEachDirection()
        Dim x As Double() = {0, 10, 20, 30, 40, 38, 28, 18, 8}
        Dim y As Double() = {0, 1, 2, 3, 4, 3, 2, 1, 0}
        Dim fit As New LvPwl2Way(x, y, 4)
        Assert.False(fit.IsOneWayLoad)
        fit.Fit()
        Assert.True(fit.IsFitted)
        Assert.Equal(2.5, fit.y(25, LvPwl2Way.Enum_CurveToUse.XGoingUp), 9)
        Assert.Equal(1.7, fit.y(25, LvPwl2Way.Enum_CurveToUse.XComingDown), 9)
        Assert.Throws(Of NotImplementedException)(Function() fit.y(25))
        Assert.Throws(Of Exception)(Function() New LvPwl2Way(New Double() {0, 1, 2}, New Double() {0, 1, 2}, 2))
    End Sub

    <Fact>
    Public Sub TareShiftsTheOffsetCurve()
        Dim x As New List(Of Double) From {2, 4, 6, 8}
        Dim fit As New LvPwlWithOffset(x, New List(Of Double) From {0, 1, 2, 3}, 3)
        fit.Fit()
        fit.Tare(5)
        Assert.Equal(New Double() {5, 7, 9, 11}, x.ToArray())
        Assert.Equal(1.5, fit.y(8), 9)
    End Sub
End Class
