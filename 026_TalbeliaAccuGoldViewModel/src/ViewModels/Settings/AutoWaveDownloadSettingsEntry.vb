' Each choice in the auto wave download setting is stored as two values in SettingsWrapper: an
' enabled flag and an AutoWaveDownloadMode. This entry offers them as one list of four options,
' where Never stands for the flag being off and the other three turn the flag on and set a mode.
' InitSelectedValue reads the stored pair to pick the matching option. Each option's handler
' writes its change back to SettingsWrapper and sends a telemetry event only when something
' actually changed.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.BuildingBlocks.Telemetry

Namespace ViewModels.Settings
Public Class AutoWaveDownloadSettingsEntry
    Inherits SettingsEntry(Of AutoWaveDownloadOptions)

    Public Sub New(settingsWrapper As SettingsWrapper, messenger As IMessenger)
        MyBase.New(settingsWrapper, My.Resources.ViewModelResources.SettingsMenu_AutoWaveDownloadEntry_Title, messenger)
    End Sub

    Protected Overrides Sub InitValues()
        ValueDefinitions.Add(AutoWaveDownloadOptions.Always, New SettingsValue(My.Resources.ViewModelResources.SettingsMenu_AutoWaveDownloadEntry_Always, AddressOf SetAutoWaveDownloadToAlways))
        ValueDefinitions.Add(AutoWaveDownloadOptions.MediumLengthOrLess, New SettingsValue(My.Resources.ViewModelResources.SettingsMenu_AutoWaveDownloadEntry_MediumLengthOrLess, AddressOf SetAutoWaveDownloadToMediumLengthOrLess))
        ValueDefinitions.Add(AutoWaveDownloadOptions.ShortLengthOrLess, New SettingsValue(My.Resources.ViewModelResources.SettingsMenu_AutoWaveDownloadEntry_ShortLengthOrLess, AddressOf SetAutoWaveDownloadToShortLengthOrLess))
        ValueDefinitions.Add(AutoWaveDownloadOptions.Never, New SettingsValue(My.Resources.ViewModelResources.SettingsMenu_AutoWaveDownloadEntry_Never, AddressOf SetAutoWaveDownloadToNever))
    End Sub

    ''' <summary>
    ''' A disabled flag always maps to Never, whatever mode is stored. When the flag is on,
    ''' MediumLengthOrLess and ShortLengthOrLess map to their own options, and any other mode,
    ''' Always included, falls to the Always option.
    ''' </summary>
    Protected Overrides Sub InitSelectedValue()
        If SettingsWrapper.IsAutoWaveDownloadEnabled Then
            Select Case SettingsWrapper.AutoWaveDownloadMode
                Case AutoWaveDownloadMode.MediumLengthOrLess
                    SelectedValue = ValueDefinitions.Item(AutoWaveDownloadOptions.MediumLengthOrLess)
                Case AutoWaveDownloadMode.ShortLengthOrLess
                    SelectedValue = ValueDefinitions.Item(AutoWaveDownloadOptions.ShortLengthOrLess)
                Case Else
                    SelectedValue = ValueDefinitions.Item(AutoWaveDownloadOptions.Always)
            End Select
            Exit Sub
        End If

        SelectedValue = ValueDefinitions.Item(AutoWaveDownloadOptions.Never)
    End Sub

    ''' <summary>
    ''' Enabling comes before the mode check, so a disabled setting whose stored mode is already
    ''' Always still gets switched on. In that case no telemetry event is sent, because the event
    ''' depends only on the mode changing.
    ''' </summary>
    Private Sub SetAutoWaveDownloadToAlways()
        EnableAutoWaveDownload()

        If SettingsWrapper.AutoWaveDownloadMode = AutoWaveDownloadMode.Always Then Exit Sub

        SettingsWrapper.AutoWaveDownloadMode = AutoWaveDownloadMode.Always
        Telemetry.Current.TrackEvent("App Setting Changed", "AutoWaveDownloadMode", "Always")
    End Sub

    Private Sub EnableAutoWaveDownload()
        If SettingsWrapper.IsAutoWaveDownloadEnabled Then Exit Sub
        SettingsWrapper.IsAutoWaveDownloadEnabled = True
    End Sub

    Private Sub SetAutoWaveDownloadToShortLengthOrLess()
        EnableAutoWaveDownload()

        If SettingsWrapper.AutoWaveDownloadMode = AutoWaveDownloadMode.ShortLengthOrLess Then Exit Sub

        SettingsWrapper.AutoWaveDownloadMode = AutoWaveDownloadMode.ShortLengthOrLess
        Telemetry.Current.TrackEvent("App Setting Changed", "AutoWaveDownloadMode", "ShortLengthOrLess")
    End Sub

    Private Sub SetAutoWaveDownloadToMediumLengthOrLess()
        EnableAutoWaveDownload()

        If SettingsWrapper.AutoWaveDownloadMode = AutoWaveDownloadMode.MediumLengthOrLess Then Exit Sub

        SettingsWrapper.AutoWaveDownloadMode = AutoWaveDownloadMode.MediumLengthOrLess
        Telemetry.Current.TrackEvent("App Setting Changed", "AutoWaveDownloadMode", "MediumLengthOrLess")
    End Sub

    ''' <summary>
    ''' Only the enabled flag is cleared and AutoWaveDownloadMode is kept. For example, after Never
    ''' with a stored mode of ShortLengthOrLess, choosing ShortLengthOrLess again re-enables
    ''' download without sending any telemetry event. The event records this as "Disabled", not
    ''' "Never".
    ''' </summary>
    Private Sub SetAutoWaveDownloadToNever()
        If Not SettingsWrapper.IsAutoWaveDownloadEnabled Then Exit Sub

        SettingsWrapper.IsAutoWaveDownloadEnabled = False
        Telemetry.Current.TrackEvent("App Setting Changed", "AutoWaveDownloadMode", "Disabled")
    End Sub
End Class
End Namespace
