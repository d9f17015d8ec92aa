Namespace Algorithms

    ''' <summary>
    ''' One pulse found on a trigger wave: the first and last of its samples above the threshold,
    ''' their times and the highest sample.
    ''' </summary>
    Public Class Pulse

        Public Sub New(startIndex As Integer, endIndex As Integer, startTime As Double, endTime As Double, peak As Double)
            Me.StartIndex = startIndex
            Me.EndIndex = endIndex
            Me.StartTime = startTime
            Me.EndTime = endTime
            Me.Peak = peak
        End Sub

        Public ReadOnly Property StartIndex As Integer
        Public ReadOnly Property EndIndex As Integer
        Public ReadOnly Property StartTime As Double
        Public ReadOnly Property EndTime As Double
        Public ReadOnly Property Peak As Double

    End Class

End Namespace
