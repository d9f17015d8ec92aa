/*
 * Lists the port names the operating system reports, using the framework's static
 * SerialPort.GetPortNames.
 */
using System.Collections.Generic;
using Obdedex.BuildingBlocks.Serial.Contract;

namespace Obdedex.BuildingBlocks.Serial;

public class SerialPortEnumerator : ISerialPortEnumerator
{
    public IEnumerable<string> GetPortNames()
    {
        return System.IO.Ports.SerialPort.GetPortNames();
    }
}
