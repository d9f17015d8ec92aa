Namespace Measurement
    ''' <summary>
    ''' SingleMeasurement.SetState raises this with the states before and after each call; both are
    ''' equal when the state was set unchanged.
    ''' </summary>
    Public Class MeasurementStateChangedEventArgs
        Inherits EventArgs

        Public Sub New(oldState As MeasurementState, newState As MeasurementState)
            Me.OldState = oldState
            Me.NewState = newState
        End Sub

        Public ReadOnly Property OldState As MeasurementState
        Public ReadOnly Property NewState As MeasurementState
    End Class
End Namespace
