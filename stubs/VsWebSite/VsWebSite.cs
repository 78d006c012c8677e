// Stand-in for the interop declarations of Visual Studio's web site projects (VsWebSite.Interop), which no
// served package holds: only the members that the code builders call (a web site project's assembly
// references and their strong names), and the item type the code builders and the code analyzer test a project
// item's Object against. The GUIDs are new.
using System.Collections;
using System.Runtime.InteropServices;

namespace VsWebSite
{
    [ComImport, Guid("0E1F7C3A-6B52-4A8D-9E47-2C5D8B1F6A93"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface VSWebSite
    {
        [DispId(1)]
        AssemblyReferences References { get; }
    }

    [ComImport, Guid("9A4C2E71-3F8B-4D56-B0E2-7D1A6C5F3B48"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface AssemblyReferences : IEnumerable
    {
        [DispId(-4)]
        new IEnumerator GetEnumerator();
    }

    [ComImport, Guid("C72B5D18-4E6A-49F3-8A1C-5B3E9D207F64"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface AssemblyReference
    {
        [DispId(1)]
        string StrongName { get; }
    }

    [ComImport, Guid("5B8E2D47-1C93-4A6F-8E25-9D4B7A3C1F60"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface VSWebProjectItem
    {
    }
}
