/*
 * Builds a one-line text of the current call stack, starting at the caller of GetStackTrace and
 * ending before the first mscorlib.dll frame, with frames from other modules prefixed by their
 * module name.
 */
using System.Collections.Generic;
using System.Diagnostics;
using StackFrame = System.Diagnostics.StackFrame;
using EnvDTE;
using Microsoft.VisualStudio.Shell.Interop;
using Microsoft.VisualStudio.TextManager.Interop;

namespace SyvoRix.CodeSMART10.VtenGoodies
{
    public static class Utility
    {
        public static string  GetStackTrace()
        {
            string       stack_trace = "Call Stack: ";
            StackTrace   stack_obj = new StackTrace();
            // Frame 0 is GetStackTrace itself, so frame 1 is its caller; that caller's module
            // decides which frames need qualifying.
            string       calling_module = stack_obj.GetFrame(1).GetMethod().Module.Name;

            // Loop through the call stack...
            for (int frame_num = 1; frame_num < stack_obj.FrameCount; ++frame_num)
            {
                StackFrame      current_frame = stack_obj.GetFrame(frame_num);
                string          mod = current_frame.GetMethod().Module.Name;

                // Leave once we see .NET code start to appear...
                if (mod == "mscorlib.dll")
                    break;

                // Puts " <= " before every frame after the first, giving for example "Call Stack:
                // Save <= Main".
                if (frame_num > 1)
                    stack_trace += " <= ";

                // Qualify any non-local calls...
                if (mod != calling_module)
                    stack_trace += mod + ".";

                // Adds only the method name, without the type or the parameters.
                stack_trace += current_frame.GetMethod().Name;
            }

            return stack_trace;
        }
    }
}
