' Fits a second-order polynomial by building and solving its own design matrix rather than calling
' FitLeastSquares. It stores the coefficients in _k lowest power first, so LvPolyFit's y and
' RSquared can use them. On failure _isFitted is cleared.
Imports MathNet.Numerics
Imports MathNet.Numerics.LinearAlgebra
Public Class LvQuadraticFit
    Inherits LvPolyFit
    Sub New(x() As Double, y() As Double, sensorCapacity As Double)
        MyBase.New(x, y, sensorCapacity)
        _order = 2
    End Sub

    Sub New(x As List(Of Double), y As List(Of Double), sensorCapacity As Double)
        MyBase.New(x, y, sensorCapacity)
        _order = 2
    End Sub

    Overrides Sub Fit()
        Const order = 2
        Dim k(order - 1) As Double
        Dim v_count As UShort = _x.Length
        Dim values = Matrix.CreateMatrixData(v_count, order + 1)
        For i As UShort = 0 To v_count - 1
            ' Columns run highest power first, so for x = 3 the row is 9, 3, 1; each entry left of
            ' the constant is the one to its right times x.
            values(i)(order) = 1
            For j As Int16 = order - 1 To 0 Step -1
                values(i)(j) = values(i)(j + 1) * _x(i)
            Next
        Next
        Try
            Dim vvm As New Matrix(_y, _y.Length)    'put into matrix
            Dim m As New Matrix(values)
            Dim M_solve_vvm As Matrix = m.Solve(vvm)
            Dim kValues As Double() = M_solve_vvm.GetColumnVector(0)
            ' The solution comes back in column order, squared term first, so reversing it puts
            ' the constant first to match _k.
            Array.Reverse(kValues)
            Dim p As New Polynomial(kValues)
            For i As Int16 = p.Order To 0 Step -1
                _k(i) = p(i)
            Next
            _isFitted = True
        Catch e As Exception
            _isFitted = False
        End Try

    End Sub

    Public Overrides ReadOnly Property FitMethod() As Enum_FIT_TYPE
        Get
            Return Enum_FIT_TYPE.Quadratic
        End Get
    End Property

End Class
