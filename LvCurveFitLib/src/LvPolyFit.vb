''' <summary>
''' Base for polynomial fits of order 1 to 3. A subclass sets _order and implements Fit, and
''' FitLeastSquares is available to fill _k with coefficients, lowest power first. y evaluates that
''' polynomial by Horner's rule, RSquared compares it with the stored points, and Coeff reads single
''' coefficients. Until a Fit succeeds, _k holds zeros, so y returns 0.
''' </summary>
Public MustInherit Class LvPolyFit
    Inherits LvCurveFit
#Region "DECLARATIONS"
    ''' <summary>
    ''' Four slots, indices 0 to 3, so _order can be at most 3 and Coeff throws for an index above
    ''' 3.
    ''' </summary>
    Protected _k() As Double = New Double(3) {}
    Protected _order As UShort = 0
#End Region

    Public Overrides MustOverride Sub Fit()
    Public Overrides MustOverride ReadOnly Property FitMethod As Enum_FIT_TYPE

#Region "CONSTRUCTION"
    Public Sub New(x() As Double, y() As Double, sensorCapacity As Double)
        MyBase.New(x, y, sensorCapacity)
        For i As Int16 = _order To 0 Step -1
            _k(i) = 0
        Next
    End Sub

    Public Sub New(x As List(Of Double), y As List(Of Double), sensorCapacity As Double)
        MyBase.New(x, y, sensorCapacity)
        For i As Int16 = _order To 0 Step -1
            _k(i) = 0
        Next
    End Sub
#End Region

#Region "FUNCTIONS"
    ''' <summary>
    ''' Least-squares polynomial of order _order through the points, lowest power first in _k.
    ''' </summary>
    Protected Sub FitLeastSquares()
        ' The design matrix has one row per point and columns x^0 to x^_order. For x = 2 and order
        ' 2 the row is 1, 2, 4, where each entry is the previous one times x.
        Dim values = MathNet.Numerics.LinearAlgebra.Matrix.CreateMatrixData(_x.Length, _order + 1)
        For i As Integer = 0 To _x.Length - 1
            values(i)(0) = 1
            For j As Integer = 1 To _order
                values(i)(j) = values(i)(j - 1) * _x(i)
            Next
        Next
        Try
            Dim solution = New MathNet.Numerics.LinearAlgebra.Matrix(values).Solve(New MathNet.Numerics.LinearAlgebra.Matrix(_y, _y.Length))
            Dim kValues As Double() = solution.GetColumnVector(0)
            For i As Integer = 0 To _order
                _k(i) = kValues(i)
            Next
            _isFitted = True
        Catch e As Exception
            _isFitted = False
        End Try
    End Sub

    Public Function Coeff(index As UShort) As Double
        Return _k(index)
    End Function


    Overrides Function y(x As Double) As Double
        Dim yf As Double
        ' Orders outside 1 to 3, including 0, match no case and return 0.
        Select Case _order
            Case 1
                yf = _k(0) + (_k(1) * x)
            Case 2
                yf = _k(0) + x * (_k(1) + x * _k(2))
            Case 3
                yf = _k(0) + x * (_k(1) + x * (_k(2) + x * _k(3)))
        End Select
        Return yf
    End Function

    Overrides Function RSquared() As Double

        Dim yMean As Double
        Dim xMean As Double
        Dim sumXs = 0.0
        Dim sumYs = 0.0
        Dim sumSquareOfDiffFromMean = 0.0
        Dim sumSquareOfDiffFromBestFit = 0.0

        For i As UShort = LBound(_x) To UBound(_x)
            sumXs += _x(i)
            sumYs += _y(i)
        Next
        yMean = sumYs / _x.Length
        xMean = sumXs / _x.Length
        For i As UShort = LBound(_x) To UBound(_x)
            sumSquareOfDiffFromMean += Math.Pow((_y(i) - yMean), 2)
            sumSquareOfDiffFromBestFit += Math.Pow((y(_x(i)) - yMean), 2)
        Next
        ' This is the spread of the fitted values about the data mean over the spread of the data
        ' itself, so a fit that reproduces every y gives 1. If all y are equal, the denominator is
        ' 0 and the result is NaN or infinity.
        Return sumSquareOfDiffFromBestFit / sumSquareOfDiffFromMean
    End Function

#End Region

    ReadOnly Property Order As Integer
        Get
            Return _order
        End Get
    End Property


End Class
