' Converts a device data dictionary into KlondikePendingSleepTimeData by turning it into raw
' results and reading the seconds-until-sleeping key.
Imports Talbelia.Astatine.Klondike
Imports Talbelia.Klondike.KlondikeClient.Contracts

Namespace Klondike
Public NotInheritable Class KlondikePendingSleepTimeDataConverter
    Private Const SysSecondsUntilSleepingIdentifier As String = "SysSecondsUntilSleeping"

    Private Sub New()
    End Sub

    Public Shared Function Convert(ByVal pendingSleepTimeData As KlondikeDataDictionary) As KlondikePendingSleepTimeData
        ' An empty dictionary returns Nothing, which PendingSleepTimeDataAdapter then sends in its
        ' message as is.
        If pendingSleepTimeData.Count = 0 Then
            Return Nothing
        End If

        Dim convertedSleepTimeData As ReadOnlyRawResultDictionary
        Dim converter As New KlondikeDataToRawResultsConverter
        convertedSleepTimeData = converter.Convert(pendingSleepTimeData)

        Dim rawPendingSleepTimeData As RawPendingSleepTimeData = Nothing

        If convertedSleepTimeData.ContainsKey(SysSecondsUntilSleepingIdentifier) Then
            ' CInt throws if the result cannot convert to an Integer or falls outside its range.
            rawPendingSleepTimeData.SecondsLeftUntilSleep = CInt(convertedSleepTimeData.Item(SysSecondsUntilSleepingIdentifier).Result)
        End If

        Return New KlondikePendingSleepTimeData(rawPendingSleepTimeData)
    End Function

End Class
End Namespace
