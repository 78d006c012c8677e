// Stand-in for Visual Studio's automation servers: the classes that CreateObject("VisualStudio.DTE.<version>") finds
// by their ProgId (Mono's Visual Basic runtime looks for a class with that ProgId attribute in the caller's assembly
// and the assemblies beside it), one for each version that the CommandAssist programs ask for, Visual Studio .NET
// 2002 to Visual Studio 2013. Creating one hands out the running stand-in IDE (StandInIde.Running), so that what the
// caller changes in it shows there; where none runs, one is opened over the current folder. Each class is a
// ContextBoundObject whose ProxyAttribute gives the IDE's proxy in place of a new object.
using System;
using System.Runtime.InteropServices;
using System.Runtime.Remoting.Proxies;

namespace VisualStudioStandIn
{
    [AttributeUsage(AttributeTargets.Class)]
    public sealed class RunningIdeAttribute : ProxyAttribute
    {
        public override MarshalByRefObject CreateInstance(Type serverType)
        {
            if (StandInIde.Running == null)
                StandInIde.Running = StandInIde.Open(Environment.CurrentDirectory);
            return (MarshalByRefObject)StandInIde.Running.Proxy;
        }
    }

    [RunningIde, ProgId("VisualStudio.DTE.7")]
    public sealed class AutomationServer70 : ContextBoundObject
    {
    }

    [RunningIde, ProgId("VisualStudio.DTE.7.1")]
    public sealed class AutomationServer71 : ContextBoundObject
    {
    }

    [RunningIde, ProgId("VisualStudio.DTE.8.0")]
    public sealed class AutomationServer80 : ContextBoundObject
    {
    }

    [RunningIde, ProgId("VisualStudio.DTE.9.0")]
    public sealed class AutomationServer90 : ContextBoundObject
    {
    }

    [RunningIde, ProgId("VisualStudio.DTE.10.0")]
    public sealed class AutomationServer100 : ContextBoundObject
    {
    }

    [RunningIde, ProgId("VisualStudio.DTE.11.0")]
    public sealed class AutomationServer110 : ContextBoundObject
    {
    }

    [RunningIde, ProgId("VisualStudio.DTE.12.0")]
    public sealed class AutomationServer120 : ContextBoundObject
    {
    }
}
