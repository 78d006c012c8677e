// Stand-in for the XML comments preview of the VS 2003 edition (AxCsPreviewXmlNet2K3.CPreviewXMLClass, declared in
// 090), which can't be had; ComStandIns (stubs/ole32) creates it for `New CPreviewXML`. It hands its calls on to
// CodeSMART 10's stand-in (CPreviewXML.cs).
using System.Runtime.InteropServices;
using AxCsPreviewXmlNet2K3;

namespace PreviewXmlStandIn
{
    [Guid("C81F4B62-0A3D-4E97-B5C6-3F2E8D1A9B70"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CPreviewXML2K3 : _CPreviewXML
    {
        private readonly CPreviewXML preview = new CPreviewXML();

        public void Init(EnvDTE.DTE DTEObject, EnvDTE.AddIn AddInObject, SolvaRen.CAppSettings AppSettings_HKCU, SolvaRen.CAppSettings AppSettings_HKLM)
        {
            preview.Init((EnvDTE80.DTE2)DTEObject, AddInObject, null, null, null);
        }

        public EnvDTE.Window WindowObject() { return preview.WindowObject(); }

        public bool Visible { get { return preview.Visible; } }

        public void Show() { preview.Show(); }

        public void Update(object CodeElementObject) { preview.Update(CodeElementObject); }

        public void Clear() { preview.Clear(); }

        public void CodeWindowMessage(int MsgVal, int wParam, int lParam, int lplRetVal) { preview.CodeWindowMessage(MsgVal, wParam, lParam, lplRetVal); }

        public void Shutdown() { preview.Shutdown(); }
    }
}
