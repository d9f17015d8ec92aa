/*
 * Writer with threshold Fatal, so a Logger passes it only Fatal entries. Writing itself is left to
 * the LogWriter base class, and this writer has no log files.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using Obdedex.LogWrapper.Base;

namespace Obdedex.LogWrapper
{
    public class LogWriterNull : LogWriter
    {
        public LogWriterNull(String name) : base(name)
        {
 
        }

        public override LogLevel CurrentLogLevel
        {
            get { return LogLevel.Fatal; }
        }

        public override ReadOnlyCollection<string> GetLogFilePaths()
        {
            return new ReadOnlyCollection<string>(new List<string>());
        }
    }
}
