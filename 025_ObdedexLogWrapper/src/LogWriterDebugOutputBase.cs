/*
 * Formats each entry as one text line and sends it to an IWriteATextLine. Subclasses supply the
 * method name for an entry from the wrapper type, and FormatMessage joins the level, logger name,
 * method and text. Its threshold is Trace, so a Logger passes it every level up to Trace.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using Obdedex.LogWrapper.Base;

namespace Obdedex.LogWrapper
{
    public abstract class LogWriterDebugOutputBase : LogWriter
    {
        const string Separator = "::";
        private readonly IWriteATextLine _output;

        protected abstract string GetMethodName(Type wrapperType);

        protected LogWriterDebugOutputBase(string loggerName, IWriteATextLine output) : base(loggerName)
        {
            _output = output;
        }

        public override LogLevel CurrentLogLevel
        {
            get { return LogLevel.Trace; }
        }

        /// <summary>
        /// This writer uses no files, so the list is always empty.
        /// </summary>
        public override ReadOnlyCollection<string> GetLogFilePaths()
        {
            return new ReadOnlyCollection<string>(new List<string>());
        }

        public override void Log(Type wrapperType, LogLevel level, string logStatement)
        {
            var methodName = GetMethodName(wrapperType);
            var message = FormatMessage(level, LoggerName, logStatement, methodName);
            _output.WriteLine(message);
        }

        public override void Log(Type wrapperType, LogLevel level, string logStatement, Exception ex)
        {
            var methodName = GetMethodName(wrapperType);
            string message = FormatMessage(level, LoggerName, logStatement, methodName);

            // Only the exception's message is appended, after another separator; its type and
            // stack trace are not written.
            if (ex != null)
            {
                message += Separator + ex.Message;
            }

            _output.WriteLine(message);
        }

        /// <summary>
        /// Example: Warn, "App.Service", "started" and "Run" give "Warn App.Service.Run::started".
        /// </summary>
        protected static string FormatMessage(LogLevel level, string loggerName, string logStatement,
            string methodName)
        {
            return level.ToString() + " " + loggerName + "." + methodName + Separator + logStatement;
        }  
    }
}
