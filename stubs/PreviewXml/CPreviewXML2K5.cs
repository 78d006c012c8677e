// Stand-in for the XML comments preview of the 2K5 edition (AxCsPreviewXmlNet2K5.CPreviewXMLClass, declared in 048),
// which can't be had; ComStandIns (stubs/ole32) creates it for `New CPreviewXML`. It hands its calls on to CodeSMART
// 10's stand-in (CPreviewXML.cs).
using System.Runtime.InteropServices;
using AxCsPreviewXmlNet2K5;

namespace PreviewXmlStandIn
{
    [Guid("8928AF9F-3B5C-493D-8077-344619BF8A14"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CPreviewXML2K5 : _CPreviewXML
    {
        private readonly CPreviewXML preview = new CPreviewXML();

        public void Init(EnvDTE.DTE DTEObject, EnvDTE.AddIn AddInObject, CyvaTor.CAppSettings AppSettings_HKCU, CyvaTor.CAppSettings AppSettings_HKLM, CyvaTor.CCodeEngine CodeEngineObject)
        {
            preview.Init((EnvDTE80.DTE2)DTEObject, AddInObject, null, null, null);
        }

        public EnvDTE.Window WindowObject() => preview.WindowObject();
        public bool Visible => preview.Visible;
        public void Show() => preview.Show();
        public void Update(object CodeElementObject) => preview.Update(CodeElementObject);
        public void Clear() => preview.Clear();
        public void CodeWindowMessage(int MsgVal, int wParam, int lParam, int lplRetVal) => preview.CodeWindowMessage(MsgVal, wParam, lParam, lplRetVal);
        public void Shutdown() => preview.Shutdown();
    }
}
