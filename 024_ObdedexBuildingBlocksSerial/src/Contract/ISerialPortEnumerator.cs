/*
 * Supplies the names of the serial ports that the scanner probes.
 */
using System.Collections.Generic;

namespace Obdedex.BuildingBlocks.Serial.Contract;

public interface ISerialPortEnumerator
{
    IEnumerable<string> GetPortNames();
}
