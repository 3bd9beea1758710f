' Stand-in for the older Math.NET interpolation entry points that LvCurveFitLib calls; the spline is
' the MathNet.Numerics package's.
Namespace MathNet.Numerics.Interpolation
    Public Interface IInterpolationMethod
        Function Interpolate(t As Double) As Double
    End Interface

    Public NotInheritable Class Interpolation
        Private Sub New()
        End Sub

        Public Shared Function CreateLinearSpline(points As IList(Of Double), values As IList(Of Double)) As IInterpolationMethod
            Return New LinearSplineMethod(LinearSpline.Interpolate(points, values))
        End Function

        Private Class LinearSplineMethod
            Implements IInterpolationMethod
            Private ReadOnly _spline As IInterpolation

            Public Sub New(spline As IInterpolation)
                _spline = spline
            End Sub

            Public Function Interpolate(t As Double) As Double Implements IInterpolationMethod.Interpolate
                Return _spline.Interpolate(t)
            End Function
        End Class
    End Class
End Namespace
