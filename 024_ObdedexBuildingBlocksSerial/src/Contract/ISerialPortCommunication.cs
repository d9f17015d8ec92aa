/*
 * Higher-level port contract that reports incoming text through DataReceived and failures through
 * ExceptionOccurredEvent, plus open, close, flush and send.
 */
using System;
using System.IO;

namespace Obdedex.BuildingBlocks.Serial.Contract;

public interface ISerialPortCommunication : IDisposable
{
    bool IsOpen { get; }
    Stream BaseStream { get; }

    event EventHandler<DataEventArgs> DataReceived;
    event EventHandler<ErrorEventArgs> ExceptionOccurredEvent;

    void Open();

    void Close();

    void FlushReadBuffer();

    void Send(string data);
}
