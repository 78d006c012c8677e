// Stand-in for the 2K5 edition's code flow explorer (ObvaVo.CCodeFlowClass), which can't be had; ComStandIns
// (stubs/ole32) creates it for `New ObvaVo.CCodeFlow` in 022's CodeFlow. It hands each call on to CodeSMART 10's
// code flow stand-in (CodeFlow.cs): the tool window "Code Flow" and the flow of the method at the caret.
using System.Runtime.InteropServices;

namespace FindRefsStandIn
{
    [Guid("48CFD47C-1BB0-4086-B34B-1EF96015482F"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CCodeFlow2K5 : ObvaVo.CCodeFlow
    {
        private readonly CCodeFlow flow = new CCodeFlow();

        public void Init(ref EnvDTE.DTE DTEObject, ref EnvDTE.AddIn AddInObject, ref CyvaTor.CAppSettings AppSettingsObject_HKCU, ref CyvaTor.CAppSettings AppSettingsObject_HKLM)
        {
            var dte = (EnvDTE80.DTE2)DTEObject;
            DraraRen.CAppSettings none = null;
            flow.Init(ref dte, ref AddInObject, ref none, ref none);
        }

        public void Create() => flow.Create();

        public EnvDTE.Window WindowObject() => flow.WindowObject();

        public void ShowWindow() => flow.ShowWindow();

        public void Shutdown() => flow.Shutdown();

        public void Parse() => flow.Parse();
    }
}
