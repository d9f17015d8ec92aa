Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values

Namespace Measurement
    ''' <summary>
    ''' One measurement: its items, its state and health, and its place in the session.
    ''' State and health are changed through a MeasurementManipulator.
    ''' </summary>
    Public Class SingleMeasurement
        Implements IDisposable

        Private _measurementState As MeasurementState = MeasurementState.Created
        Private _isDisposed As Boolean

        Public Event MeasurementStateChanged As EventHandler(Of MeasurementStateChangedEventArgs)

        ''' <summary>
        ''' A new measurement holding only its own new measurement id.
        ''' </summary>
        Public Sub New()
            Me.New(True)
        End Sub

        Private Sub New(withId As Boolean)
            MeasurementItemCollection = New MeasurementItemCollection()
            If withId Then
                MeasurementItemCollection.Add(New MeasurementItem(New ValueOfMeasurementId(New MeasurementId()),
                                                                  New MeasurementItemIdentifierTriple(StandardItemTypes.MeasurementId, StandardSensorTypes.EmptySensor, StandardDeviceTypes.Empty)))
            End If
        End Sub

        ''' <summary>
        ''' A measurement without any item, not even a measurement id.
        ''' </summary>
        Public Shared Function GetCompletelyEmpty() As SingleMeasurement
            Return New SingleMeasurement(False)
        End Function

        Public ReadOnly Property MeasurementItemCollection As MeasurementItemCollection

        ''' <summary>
        ''' Position of the measurement in its session, -1 while it belongs to none. The
        ''' session's measurement list keeps it up to date.
        ''' </summary>
        Public Property Index As Integer = -1

        Public ReadOnly Property MeasurementState As MeasurementState
            Get
                Return _measurementState
            End Get
        End Property

        Public ReadOnly Property MeasurementHealth As MeasurementHealth

        Friend Sub SetState(newState As MeasurementState)
            Dim oldState = _measurementState
            _measurementState = newState
            RaiseEvent MeasurementStateChanged(Me, New MeasurementStateChangedEventArgs(oldState, newState))
        End Sub

        Friend Sub SetHealth(health As MeasurementHealth)
            _MeasurementHealth = health
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If _isDisposed Then Return
            _isDisposed = True
            MeasurementStateChangedEvent = Nothing
            MeasurementItemCollection.Dispose()
        End Sub
    End Class
End Namespace
