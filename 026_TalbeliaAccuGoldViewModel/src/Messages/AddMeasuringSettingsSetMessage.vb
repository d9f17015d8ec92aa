' Carries a list of (ItemType, ValueBase) pairs and a title through MvvmLight messaging. The
' constructor keeps the caller's list reference as given, without copying it or checking it for
' Nothing.
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages

    Public Class AddMeasuringSettingsSetMessage
        Inherits MessageBase

        Public ReadOnly Property Settings As List(Of (ItemType, ValueBase))
        Public ReadOnly Property Title As String

        Public Sub New(settings As List(Of (ItemType, ValueBase)), title As String)
            Me._Settings = settings
            Me._Title = title
        End Sub
    End Class
End Namespace
