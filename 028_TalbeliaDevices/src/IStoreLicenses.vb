' Declares a disposable store exposing good and bad licenses and an application name.
Imports Obdedex.BuildingBlocks.Licensing

Public Interface IStoreLicenses
    Inherits IDisposable

    ReadOnly Property GoodLicenses As ReadOnlyLicenseCollection
    ReadOnly Property BadLicenses As ReadOnlyLicenseCollection

    ReadOnly Property ApplicationName As String
End Interface
