/*
 * Abstraction over the serial port members the scanner and callers use, so other implementations
 * can stand in for the framework port.
 */
using System.IO;
using System.IO.Ports;

namespace Obdedex.BuildingBlocks.Serial.Contract;

public interface ISerialPort : System.IDisposable
{
    event SerialDataReceivedEventHandler DataReceived;

    /// <summary>
    /// Milliseconds, as the scanner sets it from ScanTimeout.
    /// </summary>
    int ReadTimeout { get; set; }

    int WriteTimeout { get; set; }

    bool IsOpen { get; }

    void Open();

    void Close();

    string ReadExisting();

    string ReadLine();

    void WriteLine(string text);

    Stream BaseStream { get; }
}
