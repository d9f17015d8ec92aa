/*
 * Creates the log writer to use for a given logger name.
 */
namespace Obdedex.LogWrapper
{
    public interface ICanBuildALogWriter
    {
        IWriteLogs GetLogWriter(string loggerName);
    }
}
