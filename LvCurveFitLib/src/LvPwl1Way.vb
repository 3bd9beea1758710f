' Fits a piecewise-linear curve through the points with a MathNet linear spline, so y interpolates
' straight lines between neighbouring x values. Fit reads the points from _xv and _yv, and it must
' succeed before y is called.
Imports MathNet.Numerics.Interpolation
Public Class LvPwl1Way
    Inherits LvCurveFit
    Protected _xv As List(Of Double)
    Dim _yv As List(Of Double)
    Dim _im As IInterpolationMethod
    Sub New(x() As Double, y() As Double, sensorCapacity As Double)
        MyBase.New(x, y, sensorCapacity)
        _xv = New List(Of Double)
        _yv = New List(Of Double)
        For i As UShort = 0 To x.Length - 1
            _xv.Add(x(i))
            _yv.Add(y(i))
        Next
    End Sub
    Sub New(x As List(Of Double), y As List(Of Double), sensorCapacity As Double)
        MyBase.New(x, y, sensorCapacity)
        ' Keeps the caller's lists rather than copies, so later changes to them, including shifts
        ' made through _xv by a subclass, are seen on both sides.
        _xv = x
        _yv = y
    End Sub

    Overrides Sub Fit()
        ' Fewer than four points leaves the curve unfitted.
        If _xv.Count < 4 Then
            _isFitted = False
            Exit Sub
        End If
        Try
            _im = Interpolation.CreateLinearSpline(_xv, _yv)
            _isFitted = True
        Catch e As Exception
            MsgBox(e.Message)
            _isFitted = False
            Exit Sub
        End Try
    End Sub
    Public Overrides ReadOnly Property FitMethod As Enum_FIT_TYPE
        Get
            Return Enum_FIT_TYPE.Pwl
        End Get
    End Property

    Public Overrides Function RSquared() As Double
        Return 1


    End Function

    Overrides Function y(x As Double) As Double
        Return _im.Interpolate(x)
    End Function


End Class
