Imports Talbelia.Devices
Imports System.Xml
Imports Obdedex
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Device
Imports Obdedex.BuildingBlocks.Licensing.XmlSig
Imports Obdedex.BuildingBlocks.Licensing

''' <summary>
''' Instance initializer to initalize ViewModel
''' </summary>
Public Class DefaultInstanceInitializer
    Inherits InstanceInitializer

    Public Const VendorName As String = "Talbelia"

    Public Const ApplicationName As String = "Accu-Gold"

    Private _device As AccuGoldDeviceBase

    Private _licenseStore As Obdedex.BuildingBlocks.Licensing.LicenseStore

    ''' <summary>
    ''' Gets the existing model.
    ''' </summary>
    ''' <returns>The model.</returns>
    Public Overrides Function GetModel() As Model
        ' Returns a fresh Model on every call. The device and license store, by contrast, are
        ' created once and cached.
        Return New Model
    End Function

    ''' <summary>
    ''' Gets the current device.
    ''' </summary>
    ''' <returns>The device.</returns>
    Public Overrides Function GetDevice() As Devices.AccuGoldDeviceBase
        ' Created on first request and reused. Dispose clears the field, so a later call builds a
        ' new device.
        If _device Is Nothing Then
            _device = GetDeviceInternally()
        End If

        Return _device
    End Function

    ''' <summary>
    ''' Returns a new device.
    ''' </summary>
    ''' <returns>The AG device.</returns>
    Private Function GetDeviceInternally() As AccuGoldDeviceBase
        Dim deviceInfo = New DeviceInfo("dummy")

        Dim factory = New AgDigitizerFactory()
        Dim device = New AccuGoldDevice(deviceInfo, factory)
        ' The device shares the cached license store, so both refer to the instance this
        ' initializer disposes.
        device.LicenseStore = GetLicenseStore()

        Return device
    End Function

    ''' <summary>
    ''' Gets the existing licensestore.
    ''' </summary>
    ''' <returns>The licensestore.</returns>
    Public Overrides Function GetLicenseStore() As BuildingBlocks.Licensing.LicenseStore
        If _licenseStore Is Nothing Then
            _licenseStore = GetLicenseStoreInternally()
        End If

        Return _licenseStore
    End Function

    ''' <summary>
    ''' Reates a new licensestore.
    ''' </summary>
    ''' <returns>The licensestore.</returns>
    Private Shared Function GetLicenseStoreInternally() As BuildingBlocks.Licensing.LicenseStore
        'Extracts public key from the resources
        Dim doc = New XmlDocument
        ' Throws if the resource is not well-formed XML; there is no fallback here.
        doc.LoadXml(My.Resources.ViewModelResources.PubKey)

        'Xml signature store is responsible to ensure that no license is tampered
        Dim store As KeyStore = New XmlKeyStore(doc)


        ' The store is owned by this initializer and released in Dispose.
        Return New BuildingBlocks.Licensing.LicenseStore(ApplicationName, store, VendorName)
    End Function

    Public Overrides Function GetSession() As MeasurementFramework.Session.MeasurementSession
        Dim ret As Session.MeasurementSession
        Try
            ' GetCommandLineArgs includes the executable path as its first element.
            Dim opener As CommandLineOpener = New CommandLineOpener(Environment.GetCommandLineArgs())
            Dim session = opener.GetSession()
            ' Upgrading needs the device, so this call creates it if it does not exist yet.
            Dim upgradedSession = ItemTypesUpgrader.UpgradeSession(session, GetDevice())
            ret = upgradedSession

        Catch ex As Exception
            ' Any failure, whether opening or upgrading, falls back to an empty session named
            ' "New" instead of propagating.
            Log.ErrorException("Error while opening session from command line (double click).", ex)
            ret = New Session.MeasurementSession(New Session.MeasurementCollection, "New")
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Disposes.
    ''' </summary>
    ''' <param name="disposing">IsDisposing.</param>
    Protected Overrides Sub Dispose(disposing As Boolean)
        ' The base marks the instance disposed first. The cached objects are then released, the
        ' device before the license store it uses.
        MyBase.Dispose(disposing)

        If _device IsNot Nothing Then
            _device.Dispose()
        End If
        _device = Nothing

        If _licenseStore IsNot Nothing Then
            _licenseStore.Dispose()
        End If
        _licenseStore = Nothing
    End Sub
End Class
