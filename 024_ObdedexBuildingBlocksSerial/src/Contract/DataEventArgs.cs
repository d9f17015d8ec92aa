/*
 * Event arguments carrying received serial data as a string.
 */
using System;

namespace Obdedex.BuildingBlocks.Serial.Contract;

public class DataEventArgs : EventArgs
{
    public string Data { get; }

    public DataEventArgs(string data)
    {
        Data = data;
    }
}
