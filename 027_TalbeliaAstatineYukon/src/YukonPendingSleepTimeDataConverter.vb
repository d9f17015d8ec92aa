' Builds a YukonPendingSleepTimeData from a Yukon data dictionary by converting it to raw results
' and reading the seconds-until-sleep entry. An empty dictionary returns Nothing.
Imports Obdedex.LogWrapper
Imports Talbelia.Yukon.YukonClient.Contracts

Public NotInheritable Class YukonPendingSleepTimeDataConverter

    Private Const SysSecondsUntilSleepingIdentifier As String = "SysSecondsUntilSleeping"

    Private Sub New()

    End Sub

    Public Shared Function Convert(ByVal pendingSleepTimeData As YukonDataDictionary) As YukonPendingSleepTimeData
        If pendingSleepTimeData.Count = 0 Then
            Return Nothing
        End If

        Dim converter As New YukonDataToRawResultsConverter()
        Dim rawResults As ReadOnlyRawResultDictionary = converter.Convert(pendingSleepTimeData)

        Dim rawPendingSleepTimeData As New RawPendingSleepTimeData

        ' If the key is absent, the seconds keep RawPendingSleepTimeData's initial value. CInt
        ' throws on a value it cannot convert and rounds a Double to the nearest integer, sending
        ' halves to the even neighbour.
        If (rawResults.ContainsKey(SysSecondsUntilSleepingIdentifier)) Then
            rawPendingSleepTimeData.SecondsLeftUntilSleep = CInt(rawResults(SysSecondsUntilSleepingIdentifier).Result)
        End If

        Return New YukonPendingSleepTimeData(rawPendingSleepTimeData)
    End Function

End Class
