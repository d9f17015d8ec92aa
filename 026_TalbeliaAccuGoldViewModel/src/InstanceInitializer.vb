Imports Obdedex

''' <summary>
''' Defines how the model etc is created and associates it.
''' </summary>
Public MustInherit Class InstanceInitializer
    Implements IDisposable

    ''' <summary>
    ''' One logger shared by all subclasses.
    ''' </summary>
    Protected Shared ReadOnly Log As LogWrapper.Logger = New LogWrapper.Logger("Talbelia.AccuGold.ViewModel.InstanceInitializer")

    Private _isDisposed As Boolean

    ''' <summary>
    ''' Gets the current model.
    ''' </summary>
    ''' <returns>The model.</returns>
    Public MustOverride Function GetModel() As Model

    ''' <summary>
    ''' Gets the current device.
    ''' </summary>
    ''' <returns>The device.</returns>
    Public MustOverride Function GetDevice() As Devices.AccuGoldDeviceBase

    ''' <summary>
    ''' Gets the current licensestore.
    ''' </summary>
    ''' <returns>The current licensestore.</returns>
    Public MustOverride Function GetLicenseStore() As BuildingBlocks.Licensing.LicenseStore

    ''' <summary>
    ''' Gets the license session from a command line.
    ''' </summary>
    ''' <returns>Returns session</returns>
    Public MustOverride Function GetSession() As MeasurementFramework.Session.MeasurementSession

    ''' <summary>
    ''' Overrides must call this base method so the instance is marked disposed.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not _isDisposed Then
        End If

        ' Setting the flag again on a repeated Dispose changes nothing.
        _isDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' True marks a call from code rather than from a finalizer.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
