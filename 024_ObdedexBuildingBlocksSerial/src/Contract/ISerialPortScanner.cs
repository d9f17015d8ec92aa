/*
 * Finds ports whose device answers a probe, each probe bounded by ScanTimeout.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;

namespace Obdedex.BuildingBlocks.Serial.Contract;

public interface ISerialPortScanner
{
    TimeSpan ScanTimeout { get; set; }

    Task<IEnumerable<SerialPortInfo>> FindAllAsync();

    Task<SerialPortInfo> FindFirstAsync();
}
