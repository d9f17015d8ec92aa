' Creates serial ports set up for this link: 115200 baud, 8 data bits, no parity, one stop bit, no
' handshake, the platform newline, and read and write timeouts of 6500.
Imports Obdedex.BuildingBlocks.Serial
Imports Obdedex.BuildingBlocks.Serial.Contract
Imports System.IO.Ports

Public Class YukonSerialPortFactory
    Implements ISerialPortFactory

    Public Function Create(ByVal portName As String) As ISerialPort Implements ISerialPortFactory.Create
        Return New Obdedex.BuildingBlocks.Serial.SerialPort(portName) With {
            .BaudRate = 115200,
            .DataBits = 8,
            .Parity = Parity.None,
            .StopBits = StopBits.One,
            .Handshake = Handshake.None,
            .NewLine = Environment.NewLine,
            .ReadTimeout = 6500,
            .WriteTimeout = 6500
        }
    End Function
End Class
