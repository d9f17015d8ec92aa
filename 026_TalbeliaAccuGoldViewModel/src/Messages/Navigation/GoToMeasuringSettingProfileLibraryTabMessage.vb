' Empty MessageBase subclass whose base is named by its full namespace; it carries no payload.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Profiles


Namespace Messages.Navigation

    Public Class GoToMeasuringSettingProfileLibraryTabMessage
        Inherits GalaSoft.MvvmLight.Messaging.MessageBase
    End Class
End Namespace
