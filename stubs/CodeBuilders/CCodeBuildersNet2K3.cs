// Stand-in for the code builders COM component of CodeSMART 2008 for VS 2003
// (AxCsCodeBuildersNet2K3.CCodeBuildersNetClass), which can't be had; ComStandIns (stubs/ole32) creates it for
// `New CCodeBuildersNet`. Init keeps the IDE; the builders themselves are CodeBuilder's.
using System.Runtime.InteropServices;
using AxCsCodeBuildersNet2K3;

namespace CodeBuildersStandIn
{
    [Guid("9E4B2F63-D81A-4C57-A6E0-5B39F7C12D84"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CCodeBuildersNet2K3 : _CCodeBuildersNet
    {
        private CodeBuilder builder;

        public void Init(EnvDTE.DTE DTEObject, EnvDTE.AddIn AddinObject, SolvaRen.CAppSettings AppSettings_HKCU, SolvaRen.CAppSettings AppSettings_HKLM, DAO.Database DbCode, DAO.Database DbTeam, DAO.Workspace WorkspaceObject)
        {
            builder = new CodeBuilder(DTEObject);
        }

        public void NewItem(EnvDTE.CodeElement OldElement, ENewItem NewItem)
        {
            switch (NewItem)
            {
                case ENewItem.PlaintextProperty:
                    builder.NewProperty();
                    break;
                case ENewItem.PlaintextMethod:
                    builder.NewMethod();
                    break;
                case ENewItem.InsertClass:
                    builder.NewClass();
                    break;
            }
        }

        public void NewSQLLongString()
        {
            builder.NewLongString();
        }

        public void SwitchAssignmentValues()
        {
            builder.SwitchAssignmentValues();
        }
    }
}
