// Stand-in for Visual Studio's web site project interop (VsWebSite.Interop), which no package registry serves:
// only the types that the add-ins name. A web site project item's Object is one of these; the GUID is new.
using System.Runtime.InteropServices;

namespace VsWebSite
{
    [ComImport, Guid("1C391CEA-5AE2-4411-8E1C-B02BB42950FA"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface VSWebProjectItem
    {
    }
}
