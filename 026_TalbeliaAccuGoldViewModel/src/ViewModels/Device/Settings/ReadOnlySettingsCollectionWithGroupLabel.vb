' Settings collection that also carries a group label, read from its LabelResource on each access
' of Label instead of being stored as text at construction.
Imports Obdedex.MeasurementFramework
Imports GalaSoft.MvvmLight
Imports Obdedex.MeasurementFramework.Settings

Namespace ViewModels.Device.Settings
Public Class ReadOnlySettingsCollectionWithGroupLabel
    Inherits ReadOnlySettingsCollection

    Private ReadOnly _labelResource As LabelResource

    Public ReadOnly Property Label As String
        Get
            Return _labelResource.Label
        End Get
    End Property

    Public Sub New(list As IList(Of SettingsEntryBase), labelResource As LabelResource)
        MyBase.New(list)
        _labelResource = labelResource
    End Sub

End Class
End Namespace
