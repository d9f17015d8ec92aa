' Payload-free MessageBase subclass; it declares no fields or properties.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Profiles

Namespace Messages

    Public Class RequestUpdateMeasurementProfileLibraryMessage
        Inherits MessageBase

    End Class
End Namespace
