/*
 * Wraps one named log writer and decides, by level, whether each call reaches it. A static factory
 * feeds the one-argument constructor; it is a null-writer factory until SetLogWriterFactory
 * replaces it. Each constructor builds its writer once through RebuildLogWriter. The level helpers
 * all funnel into the Log overloads, which compare the requested level with the writer's
 * CurrentLogLevel and then pass LoggerType, level and text to the writer. Replacing the static
 * factory raises LogWriterFactoryChanged but does not touch loggers already built, and Logger
 * itself does not subscribe to that event.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.Runtime.CompilerServices;
using System.Security.Permissions;

// ReSharper disable CheckNamespace
namespace Obdedex.LogWrapper.Base
// ReSharper restore CheckNamespace
{
    public class Logger
    {
        #region LogWriterFactoryChangedEventArgsClass

        // ReSharper disable InconsistentNaming
        protected internal class LogWriterFactoryChangedEventArgs : EventArgs
        {
            #region Public Properties

            /// <summary>
            /// Carries the factory that is already stored in ConfiguredLogWriterFactory when the
            /// event is raised, so handlers can rebuild their writers from it.
            /// </summary>
            public ICanBuildALogWriter NewLogWriterFactory { get; set; }

            #endregion Public Properties
        }
        // ReSharper restore InconsistentNaming

        #endregion

        // ReSharper disable once InconsistentNaming
        protected internal static event EventHandler<LogWriterFactoryChangedEventArgs> LogWriterFactoryChanged;

        /// <summary>
        /// Shared by every Logger built with the one-argument constructor. It starts as a
        /// LogWriterNullFactory and is reset to a new one when SetLogWriterFactory gets null, so
        /// SetLogWriterFactory never leaves it null.
        /// </summary>
        [SuppressMessage("Microsoft.Usage", "CA2211:NonConstantFieldsShouldNotBeVisible")]
        // ReSharper disable once InconsistentNaming
        protected static ICanBuildALogWriter ConfiguredLogWriterFactory = new LogWriterNullFactory();

        private readonly string _loggerName;
        /// <summary>
        /// Set only by RebuildLogWriter; every level check and Log call reads it, so it must be
        /// built before any logging happens.
        /// </summary>
        private IWriteLogs _logWriter;
        private ICanBuildALogWriter _logWriterFactory;
        /// <summary>
        /// Filled by LoggerType on its first read and reused afterwards.
        /// </summary>
        private Type _loggerType;


        #region Properties

        internal string LoggerName
        {
            get { return _loggerName; }
        }

        /// <summary>
        /// Lower enum values are more severe, so a level passes when it is at or below the writer's
        /// threshold. Example: with CurrentLogLevel Info (4000), Warn (300) passes and Debug
        /// (50000) does not; with a null writer (Fatal, 0) only Fatal passes.
        /// </summary>
        internal bool LogLevelAllowsLogging(LogLevel designatedLogLevel)
        {
            return _logWriter.CurrentLogLevel >= designatedLogLevel;
        }

        public LogLevel CurrentLogLevel
        {
            get { return _logWriter.CurrentLogLevel; }
        }

        public IWriteLogs LogWriter
        {
            get { return _logWriter; }
        }

        protected ICanBuildALogWriter LogWriterFactory
        {
            get { return _logWriterFactory; }
        }

        /// <summary>
        /// Handed to the writer as wrapperType on every entry; subclasses can override it to report
        /// their own type instead.
        /// </summary>
        protected virtual Type LoggerType
        {
            get
            {
                if (_loggerType == null)
                {
                    _loggerType = typeof(Logger);     
                }
                return _loggerType;
            }
        }

        #endregion

        #region Constructors

        /// <summary>
        /// Swaps the shared factory for loggers created afterwards. A factory of the same runtime
        /// type as the current one is ignored even if it is a different instance, so a second
        /// LogWriterDebugOutputFactory with another output has no effect. Null is always treated as
        /// a change: it installs a fresh null factory and raises the event again.
        /// </summary>
        public static void SetLogWriterFactory(ICanBuildALogWriter logWriterFactory)
        {
            if (NewAndOldAreDifferent(logWriterFactory))
            {
                SetFactory(logWriterFactory);
                if (LogWriterFactoryChanged != null)
                {
                    // The event fires after SetFactory has run, so both the sender and the args
                    // carry the newly installed factory.
                    LogWriterFactoryChanged(ConfiguredLogWriterFactory,
                        new LogWriterFactoryChangedEventArgs { NewLogWriterFactory = ConfiguredLogWriterFactory });
                }
            }
        }

        /// <summary>
        /// Captures ConfiguredLogWriterFactory as it is at construction time; later
        /// SetLogWriterFactory calls do not reach this instance.
        /// </summary>
        public Logger(string fullClassName) : this(fullClassName, ConfiguredLogWriterFactory)
        {
        }

        public Logger(string fullClassName, ICanBuildALogWriter logWriterFactory)
        {
            // Empty names are rejected as well as null, and both throw ArgumentNullException.
            if (string.IsNullOrEmpty(fullClassName))
            {
                throw new ArgumentNullException("fullClassName");
            }
            _loggerName = fullClassName;
            RebuildLogWriter(logWriterFactory);
        }

        private static void SetFactory(ICanBuildALogWriter logWriterFactory)
        {
            if (logWriterFactory == null)
            {
                ConfiguredLogWriterFactory = new LogWriterNullFactory();
            }
            else
            {
                ConfiguredLogWriterFactory = logWriterFactory;
            }
        }

        /// <summary>
        /// Null counts as different so that passing null always resets to the null factory.
        /// </summary>
        private static bool NewAndOldAreDifferent(ICanBuildALogWriter logWriterFactory)
        {
            return logWriterFactory == null || TypesAreDifferent(logWriterFactory);
        }

        private static bool TypesAreDifferent(ICanBuildALogWriter logWriterFactory)
        {
            return ConfiguredLogWriterFactory.GetType() != logWriterFactory.GetType();
        }

        /// <summary>
        /// The factory must not be null, because GetLogWriter is called on it right after it is
        /// stored. The method is protected, so a subclass can rebuild its writer with another
        /// factory.
        /// </summary>
        protected void RebuildLogWriter(ICanBuildALogWriter newLogWriterFactory)
        {
            _logWriterFactory = newLogWriterFactory;
            _logWriter = LogWriterFactory.GetLogWriter(LoggerName);
        }
        #endregion

        #region DEBUG

        /// <summary>
        /// Each level region has the same four shapes: plain text, text with an exception, an
        /// obsolete *Exception alias, and a format string with arguments. All of them forward to
        /// Log with the region's level.
        /// </summary>
        public void Debug(string logStatement)
        {
            Log(LogLevel.Debug, logStatement);
        }

        public void Debug(string logStatement, Exception exception)
        {
            Log(LogLevel.Debug, logStatement, exception);
        }

        /// <summary>
        /// Same as Debug(string, Exception); it only keeps the older name.
        /// </summary>
        [Obsolete("Use Method without 'Exception' postfix.")]
        public void DebugException(string logStatement, Exception exception)
        {
            Log(LogLevel.Debug, logStatement, exception);
        }

        public void Debug(string logStatement, params object[] args)
        {
            Log(LogLevel.Debug, logStatement, args);
        }

        #endregion

        #region Info

        public void Info(string logStatement)
        {
            Log(LogLevel.Info, logStatement);
        }

        public void Info(string logStatement, Exception exception)
        {
            Log(LogLevel.Info, logStatement, exception);
        }

        [Obsolete("Use Method without 'Exception' postfix.")]
        public void InfoException(string logStatement, Exception exception)
        {
            Log(LogLevel.Info, logStatement, exception);
        }

        public void Info(string logStatement, params object[] args)
        {
            Log(LogLevel.Info, logStatement, args);
        }

        #endregion

        #region Warn

        public void Warn(string logStatement)
        {
            Log(LogLevel.Warn, logStatement);
        }

        public void Warn(string logStatement, Exception exception)
        {
            Log(LogLevel.Warn, logStatement, exception);
        }

        [Obsolete("Use Method without 'Exception' postfix.")]
        public void WarnException(string logStatement, Exception exception)
        {
            Log(LogLevel.Warn, logStatement, exception);
        }

        public void Warn(string logStatement, params object[] args)
        {
            Log(LogLevel.Warn, logStatement, args);
        }

        #endregion

        #region Error

        public void Error(string logStatement)
        {
            Log(LogLevel.Error, logStatement);
        }

        public void Error(string logStatement, Exception exception)
        {
            Log(LogLevel.Error, logStatement, exception);
        }

        [Obsolete("Use Method without 'Exception' postfix.")]
        public void ErrorException(string logStatement, Exception exception)
        {
            Log(LogLevel.Error, logStatement, exception);
        }

        public void Error(string logStatement, params object[] args)
        {
            Log(LogLevel.Error, logStatement, args);
        }

        #endregion

        #region Fatal

        public void Fatal(string logStatement)
        {
            Log(LogLevel.Fatal, logStatement);
        }

        public void Fatal(string logStatement, Exception exception)
        {
            Log(LogLevel.Fatal, logStatement, exception);
        }

        [Obsolete("Use Method without 'Exception' postfix.")]
        public void FatalException(string logStatement, Exception exception)
        {
            Log(LogLevel.Fatal, logStatement, exception);
        }

        public void Fatal(string logStatement, params object[] args)
        {
            Log(LogLevel.Fatal, logStatement, args);
        }

        #endregion

        #region Trace

        public void Trace(string logStatement)
        {
            Log(LogLevel.Trace, logStatement);
        }

        public void Trace(string logStatement, Exception exception)
        {
            Log(LogLevel.Trace, logStatement, exception);
        }

        [Obsolete("Use Method without 'Exception' postfix.")]
        public void TraceException(string logStatement, Exception exception)
        {
            Log(LogLevel.Trace, logStatement, exception);
        }

        public void Trace(string logStatement, params object[] args)
        {
            Log(LogLevel.Trace, logStatement, args);
        }

        #endregion

        #region Common Log Methods
        /// <summary>
        /// NoInlining keeps each Log overload as its own frame on the call stack. The level is
        /// checked here so that disallowed entries never reach the writer.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void Log(LogLevel level, string logStatement)
        {
            if (LogLevelAllowsLogging(level))
            {
                LogWriter.Log(LoggerType, level, logStatement);
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public void Log(LogLevel level, string logStatement, Exception ex)
        {
            if (LogLevelAllowsLogging(level))
            {
                LogWriter.Log(LoggerType, level, logStatement, ex);
            }
        }

        /// <summary>
        /// Formatting happens only when there are arguments and the level passes, so suppressed
        /// entries cost no String.Format. With null or empty args the text is passed through
        /// unformatted, and any braces stay literal. Example: Info("{0} of {1}", 3, 5) logs "3 of
        /// 5" using the invariant culture.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void Log(LogLevel level, string logStatement, params object[] args)
        {
            if (args != null && args.Length > 0 && LogLevelAllowsLogging(level))
            {
                Log(level, String.Format(CultureInfo.InvariantCulture, logStatement, args));
            }
            else
            {
                // This branch is also reached when args exist but the level fails; the inner Log
                // checks the level again and drops the entry.
                Log(level, logStatement);
            }
        }

        /// <summary>
        /// Same as the previous overload but also carries an exception, which here comes before the
        /// format string.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void Log(LogLevel level, Exception ex, string logStatement, params object[] args)
        {
            if (args != null && args.Length > 0 && LogLevelAllowsLogging(level))
            {
                Log(level, String.Format(CultureInfo.InvariantCulture, logStatement, args), ex);
            }
            else
            {
                Log(level, logStatement, ex);
            }
        }
        #endregion
    }
}
