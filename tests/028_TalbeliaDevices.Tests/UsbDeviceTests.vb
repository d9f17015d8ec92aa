Imports Talbelia.Devices.Digitizer

Public Class UsbDeviceTests

    ''' <summary>
    ''' The activation wizard's serial read: this machine has no agHost.dll, so the read fails
    ''' with ReadAgdmException (the wizard's fail state) instead of hanging, and the device still
    ''' disposes.
    ''' </summary>
    <Fact>
    Public Sub ReadingTheAgdmSerialWithoutTheDriverFailsWithReadAgdmException()
        Using device As New AccuGoldDevice(New DeviceInfo("USB"), New AgDigitizerFactory)
            Assert.False(device.ConnectionIsOpen)
            Dim e = Assert.Throws(Of ReadAgdmException)(Function() device.ReadAgdmSerial())
            Assert.IsType(Of DllNotFoundException)(e.InnerException)
        End Using
    End Sub

End Class
