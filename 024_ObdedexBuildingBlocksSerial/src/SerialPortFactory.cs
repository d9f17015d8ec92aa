/*
 * Builds ports fixed at 9600 baud, 7 data bits, even parity, two stop bits and no handshake, and
 * returns them unopened; NewLine follows the platform and sets what WriteLine appends and what
 * ReadLine waits for.
 */
using System;
using System.IO.Ports;
using Obdedex.BuildingBlocks.Serial.Contract;

namespace Obdedex.BuildingBlocks.Serial;

public class SerialPortFactory : ISerialPortFactory
{
    public ISerialPort Create(string portName)
    {
        return new SerialPort(portName)
        {
            BaudRate = 9600,
            DataBits = 7,
            Parity = Parity.Even,
            StopBits = StopBits.Two,
            Handshake = Handshake.None,
            NewLine = Environment.NewLine
        };
    }
}
