// Stand-in for the 2K5 support library's registry object (CyvaTor.CRegistryClass), which can't be had;
// ComStandIns (stubs/ole32) creates it for `New CRegistryClass`. Init picks the root key, GetValue reads a value
// under it from Mono's registry (the default when the key or the value is not there), as 022's CvaEngine reads the
// IDE's own "TrackSelCtxInSlnExp" setting.
using System.Runtime.InteropServices;
using Microsoft.Win32;
using CyvaTor;

namespace SuppLibrary2K5StandIn
{
    [Guid("33B81492-0C0F-4AC3-9734-A509D33473F2"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CRegistry : _CRegistry
    {
        private RegistryKey root = Registry.CurrentUser;

        public void Init(ref ERegRoot RootKey)
        {
            switch (RootKey)
            {
                case ERegRoot.eRegRoot_HKeyClassesRoot: root = Registry.ClassesRoot; break;
                case ERegRoot.eRegRoot_HKeyLocalMachine: root = Registry.LocalMachine; break;
                case ERegRoot.eRegRoot_HKeyUsers: root = Registry.Users; break;
                case ERegRoot.eRegRoot_HKeyCurrentConfig: root = Registry.CurrentConfig; break;
                default: root = Registry.CurrentUser; break;
            }
        }

        public object GetValue(ref string KeyPath, ref string ValueName, ref object Default)
        {
            using (RegistryKey key = root.OpenSubKey(KeyPath.Trim('\\')))
                return key == null ? Default : key.GetValue(ValueName, Default);
        }
    }
}
