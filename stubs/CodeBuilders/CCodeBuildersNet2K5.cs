// Stand-in for the code builders COM component of CodeSMART 2008 for VS 2005/2008
// (AxCsCodeBuildersNet2K5.CCodeBuildersNetClass), which can't be had; ComStandIns (stubs/ole32) creates it for
// `new CCodeBuildersNetClass()`. Init keeps the IDE; the builders themselves are CodeBuilder's.
using System.Runtime.InteropServices;
using AxCsCodeBuildersNet2K5;

namespace CodeBuildersStandIn
{
    [Guid("C2E94A17-8B5F-4D63-A0E8-71F3B9D4C526"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CCodeBuildersNet2K5 : _CCodeBuildersNet
    {
        private CodeBuilder builder;

        public void Init(ref EnvDTE.DTE DTEObject, ref EnvDTE.AddIn AddinObject, ref CyvaTor.CAppSettings AppSettings_HKCU, ref CyvaTor.CAppSettings AppSettings_HKLM, ref DAO.Database DbCode, ref DAO.Database DbTeam, ref DAO.Workspace WorkspaceObject)
        {
            builder = new CodeBuilder(DTEObject);
        }

        public void NewItem(EnvDTE.CodeElement OldElement, ENewItem NewItem)
        {
            switch (NewItem)
            {
                case ENewItem.AddProperty:
                    builder.NewProperty();
                    break;
                case ENewItem.AddMethod:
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
