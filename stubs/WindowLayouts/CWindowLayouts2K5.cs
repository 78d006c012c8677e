// Stand-in for the 2K5 edition's window layouts COM component (AxCsWindowLayoutsNet2K5.CWindowLayoutsClass, declared
// in 022), which can't be had; ComStandIns (stubs/ole32) creates it for 022's `New CWindowLayoutsClass`. It hands on
// to CodeSMART 10's stand-in (CWindowLayouts.cs): the same window over the HKCU settings section WindowLayouts.
using System;
using System.Runtime.InteropServices;

namespace WindowLayoutsStandIn
{
    [Guid("4530C112-C76B-4D99-9FCA-43E0200E8EBC"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CWindowLayouts2K5 : AxCsWindowLayoutsNet2K5._CWindowLayouts
    {
        private readonly CWindowLayouts layouts = new CWindowLayouts();

        public void Init(EnvDTE.DTE DTEObject, CyvaTor.CAppSettings AppSettings_HKCU)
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
