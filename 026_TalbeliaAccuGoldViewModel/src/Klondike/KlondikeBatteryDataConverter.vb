' Turns a device data dictionary into a KlondikeBatteryData by first converting it to raw results
' and then reading up to four known keys into a RawBatteryData. An empty dictionary gives Nothing,
' so callers must allow for no battery data.
Imports Talbelia.Astatine.Klondike
Imports Talbelia.Klondike.KlondikeClient.Contracts

Namespace Klondike

Public NotInheritable Class KlondikeBatteryDataConverter

    Private Const SysBatteryLevelIdentifier As String = "SysBatteryLevel"
    Private Const SysBatteryIsChargingIdentifier As String = "SysBatteryIsCharging"
    Private Const SysBatteryHasErrorIdentifier As String = "SysBatteryHasError"
    Private Const SysBatteryChargeIdentifier As String = "SysBatteryCharge"

    Private Sub New()
    End Sub

    Public Shared Function Convert(ByVal batteryData As Talbelia.Klondike.KlondikeClient.Contracts.KlondikeDataDictionary) As KlondikeBatteryData
        If (batteryData.Count = 0) Then
            Return Nothing
        End If

        Dim convertedBatteryData As ReadOnlyRawResultDictionary
        Dim converter As New KlondikeDataToRawResultsConverter()
        convertedBatteryData = converter.Convert(batteryData)

        Dim rawBatteryData As RawBatteryData = Nothing

        ' The charge key only forces the level text to Unknown; when the level key is also
        ' present, the next block overwrites it. For example, a reply holding only the charge key
        ' ends as KlondikeBatteryLevel.Unknown.
        If convertedBatteryData.ContainsKey(SysBatteryChargeIdentifier) Then
            rawBatteryData.BatteryLevel = "Unknown"

        End If
        If convertedBatteryData.ContainsKey(SysBatteryLevelIdentifier) Then
            rawBatteryData.BatteryLevel = CStr(convertedBatteryData.Item(SysBatteryLevelIdentifier).Result)
        End If

        If convertedBatteryData.ContainsKey(SysBatteryIsChargingIdentifier) Then
            ' CBool throws if a result cannot convert to a Boolean.
            rawBatteryData.BatteryIsCharging = CBool(convertedBatteryData.Item(SysBatteryIsChargingIdentifier).Result)
        End If

        If convertedBatteryData.ContainsKey(SysBatteryHasErrorIdentifier) Then
            rawBatteryData.BatteryHasError = CBool(convertedBatteryData.Item(SysBatteryHasErrorIdentifier).Result)
        End If

        Return New KlondikeBatteryData(rawBatteryData)
    End Function

End Class

End Namespace
