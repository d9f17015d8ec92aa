/*
 * Connection settings with defaults: the port name "auto" asks for the device to be found by
 * scanning, active connection mode, and a three second serial read timeout.
 */
using System;

namespace Obdedex.BuildingBlocks.Serial.Contract;

public class CommunicationSettings
{
    /// <summary>
    /// Try to get the port automaticly
    /// </summary>
    public const string AutoPortEnumerationId = "auto";
    /// <summary>
    /// Compared to "auto" by exact, case-sensitive equality in SerialPortProvider.
    /// </summary>
    public string PortName { get; set; } = AutoPortEnumerationId;
    public CommunicationMode CommunicationMode { get; set; } = CommunicationMode.ActiveConnection;
    public TimeSpan SerialReadTimeout { get; set; } = TimeSpan.FromMilliseconds(3000);
}
