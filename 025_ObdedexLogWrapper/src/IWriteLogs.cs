/*
 * Full log writer: entry writing, a level threshold, disposal and the paths of its log files.
 */
using System;
using System.Collections.ObjectModel;

namespace Obdedex.LogWrapper
{
    public interface IWriteLogs : IWriteALogEntry, IDisposable
    {
        LogLevel CurrentLogLevel { get; }

        ReadOnlyCollection<string> GetLogFilePaths();
    }
}
