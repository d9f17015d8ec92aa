using System;
using System.Collections.ObjectModel;

namespace Obdedex.LogWrapper.Base
{
    /// <summary>
    /// Base of the log writers: holds the logger name; a writer that does not override Log drops
    /// the entry.
    /// </summary>
    public abstract class LogWriter : IWriteLogs
    {
        private readonly string _loggerName;

        protected LogWriter(string loggerName)
        {
            _loggerName = loggerName;
        }

        public string LoggerName
        {
            get { return _loggerName; }
        }

        public abstract LogLevel CurrentLogLevel { get; }

        public abstract ReadOnlyCollection<string> GetLogFilePaths();

        public virtual void Log(Type wrapperType, LogLevel level, string logStatement)
        {
        }

        public virtual void Log(Type wrapperType, LogLevel level, string logStatement, Exception ex)
        {
        }

        public virtual void Dispose()
        {
        }
    }
}
