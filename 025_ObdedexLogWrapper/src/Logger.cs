using System;
using System.Diagnostics;
using System.Runtime.CompilerServices;

namespace Obdedex.LogWrapper
{
    /// <summary>
    /// The logger the program's classes create: named after the class that creates it, or the
    /// name or type it is given.
    /// </summary>
    public class Logger : Base.Logger
    {
        [MethodImpl(MethodImplOptions.NoInlining)]
        public Logger() : this(new StackFrame(1, false).GetMethod().DeclaringType)
        {
        }

        public Logger(string fullClassName) : base(fullClassName)
        {
        }

        public Logger(Type type) : base(type.FullName)
        {
        }

        /// <summary>
        /// Marks entering a method, at the Enter level.
        /// </summary>
        public void Enter()
        {
            Log(LogLevel.Enter, "Enter");
        }
    }
}
