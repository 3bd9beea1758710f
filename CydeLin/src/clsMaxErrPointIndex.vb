''' <summary>
''' Keeps the index of the point with the largest absolute error; ties keep the earlier point, and
''' all-zero errors leave index 0.
''' </summary>
Public Class clsMaxErrPointIndex
    Private _maxErr As Double = 0

    Private _maxErrRow As UShort = 0

    Public Sub AddPoint(ByVal pointIndex As UShort, ByVal errValue As Double)
        If Math.Abs(errValue) > Math.Abs(_maxErr) Then
            _maxErr = errValue
            _maxErrRow = pointIndex
        End If
    End Sub

    Public ReadOnly Property MaxErrRowIndex As UShort
        Get
            Return _maxErrRow
        End Get
    End Property
End Class
