''' <summary>
''' A running weighted average that allows for substitution of a running average
''' having a less-affected average response to a single output spike
''' </summary>
Public Class clsWeightedMovingAverage
    Implements IMovingAverage

    Private _runningSum As Double
    Private ReadOnly _windowSize As UShort
    Private _numbers As New Queue(Of Double)

    ''' <summary>
    ''' The moving average used to flatten out 'signal' noise
    ''' </summary>
    ''' <param name="windowSize">Rolling window interval for averaging numbers</param>
    ''' <param name="threshold">In signal units (pC, lbs, %RO, et al), the threshold for an unexpected signal</param>
    Sub New(ByVal windowSize As UShort, ByVal threshold As Double)
        ' A window of 0 becomes 1; the threshold's sign is ignored and it is capped at 999999.
        _windowSize = Math.Max(1, windowSize)                 ' Must have a minimum window interval of 1
        _threshold = Math.Min(999999, Math.Abs(threshold))    ' Can have any threshold between zero and 999999
    End Sub

    ''' <summary>
    ''' Average keeps its last value until the next NewValue starts refilling the window.
    ''' </summary>
    Public Sub Reset() Implements IMovingAverage.Reset
        _runningSum = 0
        _numbers.Clear()
        _eventCount = 0
    End Sub

    Private _average As Double
    Private _threshold As Double
    Private _eventCount As Short = 0

    Public Sub NewValue(ByVal x As Double) Implements IMovingAverage.NewValue
        ' With a window of 1 every value passes straight through and no spike test runs.
        If _windowSize = 1 Then
            _average = x
        Else
            ' No spike test while filling: a window of 4 fed 10 then 20 averages 15.
            If _numbers.Count < _windowSize Then    ' Pre-fill the running ring buffer before computing the average (if the window size > 1)
                _numbers.Enqueue(x)
                _runningSum += x
                _average = _runningSum / _numbers.Count ' During initialization, the number of samples varies
            Else
                ' Deviations at or above the threshold count as events in their direction;
                ' same-direction events accumulate and an opposite one starts a new count.
                If Math.Abs(x - _average) >= _threshold Then
                    If Math.Sign(x - _average) <> Math.Sign(_eventCount) Then _eventCount = 0
                    _eventCount += Math.Sign(x - _average)
                Else
                    _eventCount = 0
                End If

                ' While the count is nonzero but below 3 the sample is dropped and the average
                ' holds, so a one- or two-sample spike leaves it unchanged. Three in a row is
                ' taken as a real step: a window of 5 refilled with 12 gives a sum of 60 and an
                ' average of 12.
                If Math.Abs(_eventCount) = 3 Then   ' When we get three contiguous 'events', reset the window by filling all slots with the mostly recent value
                    _eventCount = 0
                    _numbers.Clear()

                    For ix As UShort = 0 To _windowSize - 1
                        _numbers.Enqueue(x)
                    Next
                    _runningSum = x * _windowSize
                    _average = x

                ElseIf _eventCount = 0 Then
                    _runningSum += x - _numbers.Dequeue 'Subtract the last point and add a new one
                    _numbers.Enqueue(x)                 'Enqueue the last point, dequeue a value

                    _average = _runningSum / _numbers.Count ' Average excludes the dequeue value
                End If

            End If

        End If
    End Sub

    Public ReadOnly Property Average() As Double Implements IMovingAverage.Average
        Get
            Average = _average
        End Get
    End Property
End Class
