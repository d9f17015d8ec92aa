Imports Talbelia.AccuGold.ViewModel
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.Astatine.Activation
Imports Talbelia.Astatine.CryptoStore
Imports Xunit

''' <summary>
''' The wizard's register step builds on WPF commands and collection views, which Mono lacks; it
''' asks the activation adapter the locator gives it, as here, and unlocks only on a valid key.
''' The device model tests also use the program's settings (and may save them), hence the collection.
''' </summary>
<Collection("Yukon device")>
Public Class ActivationTests

    ''' <summary>
    ''' No key is made here: a wrong one is refused, and the computer ID the user registers with
    ''' carries the registered serial.
    ''' </summary>
    <Fact>
    Public Sub WrongActivationKeyIsRefused()
        ' The registered serial is set in memory only; nothing is saved.
        Dim native As New NativeSettings()
        Dim upgradeRequired = native.UpgradeRequired
        Dim serial = native.RegisteredDigitizerSerial
        native.UpgradeRequired = False
        native.RegisteredDigitizerSerial = "123456"
        Try
            Dim adapter As New ActivationModelAdapter(New KeyGeneratorFacade(), New WindowsDriveSerialPasswordStore(), New SettingsWrapper(native))

            Assert.Equal("123456", New KeyGeneratorFacade().ExtractSerial(adapter.GetComputerID()))
            Assert.False(adapter.IsValidActivationKey("000000"))
            Assert.False(adapter.IsActivationKeyOnlyValidForDifferentTalbeliaProduct("000000"))
        Finally
            native.RegisteredDigitizerSerial = serial
            native.UpgradeRequired = upgradeRequired
        End Try
    End Sub
End Class
