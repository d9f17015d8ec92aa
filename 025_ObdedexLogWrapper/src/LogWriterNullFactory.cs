/*
 * Returns a new LogWriterNull on every call; nothing is cached.
 */
namespace Obdedex.LogWrapper
{
    public class LogWriterNullFactory : ICanBuildALogWriter
    {
        public IWriteLogs GetLogWriter(string loggerName)
        {
            return new LogWriterNull(loggerName);
        }
    }
}
