' Builds the settings for raw replay with reanalysis. It reuses everything from the replay-enabled
' decorator and replaces only the settings dictionary it produces, adding a reanalyze flag next to
' the replay file and the replay-enabled flag.
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.Astatine.Yukon
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Yukon.YukonClient.Contracts

Namespace YukonAdapters


'Ek yeni özellik
Public Class RawReanalyzeModeEnabledYukonClientDecorator
    Inherits RawReplayModeEnabledYukonClientDecorator


    Sub New(sessionController As IControlAYukonSessionWithActionAfterStart, measurementRecorder As IRecordMeasurements, settingsSetter As ICanSetYukonSettings, messenger As GalaSoft.MvvmLight.Messaging.IMessenger)
        ' All four dependencies, including the messenger, go to the base class unchanged. This
        ' class keeps no state of its own.
        MyBase.New(sessionController, measurementRecorder, settingsSetter, messenger)
    End Sub

    Private Protected Overrides Function BuildRawReplayEnabledSettings(rawDataFile As String) As YukonDataDictionary
        Dim settingsConverter = New YukonSettingsConverter()
        Dim settingRawReplayFile As YukonDataDictionary
        Dim settingIsRawReplayEnabled As YukonDataDictionary
        Dim settingIsReanalyzeEnabled As YukonDataDictionary

        settingRawReplayFile = settingsConverter.Convert(ItemTypes.RawReplayFile, New ValueOfString(rawDataFile))
        settingIsRawReplayEnabled = settingsConverter.Convert(ItemTypes.RawReplayIsEnabled, New ValueOfBoolean(True))
        settingIsReanalyzeEnabled = settingsConverter.Convert(ItemTypes.RawReanalyzeIsEnabled, New ValueOfBoolean(True))

        ' The three single-item dictionaries are merged in two nested steps: the enabled flag with
        ' the file first, then the reanalyze flag. The result is one dictionary holding all three
        ' items.
        Return MergeYukonDataDictionary(MergeYukonDataDictionary(settingIsRawReplayEnabled, settingRawReplayFile), settingIsReanalyzeEnabled)
    End Function

End Class

End Namespace
