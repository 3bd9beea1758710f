''' <summary>
''' Keeps the mean of the latest values, up to the window size, using a queue plus a running sum so
''' each new value costs constant time.
''' </summary>
Public Class clsMovingAverage
    Implements IMovingAverage

    '-- member variables
    Private runningSum_ As Double
    Private ReadOnly windowSize_ As UInt16
    Private numbers_ As New Queue(Of Double)
    Private average_ As Double

    Sub New(ByVal windowSize As UInt16)
        '-- make sure we have a positive non-zero window size
        windowSize_ = CUShort(Math.Max(1, windowSize))
    End Sub

    Public Sub Reset() Implements IMovingAverage.Reset
        ' average_ is not cleared, so Average keeps the last result until the next NewValue.
        runningSum_ = 0
        numbers_.Clear()
    End Sub

    Public Sub NewValue(ByVal x As Double) Implements IMovingAverage.NewValue
        If numbers_.Count < windowSize_ Then
            runningSum_ += x
        Else
            ' When full, the oldest value leaves as the new one enters: window 3 holding 1,2,3
            ' (sum 6) plus 4 gives sum 9, average 3.
            runningSum_ += x - numbers_.Dequeue
        End If
        numbers_.Enqueue(x)

        '-- update the average
        average_ = runningSum_ / numbers_.Count
    End Sub

    ReadOnly Property Average() As Double Implements IMovingAverage.Average
        Get
            Return average_
        End Get
    End Property


End Class
