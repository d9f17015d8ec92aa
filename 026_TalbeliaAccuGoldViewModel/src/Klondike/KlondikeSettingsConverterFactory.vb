' Creates a KlondikeSettingsConverter whose end-of-exposure delays depend on the device version in
' "DgNuggetVersion". A missing descriptor or a version below 1.15 gets the legacy values, and
' anything else keeps the converter's defaults.
Imports Talbelia.Klondike.KlondikeClient.Contracts

Namespace Klondike

    Public Class KlondikeSettingsConverterFactory

        Private Sub New()
        End Sub

        Public Shared Function Create(klondikeDescriptors As KlondikeDataDictionary) As KlondikeSettingsConverter

            Dim firstVersionWithTestModeInUse = New Version(1, 15)
            Dim klondikeVersion = ExtractKlondikeVersion(klondikeDescriptors)

            Dim converter = New KlondikeSettingsConverter()

            ' Example: "1.14.3" compares below 1.15 and gets the legacy values, while "1.15.2"
            ' does not.
            If klondikeVersion Is Nothing OrElse klondikeVersion < firstVersionWithTestModeInUse Then
                converter.EndOfExposureDelaySettings = KlondikeSettingsFactory.LegacyEndOfExposureDelayValues
            End If

            Return converter
        End Function

        Private Shared Function ExtractKlondikeVersion(descriptors As KlondikeDataDictionary) As Version
            If Not descriptors.ContainsKey("DgNuggetVersion") Then
                Return Nothing
            End If

            ' The Version constructor throws for a string it cannot parse.
            Return New Version(CStr(descriptors("DgNuggetVersion")))
        End Function
    End Class
End Namespace
