''' <summary>
''' Cubic least-squares fit. Each constructor hands the points to LvPolyFit and then sets the order
''' to 3, and Fit solves for four coefficients, lowest power first, through FitLeastSquares.
''' </summary>
Public Class LvCubicFitMathNet
    Inherits LvPolyFit
    Sub New(x() As Double, y() As Double, sensorCapacity As Double)
        MyBase.New(x, y, sensorCapacity)
        _order = 3
    End Sub

    Sub New(x As List(Of Double), y As List(Of Double), sensorCapacity As Double)
        MyBase.New(x, y, sensorCapacity)
        _order = 3
    End Sub

    Overrides Sub Fit()
        FitLeastSquares()
    End Sub

    Public Overrides ReadOnly Property FitMethod() As Enum_FIT_TYPE
        Get
            Return Enum_FIT_TYPE.Cubic
        End Get
    End Property
End Class
