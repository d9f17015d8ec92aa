' Wraps a LicenseStore behind IStoreLicenses, forwarding the good and bad license collections and
' the application name to it, and exposes the wrapped store through OriginalStore. The proxy owns
' the store: disposing the proxy disposes the store.
Imports Obdedex.BuildingBlocks.Licensing

Public Class LicenseStoreProxy
  Implements IStoreLicenses

  Private ReadOnly _licenseStore As LicenseStore

  ''' <summary>
  ''' Rejecting Nothing here lets every property forward to the store without further checks.
  ''' </summary>
  Public Sub New(licenseStore As LicenseStore)
    If licenseStore Is Nothing Then
      Throw New ArgumentNullException("licenseStore")
    End If

    _licenseStore = licenseStore
  End Sub

  Public ReadOnly Property GoodLicenses As ReadOnlyLicenseCollection Implements IStoreLicenses.GoodLicenses
    Get
      Return _licenseStore.GoodLicenses
    End Get
  End Property

  Public ReadOnly Property BadLicenses As ReadOnlyLicenseCollection Implements IStoreLicenses.BadLicenses
    Get
      Return _licenseStore.BadLicenses
    End Get
  End Property

  Public ReadOnly Property ApplicationName As String Implements IStoreLicenses.ApplicationName
    Get
      Return _licenseStore.ApplicationName
    End Get
  End Property

  Public ReadOnly Property OriginalStore As LicenseStore
    Get
      Return _licenseStore
    End Get
  End Property

  ''' <summary>
  ''' Disposes the wrapped store on each call, whatever the value of disposing; any holder of
  ''' OriginalStore is affected too.
  ''' </summary>
  Protected Overridable Sub Dispose(disposing As Boolean)
    _licenseStore.Dispose()
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub
End Class
