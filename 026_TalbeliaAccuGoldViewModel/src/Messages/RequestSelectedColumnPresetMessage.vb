' Asks for the selected column preset; a recipient invokes the Content callback with the matching
' ViewingProfile.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Profiles

Namespace Messages
Public Class RequestSelectedColumnPresetMessage : Inherits GenericMessage(Of Action(Of ViewingProfile))

    Public Sub New(ByVal callback As Action(Of ViewingProfile))
        MyBase.New(callback)
    End Sub
End Class
End Namespace
