' MessageBase carrying either a SingleMeasurement or a YukonState, never both. Each constructor
' fills one ReadOnly field and leaves the other at its type's default value.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Measurement
Imports Talbelia.Astatine.Yukon

Namespace Messages


    Public Class ReanalizingRawDataFinishedMessage
        Inherits MessageBase

        Private ReadOnly _measurement As SingleMeasurement
        Private ReadOnly _yukonState As YukonState

        Public ReadOnly Property Measurement As SingleMeasurement
            Get
                Return _measurement
            End Get
        End Property
        Public ReadOnly Property YukonState As YukonState
            Get
                Return _yukonState
            End Get
        End Property

        ''' <summary>
        ''' Sets only the measurement, so YukonState returns its default value; a receiver has to
        ''' tell which of the two was supplied.
        ''' </summary>
        Public Sub New(measurement As SingleMeasurement)
            _measurement = measurement
        End Sub

        ''' <summary>
        ''' Sets only the state, so Measurement stays Nothing for messages built this way.
        ''' </summary>
        Public Sub New(yukonState As YukonState)
            _yukonState = yukonState
        End Sub
    End Class
End Namespace
