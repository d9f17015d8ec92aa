/*
 * Names the code that called a wrapper type by finding the outermost stack frame declared by that
 * type and reading the frame just beyond it.
 */
using System;
using System.Diagnostics;
using System.Reflection;

namespace Obdedex.LogWrapper
{
	public class LogWriterDebugOutput : LogWriterDebugOutputBase
	{
		public LogWriterDebugOutput(string loggerName, IWriteATextLine output)
			: base(loggerName, output)
		{
		}

		protected override string GetMethodName(Type wrapperType)
		{
			// Built here so its indices match the StackFrame below; adding one steps past the
			// wrapper frame to its caller.
			int frameCountToWrapper = GetFrameCountThatIsType(wrapperType, new StackTrace());

			var frame = new StackFrame(frameCountToWrapper + 1);
			var methodbase = frame.GetMethod();
			return methodbase.DeclaringType.FullName + "." + methodbase.Name;
		}


		private static int GetFrameCountThatIsType(Type wrapperType, StackTrace trace)
		{
			StackFrame[] stack = trace.GetFrames();
			var result = 0;
			for (int i = 0; i <= (stack.Length - 1); i++)
			{
				// Later matches overwrite earlier ones, so the highest index wins; with no match
				// the result stays 0.
				if (stack[i].GetMethod().DeclaringType == wrapperType)
					result = i;
			}
			return result;

		}
	}
}
