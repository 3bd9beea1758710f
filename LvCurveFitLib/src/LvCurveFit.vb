''' <summary>
''' Base of every fit: holds the points (x counts, y loads), finds the top point of the loading and
''' gives the error figures that are common to all fits.
''' </summary>
Public MustInherit Class LvCurveFit
    Enum Enum_FIT_TYPE
        Linear = 1
        Quadratic = 2
        Cubic = 3
        Pwl = 4
        Pwl2Way = 5
        PwlOffset = 6
    End Enum

    Protected _x() As Double
    Protected _y() As Double
    Protected _isFitted As Boolean = False
    ''' <summary>Index of the point with the largest load magnitude, the first of equals.</summary>
    Protected _topIndex As Integer
    Protected _sensorCapacity As Double

    Public MustOverride Sub Fit()
    Public MustOverride Function y(x As Double) As Double
    Public MustOverride Function RSquared() As Double
    Public MustOverride ReadOnly Property FitMethod As Enum_FIT_TYPE

    Public Sub New(x() As Double, y() As Double, sensorCapacity As Double)
        _x = CType(x.Clone(), Double())
        _y = CType(y.Clone(), Double())
        _sensorCapacity = sensorCapacity
        For i As Integer = 1 To _y.Length - 1
            If Math.Abs(_y(i)) > Math.Abs(_y(_topIndex)) Then _topIndex = i
        Next
    End Sub

    Public Sub New(x As List(Of Double), y As List(Of Double), sensorCapacity As Double)
        Me.New(x.ToArray(), y.ToArray(), sensorCapacity)
    End Sub

    ReadOnly Property IsFitted As Boolean
        Get
            Return _isFitted
        End Get
    End Property

    ''' <summary>True when no point follows the top point: the load only went up.</summary>
    ReadOnly Property IsOneWayLoad As Boolean
        Get
            Return _topIndex = _x.Length - 1
        End Get
    End Property

    ''' <summary>The largest distance of a point from the curve, in percent of the sensor capacity.</summary>
    ReadOnly Property FullScaleErrorPercent As Double
        Get
            Dim maxError As Double = 0
            For i As Integer = 0 To _x.Length - 1
                maxError = Math.Max(maxError, Math.Abs(y(_x(i)) - _y(i)))
            Next
            Return 100 * maxError / _sensorCapacity
        End Get
    End Property

    ''' <summary>
    ''' How far the last point's error moved from the first's, in percent of the sensor capacity: the
    ''' zero shift after the loading came back.
    ''' </summary>
    ReadOnly Property ZeroReturnErrorPercent As Double
        Get
            Dim last As Integer = _x.Length - 1
            Return 100 * Math.Abs((y(_x(last)) - _y(last)) - (y(_x(0)) - _y(0))) / _sensorCapacity
        End Get
    End Property
End Class
