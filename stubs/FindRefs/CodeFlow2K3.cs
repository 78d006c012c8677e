// Stand-in for CodeSMART 2008's (VS 2003) code flow explorer (DalroTo.CCodeFlowClass), which can't be had;
// ComStandIns (stubs/ole32) creates it for `New DalroTo.CCodeFlowClass` in 016's CodeFlow. It hands each call on to
// CodeSMART 10's code flow stand-in (CodeFlow.cs): the tool window "Code Flow" and the flow of the method at the caret.
using System.Runtime.InteropServices;

namespace FindRefsStandIn
{
    [Guid("485D7B72-6219-45B6-A4B1-2FA29D4B89F6"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CCodeFlow2K3 : DalroTo.CCodeFlow
    {
        private readonly CCodeFlow flow = new CCodeFlow();

        public void Init(ref EnvDTE.DTE DTEObject, ref EnvDTE.AddIn AddInObject, ref SolvaRen.CAppSettings AppSettingsObject_HKCU, ref SolvaRen.CAppSettings AppSettingsObject_HKLM)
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
