Imports Obdedex.BuildingBlocks.Licensing.Licenses

''' <summary>
''' Maps the local name of a license's root element to its license class.
''' </summary>
Public NotInheritable Class LicenseTypeChecker

    Private Sub New()
    End Sub

    Public Shared Function GetLicenseType(rootLocalName As String) As Type
        Select Case rootLocalName
            Case NameOf(PayloadLicense)
                Return GetType(PayloadLicense)
            Case Else
                Throw New LicenseTypeException("Unknown license type: " & rootLocalName)
        End Select
    End Function
End Class
