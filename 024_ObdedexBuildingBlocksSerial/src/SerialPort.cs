/*
 * Adapts the framework SerialPort to ISerialPort by inheriting all of its behavior from
 * System.IO.Ports.SerialPort. Each explicit interface member forwards straight to the inherited
 * member of the same name, so code holding an ISerialPort gets the real port's timeouts, events
 * and stream. The interface's Dispose is met by the Dispose the class inherits.
 */
using System.IO;
using System.IO.Ports;
using Obdedex.BuildingBlocks.Serial.Contract;

namespace Obdedex.BuildingBlocks.Serial;

public class SerialPort : System.IO.Ports.SerialPort, ISerialPort
{
    public SerialPort(string portName) : base(portName)
    {
    }

    event SerialDataReceivedEventHandler ISerialPort.DataReceived
    {
        // Attaches the handler to the inherited DataReceived event, which the framework raises on
        // a secondary thread, not on the caller's thread.
        add => DataReceived += value;
        remove => DataReceived -= value;
    }

    int ISerialPort.ReadTimeout
    {
        get => ReadTimeout;
        set => ReadTimeout = value;
    }

    int ISerialPort.WriteTimeout
    {
        get => WriteTimeout;
        set => WriteTimeout = value;
    }

    bool ISerialPort.IsOpen => IsOpen;

    void ISerialPort.Open()
    {
        Open();
    }

    void ISerialPort.Close()
    {
        Close();
    }

    string ISerialPort.ReadExisting()
    {
        return ReadExisting();
    }

    string ISerialPort.ReadLine()
    {
        return ReadLine();
    }

    void ISerialPort.WriteLine(string text)
    {
        WriteLine(text);
    }

    Stream ISerialPort.BaseStream => BaseStream;
}
