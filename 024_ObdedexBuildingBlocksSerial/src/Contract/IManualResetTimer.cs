using System;

namespace Obdedex.BuildingBlocks.Serial.Contract;

/// <summary>
/// Manual reset timer
/// </summary>
public interface IManualResetTimer : IDisposable
{
    /// <summary>
    /// Starts the timer
    /// </summary>
    void Start();

    /// <summary>
    /// Stop the timer
    /// </summary>
    void Stop();

    /// <summary>
    /// Reset the timer (restart timing)
    /// </summary>
    void Reset();
}
