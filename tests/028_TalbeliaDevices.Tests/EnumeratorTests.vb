Imports Talbelia.Devices.Digitizer

Public Class EnumeratorTests

    ''' <summary>This machine has no FTDI driver and no AccuGold on USB.</summary>
    <Fact>
    Public Sub TheEnumeratorFindsNoDevice()
        Assert.Empty(New AccuGoldEnumerator().GetDeviceList())
    End Sub

End Class
