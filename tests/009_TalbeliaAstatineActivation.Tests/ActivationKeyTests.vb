Imports Talbelia.Astatine.CryptoStore
Imports Xunit

Public Class ActivationKeyTests

    ''' <summary>
    ''' The check as the program makes it: the key generator facade with the machine key of this
    ''' computer. No valid key is made here.
    ''' </summary>
    <Theory>
    <InlineData("123456")>
    <InlineData("000000")>
    <InlineData("12345")>
    <InlineData("12345A")>
    <InlineData("")>
    Public Sub WrongActivationKeyIsRefusedAndTheTrialStays(activationKey As String)
        Dim fileName = "ActivationTest-" & Guid.NewGuid().ToString("N") & ".dat"
        Dim storage As New TrialModeStorage(New IsolatedStorage(System.IO.IsolatedStorage.IsolatedStorageScope.Machine), New TrialModeSerializer, New StringCypher(New WindowsDriveSerialPasswordStore()), fileName)
        Try
            Dim before = storage.Load()

            Dim valid = New KeyGeneratorFacade().IsValidActivationKey(activationKey, "123456", New WindowsDriveSerialPasswordStore().GetPassword())

            Assert.False(valid)
            Dim after = storage.Load()
            Assert.True(after.IsTrialModeActive)
            Assert.Equal(before.MeasurementsRemainingCount, after.MeasurementsRemainingCount)
        Finally
            Using store As New IsolatedStorage(System.IO.IsolatedStorage.IsolatedStorageScope.Machine)
                store.DeleteFile(fileName)
            End Using
        End Try
    End Sub

    <Fact>
    Public Sub ComputerIdCarriesTheSerialAndAWrongOneIsRejected()
        Dim generator = New KeyGeneratorFacade()
        ' An empty machine key (no drive serial) takes the fallback key.
        Dim computerId = generator.GenerateComputerID("042017", "")

        Assert.True(generator.IsValidComputerID(computerId))
        Assert.Equal("042017", generator.ExtractSerial(computerId))
        Dim broken = computerId.Substring(0, 8) & ((CInt(computerId.Substring(8)) + 1) Mod 10).ToString()
        Assert.False(generator.IsValidComputerID(broken))
        Assert.Throws(Of InvalidDigitizerSerialException)(Function() generator.GenerateComputerID("04201", ""))
    End Sub
End Class
