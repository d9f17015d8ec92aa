/*
 * Severity levels where a smaller number means more severe. A writer logs every level whose value
 * is at or below its CurrentLogLevel, and None, the largest value, is above every other level.
 */
namespace Obdedex.LogWrapper
{
    public enum LogLevel
    {
        Fatal = 0,
        Alert = 10,
        EXC = 18,
        Errors = 19,
        Error = 20,
        Warning = 299,
        Warn = 300,
        Notice = 2000,
        Action = 3000,
        MainFlow = 3500,
        UserInfo = 3998,
        Information = 3999,
        Info = 4000,
        InfoMinor = 4500,
        Gmt = 4600,
        Advanced = 45000,
        DEBUG1 = 49998,
        Debugging = 49999,
        Debug = 50000,
        Method = 55000,
        Cache = 60000,
        Verbose = 500000,
        Enter = 550000,
        AllUseFullDebugging = 599999,
        Trace = 600000,
        None = 700000
    }
}
