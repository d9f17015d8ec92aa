/*
 * Writes one entry with the wrapper's type, level and text, optionally with an exception.
 */
using System;
using Obdedex.LogWrapper.Base;

namespace Obdedex.LogWrapper
{
    public interface IWriteALogEntry
    {
        void Log(Type wrapperType, LogLevel level, string logStatement);
        void Log(Type wrapperType, LogLevel level, string logStatement, Exception ex);
    }
}
