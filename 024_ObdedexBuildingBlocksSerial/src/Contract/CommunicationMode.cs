/*
 * Flags enum of connection modes; None is zero, combinable with ActiveConnection.
 */
using System;

namespace Obdedex.BuildingBlocks.Serial.Contract;

[Flags]
public enum CommunicationMode
{
    None = 0,
    ActiveConnection = 1
}
