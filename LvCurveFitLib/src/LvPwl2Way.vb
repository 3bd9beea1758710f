' Fits separate piecewise-linear curves to the rising and falling halves of data that goes up to a
' peak and back. The constructor rejects one-way data and splits the points at _topIndex. Fit then
' builds one MathNet linear spline per half, and callers pick a half through the two-argument y.
Imports MathNet.Numerics.Interpolation
Public Class LvPwl2Way
    Inherits LvCurveFit
    Enum Enum_CurveToUse
        XGoingUp = 1
        XComingDown = 2
    End Enum
    Dim _xUpOnly As New List(Of Double)
    Dim _xDownOnly As New List(Of Double)
    Dim _yUpOnly As New List(Of Double)
    Dim _yDownOnly As New List(Of Double)
    Dim _imUpOnly As IInterpolationMethod
    Dim _imDownOnly As IInterpolationMethod
    Sub New(x() As Double, y() As Double, sensorCapacity As Double)
        MyBase.New(x, y, sensorCapacity)
        ' Throws for data the base class reports as one-way, before any partitioning.
        If IsOneWayLoad = True Then Throw New Exception("Loading is not 2 way")
        PartitionUpAndDown()
    End Sub
    Sub New(x As List(Of Double), y As List(Of Double), sensorCapacity As Double)
        MyBase.New(x, y, sensorCapacity)
        If IsOneWayLoad = True Then Throw New Exception("Loading is not 2 way")
        PartitionUpAndDown()
    End Sub

    Private Sub PartitionUpAndDown()
        ' The point at _topIndex goes into both halves, so the curves meet there. For 7 points
        ' with _topIndex 3, the up half gets indices 0 to 3 and the down half gets 3 to 6.
        For i As UShort = 0 To _topIndex
            _xUpOnly.Add(_x(i))
            _yUpOnly.Add(_y(i))
        Next
        For i As UShort = _topIndex To _x.Length - 1
            _xDownOnly.Add(_x(i))
            _yDownOnly.Add(_y(i))
        Next
    End Sub

    Overrides Sub Fit()
        ' Each half needs at least four points, so 7 points split as above is the smallest set
        ' that fits.
        If _xUpOnly.Count < 4 Or _xDownOnly.Count < 4 Then
            _isFitted = False
            Exit Sub
        End If
        Try
            _imUpOnly = Interpolation.CreateLinearSpline(_xUpOnly, _yUpOnly)
            _imDownOnly = Interpolation.CreateLinearSpline(_xDownOnly, _yDownOnly)
            _isFitted = True
        Catch e As Exception
            MsgBox(e.Message)
            _isFitted = False
            Exit Sub
        End Try
    End Sub

    Public Overrides ReadOnly Property FitMethod As Enum_FIT_TYPE
        Get
            Return Enum_FIT_TYPE.Pwl2Way
        End Get
    End Property

    Public Overrides Function RSquared() As Double
        Return 1
    End Function

    Overrides Function y(x As Double) As Double
        ' Always throws, because one x can lie on both halves; the overload taking Enum_CurveToUse
        ' must be used instead.
        Throw New NotImplementedException("Must call special function for Pwl2Way Fit Specifying which curve to use")
    End Function

    Overloads Function y(x As Double, direction As Enum_CurveToUse) As Double
        Try
            ' Any value other than XGoingUp, including 0, uses the falling curve. If interpolation
            ' throws, as before a successful Fit, the message is shown and the error passed on.
            Select Case direction
                Case Enum_CurveToUse.XGoingUp
                    Return _imUpOnly.Interpolate(x)
                Case Else
                    Return _imDownOnly.Interpolate(x)
            End Select
        Catch e As Exception
            MsgBox(e.Message)
            Throw
        End Try
    End Function


End Class
