' Stand-in for the older Math.NET polynomial type that LvCurveFitLib calls.
Namespace MathNet.Numerics
    Public Class Polynomial
        Private ReadOnly _coefficients As Double()

        ''' <summary>Coefficients lowest power first.</summary>
        Public Sub New(coefficients As Double())
            _coefficients = CType(coefficients.Clone(), Double())
        End Sub

        Public ReadOnly Property Order As Integer
            Get
                Return _coefficients.Length - 1
            End Get
        End Property

        Default Public ReadOnly Property Item(power As Integer) As Double
            Get
                Return _coefficients(power)
            End Get
        End Property
    End Class
End Namespace
