namespace Obdedex.LogWrapper
{
    /// <summary>
    /// Larger values are more verbose; the Logger filter depends on this order, so new levels must
    /// keep it.
    /// </summary>
    public enum LogLevel
    {
        Fatal = 0,
        Error = 20,
        Warn = 300,
        Info = 4000,
        Debug = 50000,
        Trace = 600000
    }
}
