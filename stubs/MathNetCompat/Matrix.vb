' Stand-in for the older Math.NET matrix type that LvCurveFitLib calls; the solve is done by the
' MathNet.Numerics package.
Imports Dense = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix

Namespace MathNet.Numerics.LinearAlgebra
    Public Class Matrix
        Private ReadOnly _m As MathNet.Numerics.LinearAlgebra.Matrix(Of Double)

        Public Shared Function CreateMatrixData(rows As Integer, columns As Integer) As Double()()
            Dim data(rows - 1)() As Double
            For i As Integer = 0 To rows - 1
                data(i) = New Double(columns - 1) {}
            Next
            Return data
        End Function

        Public Sub New(data As Double()())
            _m = Dense.OfRowArrays(data)
        End Sub

        ''' <summary>Column-packed values: rows values make one column.</summary>
        Public Sub New(columnPacked As Double(), rows As Integer)
            _m = Dense.OfColumnMajor(rows, columnPacked.Length \ rows, columnPacked)
        End Sub

        Private Sub New(m As MathNet.Numerics.LinearAlgebra.Matrix(Of Double))
            _m = m
        End Sub

        ''' <summary>Solves Me * X = b; a system with more rows than columns in the least-squares sense.</summary>
        Public Function Solve(b As Matrix) As Matrix
            Return New Matrix(_m.QR().Solve(b._m))
        End Function

        Public Function GetColumnVector(column As Integer) As Double()
            Return _m.Column(column).ToArray()
        End Function
    End Class
End Namespace
