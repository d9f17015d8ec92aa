' Builds a YukonSettingsConverter that uses the legacy end-of-exposure delay values when the
' descriptors report a DgNuggetVersion below 1.15.
Imports Talbelia.Yukon.YukonClient.Contracts

Public Class YukonSettingsConverterFactory

    Private Sub New()

    End Sub

    Public Shared Function Create(yukonDescriptors As YukonDataDictionary) As YukonSettingsConverter
        Dim versionThreshold As New Version(1, 15)
        Dim yukonVersion As Version = ExtractYukonVersion(yukonDescriptors)

        Dim output As New YukonSettingsConverter

        ' With no version the converter keeps its defaults; for example, 1.14 gets the legacy
        ' values and 1.15 does not.
        If Not yukonVersion Is Nothing AndAlso yukonVersion < versionThreshold Then
            output.EndOfExposureDelaySettings = YukonSettingsFactory.LegacyEndOfExposureDelayValues
        End If

        Return output
    End Function

    Private Shared Function ExtractYukonVersion(descriptors As YukonDataDictionary) As Version
        If Not descriptors.ContainsKey("DgNuggetVersion") Then
            Return Nothing
        End If

        ' The Version constructor throws if the stored text is not a valid version string.
        Return New Version(CStr(descriptors("DgNuggetVersion")))
    End Function
End Class
