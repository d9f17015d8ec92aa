/*
 * Builds debug-output writers on demand and keeps one per logger name, all writing to the same
 * IWriteATextLine. GetLogWriter calls the supplied delegate only on the first request for a name
 * and returns that cached instance afterwards. As a result, two Loggers with the same name share
 * one writer.
 */
using System;
using System.Collections.Generic;
using Obdedex.LogWrapper.Base;

namespace Obdedex.LogWrapper
{
    public abstract class LogWriterDebugOutputFactoryBase : ICanBuildALogWriter
    {
        private readonly Dictionary<string, IWriteLogs> _loggerMap;
        private readonly IWriteATextLine _output;
        private readonly Func<string, IWriteATextLine, LogWriterDebugOutputBase> _createLogWriter;

        protected LogWriterDebugOutputFactoryBase(Func<string, IWriteATextLine, LogWriterDebugOutputBase> createLogWriter, IWriteATextLine output)
        {
            _loggerMap = new Dictionary<string, IWriteLogs>();
            _output = output;
            _createLogWriter = createLogWriter;
        }

        public IWriteLogs GetLogWriter(string loggerName)
        {
            if(!_loggerMap.ContainsKey(loggerName))
            {
                _loggerMap.Add(loggerName, _createLogWriter(loggerName, _output));
            }

            return _loggerMap[loggerName];
        }
    }
}
