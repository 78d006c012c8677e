// Stand-in for the VS 2003 edition's window layouts COM component (AxCsWindowLayoutsNet2K3.CWindowLayoutsClass,
// declared in 016), which can't be had; ComStandIns (stubs/ole32) creates it for 016's `New CWindowLayoutsClass`. It
// hands on to CodeSMART 10's stand-in (CWindowLayouts.cs): the same window over the HKCU settings section WindowLayouts.
using System;
using System.Runtime.InteropServices;

namespace WindowLayoutsStandIn
{
    [Guid("A9F2CAB4-C012-4A48-B942-AEF5F3260A59"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CWindowLayouts2K3 : AxCsWindowLayoutsNet2K3._CWindowLayouts
    {
        private readonly CWindowLayouts layouts = new CWindowLayouts();

        public void Init(EnvDTE.DTE DTEObject, SolvaRen.CAppSettings AppSettings_HKCU)
        {
            layouts.Init(() => DTEObject.Windows, key =>
            {
                string section = CWindowLayouts.Section;
                object none = "";
                return Convert.ToString(AppSettings_HKCU.GetSetting(ref section, ref key, ref none));
            }, (key, value) =>
            {
                string section = CWindowLayouts.Section;
                object setting = value;
                AppSettings_HKCU.SaveSetting(ref section, ref key, ref setting);
            });
        }

        public void ShowManager()
        {
            layouts.ShowManager();
        }
    }
}
