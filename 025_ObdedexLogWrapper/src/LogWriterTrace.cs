/*
 * Both types are retired. Their constructors are marked obsolete as errors, so code that refers to
 * them does not compile, and any construction that still happens, such as through reflection,
 * throws NotImplementedException. LogWriterTraceFactory is also marked obsolete as an error
 * itself.
 */
using System;
using System.Collections.ObjectModel;
using Obdedex.LogWrapper.Base;

namespace Obdedex.LogWrapper
{
    public class LogWriterTrace : LogWriter
    {
        [Obsolete("Use your own implementation. Not supported any longer!", true)]
        public LogWriterTrace(string loggerName, object log) : base(loggerName)
        {
            throw new NotImplementedException("This class is not implemented any longer.");
        }

        public override LogLevel CurrentLogLevel
        {
            get { return LogLevel.Fatal; }
        }

        public override ReadOnlyCollection<string> GetLogFilePaths()
        {
            throw new NotImplementedException();
        }
    }

    [Obsolete("Use your own implementation. Not supported any longer.", true)]
    public class LogWriterTraceFactory : ICanBuildALogWriter
    {
        public LogWriterTraceFactory(object log)
        {
            throw new NotImplementedException("Not supported any longer!");
        }

        public IWriteLogs GetLogWriter(string loggerName)
        {
            throw new NotImplementedException();
        }
    }
}
