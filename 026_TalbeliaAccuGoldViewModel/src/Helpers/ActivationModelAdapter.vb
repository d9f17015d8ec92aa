' Adapts a key generator and a password store to the activation interface, keeping the current
' digitizer serial both in memory and in settings. The serial is loaded from settings at
' construction and replaced through SetSerial. The computer ID and both key checks combine that
' serial with the machine key, which is read again from the password store on each call.
Imports Talbelia.Astatine.Activation
Imports Talbelia.Astatine.CryptoStore
Imports Obdedex.LogWrapper


Namespace Helpers
Public Class ActivationModelAdapter
    Implements IActivateAccuGold

    Private Shared ReadOnly Log As New Logger

    Private ReadOnly _keyGenerator As IGenerateKeys
    Private ReadOnly _passwordStore As IAmAPasswordStore
    Private ReadOnly _settingsWrapper As SettingsWrapper
    Private _serial As String
    Public Event SerialChanged As EventHandler Implements IActivateAccuGold.SerialChanged



    Public Sub New()
        ' The parameterless form wires in the concrete key generator, drive-serial password store
        ' and native settings.
        Me.New(New KeyGeneratorFacade, New WindowsDriveSerialPasswordStore, New SettingsWrapper(New NativeSettings))
    End Sub

    Public Sub New(ByVal keyGenerator As IGenerateKeys, passwordStore As IAmAPasswordStore, settingsWrapper As SettingsWrapper)
        ' Only the settings wrapper is checked; a null key generator or password store surfaces
        ' only when a method uses it.
        If settingsWrapper Is Nothing Then Throw New ArgumentNullException(NameOf(settingsWrapper))

        _keyGenerator = keyGenerator
        _passwordStore = passwordStore
        _settingsWrapper = settingsWrapper

        _serial = _settingsWrapper.RegisteredDigitizerSerial
    End Sub

    Public Sub SetSerial(serial As String) Implements IActivateAccuGold.SetSerial
        Log.Log(LogLevel.Trace, "Enter::" & serial)
        _serial = serial
        ' The serial is persisted before SerialChanged is raised, so handlers that read settings
        ' already see the new value.
        _settingsWrapper.RegisteredDigitizerSerial = _serial
        RaiseEvent SerialChanged(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Any failure, including one from the password store, is logged as a warning and yields an
    ''' empty string instead of an exception.
    ''' </summary>
    Public Function GetComputerID() As String Implements IActivateAccuGold.GetComputerID
        Log.Log(LogLevel.Trace, "Enter")
        Dim computerID As String = ""
        Try
            Dim machineKey = _passwordStore.GetPassword()
            computerID = _keyGenerator.GenerateComputerID(_serial, machineKey)
            Log.Log(LogLevel.Trace, $"Generated computer ID '{computerID}'")
        Catch ex As Exception
            Log.Log(LogLevel.Warn, "Could not generate computer ID", ex)
        End Try

        Return computerID
    End Function

    Public Function IsValidActivationKey(activationKey As String) As Boolean Implements IActivateAccuGold.IsValidActivationKey
        Log.Log(LogLevel.Trace, "Enter::" & activationKey)
        ' With no serial the answer is false without touching the password store. A password store
        ' failure happens outside the try and propagates; only IncompatibleActivationKeyException
        ' is caught.
        If String.IsNullOrEmpty(_serial) Then Return False
        Dim machineKey = _passwordStore.GetPassword()
        Dim result As Boolean = False
        Try
            result = _keyGenerator.IsValidActivationKey(activationKey, _serial, machineKey)
            Log.Log(LogLevel.Trace, $"Activation Key '{activationKey}' is valid for digitizer serial '{_serial}': {result}")
        Catch ex As IncompatibleActivationKeyException
            Log.Log(LogLevel.Warn, "Incompatible activation key", ex)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' True only when the key generator throws IncompatibleActivationKeyException. Its boolean
    ''' result is discarded, so a key that is valid and one that is merely invalid both give false,
    ''' and other exceptions propagate.
    ''' </summary>
    Public Function IsActivationKeyOnlyValidForDifferentTalbeliaProduct(activationKey As String) As Boolean Implements IActivateAccuGold.IsActivationKeyOnlyValidForDifferentTalbeliaProduct
        Log.Log(LogLevel.Trace, "Enter::" & activationKey)
        If String.IsNullOrEmpty(_serial) Then Return False
        Dim machineKey = _passwordStore.GetPassword()
        Dim result As Boolean = False
        Try
            _keyGenerator.IsValidActivationKey(activationKey, _serial, machineKey)
        Catch ex As IncompatibleActivationKeyException
            result = True
        End Try

        Return result
    End Function
End Class
End Namespace
