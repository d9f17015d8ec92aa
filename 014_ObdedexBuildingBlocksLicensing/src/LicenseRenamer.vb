Imports System.IO
Imports Obdedex.BuildingBlocks.Licensing.Licenses

''' <summary>
''' Gives a payload license file the name of its description, once a reader has set one. A file
''' that already has that name, or whose new name is taken, stays as it is.
''' </summary>
Public NotInheritable Class LicenseRenamer

    Private Sub New()
    End Sub

    Public Shared Sub Rename(license As License)
        Dim payloadLicense = TryCast(license, PayloadLicense)
        If payloadLicense Is Nothing OrElse String.IsNullOrWhiteSpace(payloadLicense.AdditionalDescriptionCallback) Then Return
        If Not File.Exists(license.FilePath) Then Return

        Dim name = payloadLicense.AdditionalDescriptionCallback
        For Each invalidChar In Path.GetInvalidFileNameChars()
            name = name.Replace(invalidChar, "_"c)
        Next
        Dim target = Path.Combine(Path.GetDirectoryName(license.FilePath), name & LicenseStore.LicenseExtension)
        If String.Equals(target, license.FilePath, StringComparison.OrdinalIgnoreCase) OrElse File.Exists(target) Then Return

        File.Move(license.FilePath, target)
        license.FilePath = target
    End Sub
End Class
