''' <summary>
''' Defines a moving-average contract fed one value at a time and cleared by Reset, plus a value
''' paired with a description.
''' </summary>
Public Interface IMovingAverage
    Sub Reset()
    Sub NewValue(ByVal x As Double)
    ReadOnly Property Average() As Double
End Interface

Public Class ValueDescriptionPair
    Public Value As Object, Description As String
    Public Sub New(ByVal newValue As Object, ByVal NewDescription As String)
        Value = newValue : Description = NewDescription
    End Sub
    ''' <summary>
    ''' Formatting the pair as text shows its description rather than its value.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Description
    End Function
End Class
