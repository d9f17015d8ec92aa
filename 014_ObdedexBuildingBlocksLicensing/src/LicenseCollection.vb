Imports Obdedex.BuildingBlocks.Licensing.Licenses

''' <summary>
''' A mutable list of licenses; ReadOnlyLicenseCollection wraps it for read-only access.
''' </summary>
Public Class LicenseCollection
    Inherits List(Of License)
End Class
