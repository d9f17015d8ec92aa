' GenericMessage that bundles a MeasurementSession and a SingleMeasurement into one Tuple Content.
' Typed Session and Measurement properties read the tuple items back.
Imports Obdedex.MeasurementFramework.Session
Imports Obdedex.MeasurementFramework.Measurement
Imports GalaSoft.MvvmLight.Messaging


Namespace Messages.Session

    Public Class MeasurementAddedToSessionMessage
        Inherits GenericMessage(Of Tuple(Of MeasurementSession, SingleMeasurement))
        Public Sub New(session As MeasurementSession, currentMeasurement As SingleMeasurement)
            MyBase.New(New Tuple(Of MeasurementSession, SingleMeasurement)(session, currentMeasurement))
        End Sub

        ''' <summary>
        ''' Item1 holds the session, matching the first constructor argument.
        ''' </summary>
        Public ReadOnly Property Session As MeasurementSession
            Get
                Return Content.Item1
            End Get
        End Property

        ''' <summary>
        ''' Item2 holds the measurement; reordering the tuple in the constructor would mislabel both
        ''' properties.
        ''' </summary>
        Public ReadOnly Property Measurement As SingleMeasurement
            Get
                Return Content.Item2
            End Get
        End Property
    End Class
End Namespace
