/*
 * Debug-output factory whose writers are LogWriterDebugOutput instances; the base class caches
 * them by name and gives them all the same output.
 */
namespace Obdedex.LogWrapper
{
    public class LogWriterDebugOutputFactory : LogWriterDebugOutputFactoryBase
    {
        public LogWriterDebugOutputFactory(IWriteATextLine output)
            : base(CreateLogWriter, output)
        { }

        /// <summary>
        /// Static so it can be passed to the base constructor as a delegate.
        /// </summary>
        private static LogWriterDebugOutput CreateLogWriter(string loggerName, IWriteATextLine output)
        {
            return new LogWriterDebugOutput(loggerName, output);
        }
    }
}
