Public Class LvPwlWithOffset
    Inherits LvPwl1Way
    Dim _xIntercept As Double
    Sub New(x() As Double, y() As Double, sensorCapacity As Double)
        MyBase.New(x, y, sensorCapacity)
    End Sub

    Sub New(x As List(Of Double), y As List(Of Double), sensorCapacity As Double)
        MyBase.New(x, y, sensorCapacity)
    End Sub

    Overrides Sub Fit()
        MyBase.Fit()
    End Sub

    ''' <summary>
    ''' Shifts every x by the same amount so the first x becomes xAtTare, then refits. For example,
    ''' a first x of 2 and a tare of 5 shift all x by +3.
    ''' </summary>
    Sub Tare(xAtTare As Double)
        Dim xShift As Double = xAtTare - _xv(0)
        For i As UShort = 0 To _xv.Count - 1
            _xv(i) += xShift
        Next
        MyBase.Fit()
    End Sub

    Public Overrides ReadOnly Property FitMethod() As Enum_FIT_TYPE
        Get
            Return Enum_FIT_TYPE.PwlOffset
        End Get
    End Property


End Class
