/*
 * Sink that receives each finished debug-output line as one string.
 */
namespace Obdedex.LogWrapper
{
    public interface IWriteATextLine
    {
        void WriteLine(string text);
    }
}
