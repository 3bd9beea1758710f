''' <summary>
''' Tracks the highest and lowest integers seen since the last Reset and reports their spread as
''' noise.
''' </summary>
Public Class clsNoiseLevel
    '-- member variables
    Private _peak As Integer
    Private _low As Integer

    Public Sub New()
        Reset()
    End Sub

    Public Sub NewValue(ByVal value As Integer)
        _peak = Math.Max(_peak, value)
        _low = Math.Min(_low, value)
    End Sub

    Public Sub Reset()
        ' These sentinels let the first value set both peak and low; before any value, Noise
        ' returns 19999998.
        _peak = -9999999
        _low = 9999999
    End Sub

    Public Function Peak() As Integer
        Return _peak
    End Function

    Public Function Low() As Integer
        Return _low
    End Function

    Public Function Noise() As Integer
        Return Math.Abs(_peak - _low)
    End Function

End Class
