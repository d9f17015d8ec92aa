' View model for the usage-statistics opt-in. It offers three telemetry levels, no data, crashes
' only and full, with localized labels, and keeps the selected level in step with the telemetry
' service. Setting the selection pushes the new level to the service at once and raises
' PropertyChanged. The constructor reads the starting selection from the service without writing
' it back.
Imports System.Collections.ObjectModel
Imports GalaSoft.MvvmLight
Imports Obdedex.BuildingBlocks.Telemetry

''' <summary>
''' Narrow interface that exposes only the opt-in selection.
''' </summary>
Public Interface IEnableUsageStatisticsOptInInViewModel
    Property UsageStatisticsOptIn As TelemetryLevelSetting
End Interface

Public Class UsageStatisticsViewModel
    Inherits ViewModelBase
    Implements IEnableUsageStatisticsOptInInViewModel

    Private ReadOnly _telemetry As ITelemetry
    Private ReadOnly _levels As ObservableCollection(Of TelemetryLevelSetting)
    Private _selectedLevel As TelemetryLevelSetting

    Public ReadOnly Property Levels As ObservableCollection(Of TelemetryLevelSetting)
        Get
            Return _levels
        End Get
    End Property

    Public Property UsageStatisticsOptIn As TelemetryLevelSetting Implements IEnableUsageStatisticsOptInInViewModel.UsageStatisticsOptIn
        Get
            Return _selectedLevel
        End Get
        Set(value As TelemetryLevelSetting)
            _selectedLevel = value
            ' The value must not be Nothing, because its TelemetryLevel is read with no check.
            _telemetry.SetAnalyticsLevel(value.TelemetryLevel)
            RaisePropertyChanged(NameOf(UsageStatisticsOptIn))
        End Set
    End Property

    Public Sub New()
        ' The parameterless constructor uses the shared Telemetry.Current instance.
        Me.New(Telemetry.Current)
    End Sub
    Public Sub New(ByVal telemetry As ITelemetry)
        _telemetry = telemetry

        _levels = New ObservableCollection(Of TelemetryLevelSetting) From {
            New TelemetryLevelSetting(My.Resources.ViewModelResources.ResourceManager, NameOf(My.Resources.ViewModelResources.UsageStatistics_TelemetryLevel_NoData)) With {
                .TelemetryLevel = TelemetryLevel.NoData
            },
            New TelemetryLevelSetting(My.Resources.ViewModelResources.ResourceManager, NameOf(My.Resources.ViewModelResources.UsageStatistics_TelemetryLevel_CrashesOnly)) With {
                .TelemetryLevel = TelemetryLevel.CrashesOnly
            },
            New TelemetryLevelSetting(My.Resources.ViewModelResources.ResourceManager, NameOf(My.Resources.ViewModelResources.UsageStatistics_TelemetryLevel_Full)) With {
                .TelemetryLevel = TelemetryLevel.FullDataAndCrashes
            }
        }

        ' Picks the entry whose level matches the service's current level; for example,
        ' CrashesOnly selects the second entry. A level with no match falls back to the first
        ' entry, NoData.
        Dim selectedLevel As TelemetryLevelSetting = _levels.FirstOrDefault(Function(s) s.TelemetryLevel = _telemetry.GetAnalyticsLevel)
        If selectedLevel Is Nothing Then
            selectedLevel = _levels.First
        End If
        ' Assigned to the field rather than the property, so construction neither calls
        ' SetAnalyticsLevel nor raises PropertyChanged.
        _selectedLevel = selectedLevel
    End Sub
End Class
