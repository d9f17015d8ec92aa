' Pairs a TelemetryLevel with a display label looked up by resource key. Label and ToString both
' read the resource manager with the current UI culture on every call. A
' DisplayLanguageChangedMessage triggers PropertyChanged for Label, so bound views fetch the text
' again in the new language.
Imports GalaSoft.MvvmLight
Imports Obdedex.BuildingBlocks.Telemetry
Imports Talbelia.AccuGold.ViewModel.Messages
Imports System.Resources

Public Class TelemetryLevelSetting
    Inherits ViewModelBase

    Private ReadOnly _resourceManager As ResourceManager
    Private ReadOnly _resourceKey As String

    Public Property TelemetryLevel As TelemetryLevel = TelemetryLevel.None

    Public Sub New(resourceManager As ResourceManager, resourcekey As String)
        _resourceManager = resourceManager
        _resourceKey = resourcekey
        ' With the parameterless base constructor, MessengerInstance is MVVM Light's default
        ' messenger.
        MessengerInstance.Register(Of DisplayLanguageChangedMessage)(Me, AddressOf OnDisplayLanguageChangedMessage)
        RaisePropertyChanged("Label")
    End Sub

    Public ReadOnly Property Label As String
        Get
            Return _resourceManager.GetString(_resourceKey, System.Globalization.CultureInfo.CurrentUICulture)
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return _resourceManager.GetString(_resourceKey, System.Globalization.CultureInfo.CurrentUICulture)
    End Function

    Private Sub OnDisplayLanguageChangedMessage(obj As DisplayLanguageChangedMessage)
        RaisePropertyChanged("Label")
    End Sub

End Class
