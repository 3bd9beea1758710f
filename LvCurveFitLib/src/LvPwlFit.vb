''' <summary>
''' Base for piecewise-linear fits made of line segments. Fit and y are left to subclasses, and
''' _segment and _nSegment are protected for them to use. The properties here read a segment's m and
''' c or an interior x breakpoint.
''' </summary>
Public MustInherit Class LvPwlFit
    Inherits LvCurveFit
    Protected Class Segment
        Public x0 As Double
        Public y0 As Double
        Public x1 As Double
        Public y1 As Double
        Public m As Double
        Public c As Double
    End Class

    Protected _nSegment As Int16
    ''' <summary>
    ''' Holds 101 slots, indices 0 to 100; PwlA and PwlB fail on a slot where no Segment was stored.
    ''' </summary>
    Protected _segment(100) As Segment

    ReadOnly Property nSegment As Int16
        Get
            Return _nSegment
        End Get
    End Property

    Public Overrides MustOverride Sub Fit()    'Virtual
    Public Overrides MustOverride Function y(x As Double) As Double

    Default ReadOnly Property PwlA(i As Int16) As Double
        Get
            Return _segment(i).m
        End Get
    End Property

    ReadOnly Property PwlB(i As Int16) As Double
        Get
            Return _segment(i).c
        End Get
    End Property

    ReadOnly Property PwlIx(ixpNo As Int16) As Double
        Get
            ' Only interior points count. With 5 points, ixpNo 1 to 3 return x(1) to x(3), while
            ' 0, 4 and any other number return 0.
            If ixpNo > 0 And ixpNo <= _x.Length - 2 Then
                Return _x(ixpNo)  'ixpNo goes from 1 upwards
            Else
                Return 0
            End If
        End Get
    End Property

    Sub New(x() As Double, y() As Double, sensorCapacity As Double)
        MyBase.New(x, y, sensorCapacity)
    End Sub

    Sub New(x As List(Of Double), y As List(Of Double), sensorCapacity As Double)
        MyBase.New(x, y, sensorCapacity)
    End Sub

End Class
