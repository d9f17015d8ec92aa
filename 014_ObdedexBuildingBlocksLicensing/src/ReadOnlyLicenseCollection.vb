Imports System.Collections.ObjectModel
Imports Obdedex.BuildingBlocks.Licensing.Licenses

''' <summary>
''' A read-only view of a LicenseCollection; it shows later changes of that collection.
''' </summary>
Public Class ReadOnlyLicenseCollection
    Inherits ReadOnlyCollection(Of License)

    Public Sub New(licenses As LicenseCollection)
        MyBase.New(licenses)
    End Sub
End Class
