' Builds a YukonBatteryData from a Yukon data dictionary. The entries are first turned into typed
' raw results. The known system keys are then copied into a RawBatteryData, whose level string the
' YukonBatteryData constructor parses. An empty dictionary returns Nothing instead of an object.
Imports Obdedex.LogWrapper
Imports Talbelia.Yukon.YukonClient.Contracts

Public NotInheritable Class YukonBatteryDataConverter

    Private Const SysBatteryLevelIdentifier As String = "SysBatteryLevel"
    Private Const SysBatteryIsChargingIdentifier As String = "SysBatteryIsCharging"
    Private Const SysBatteryHasErrorIdentifier As String = "SysBatteryHasError"
    Private Const SysBatteryChargeIdentifier As String = "SysBatteryCharge"


    Private Sub New()

    End Sub

    Public Shared Function Convert(ByVal batteryData As YukonDataDictionary) As YukonBatteryData
        If batteryData.Count = 0 Then
            Return Nothing
        End If

        Dim converter As New YukonDataToRawResultsConverter()
        Dim rawResults As ReadOnlyRawResultDictionary = converter.Convert(batteryData)

        Dim rawBatteryData As New RawBatteryData

        ' The charge key only sets the level to "Unknown". If the level key is also present, the
        ' next step overwrites that value.
        If (rawResults.ContainsKey(SysBatteryChargeIdentifier)) Then
            rawBatteryData.BatteryLevel = "Unknown"
        End If

        If (rawResults.ContainsKey(SysBatteryLevelIdentifier)) Then
            rawBatteryData.BatteryLevel = CStr(rawResults(SysBatteryLevelIdentifier).Result)

        End If

        ' An absent flag key leaves the RawBatteryData field as that type initializes it. CBool
        ' throws if the stored value cannot be converted.
        If (rawResults.ContainsKey(SysBatteryIsChargingIdentifier)) Then
            rawBatteryData.BatteryIsCharging = CBool(rawResults(SysBatteryIsChargingIdentifier).Result)
        End If

        If (rawResults.ContainsKey(SysBatteryHasErrorIdentifier)) Then
            rawBatteryData.BatteryHasError = CBool(rawResults(SysBatteryHasErrorIdentifier).Result)
        End If

        Return New YukonBatteryData(rawBatteryData)
    End Function

End Class
