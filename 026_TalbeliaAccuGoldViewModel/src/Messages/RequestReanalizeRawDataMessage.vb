' MessageBase carrying a list of (ItemType, ValueBase) pairs, held in a ReadOnly field and exposed
' through a getter.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values

Namespace Messages


    Public Class RequestReanalizeRawDataMessage
        Inherits MessageBase

        Private ReadOnly _settings As List(Of (ItemType, ValueBase))

        Public ReadOnly Property Settings As List(Of (ItemType, ValueBase))
            Get
                Return _settings
            End Get
        End Property
        ''' <summary>
        ''' Keeps the caller's list reference, so later changes to that list show through Settings.
        ''' </summary>
        Public Sub New(settings As List(Of (ItemType, ValueBase)))
            _settings = settings
        End Sub
    End Class
End Namespace
