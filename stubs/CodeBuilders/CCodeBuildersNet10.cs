// Stand-in for the code builders COM component of CodeSMART 10 (AxCsCodeBuildersNet10.CCodeBuildersNetClass), which
// can't be had; ComStandIns (stubs/ole32) creates it for `new CCodeBuildersNetClass()`. Init keeps the IDE; the
// builders themselves are CodeBuilder's.
using System.Runtime.InteropServices;
using AxCsCodeBuildersNet10;

namespace CodeBuildersStandIn
{
    [Guid("0AEDB0CD-8A62-4569-8F23-7C98F957F4B3"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CCodeBuildersNet10 : _CCodeBuildersNet
    {
        private CodeBuilder builder;

        public void Init(ref EnvDTE80.DTE2 DTEObject, ref EnvDTE.AddIn AddinObject, ref DraraRen.CAppSettings AppSettings_HKCU, ref DraraRen.CAppSettings AppSettings_HKLM, ref DAO.Database DbCode, ref DAO.Database DbTeam, ref DAO.Workspace WorkspaceObject)
        {
            builder = new CodeBuilder(DTEObject);
        }

        public void NewItem(ref EnvDTE.CodeElement OldElement, ref ENewItem NewItem)
        {
            switch (NewItem)
            {
                case ENewItem.IsProperty:
                    builder.NewProperty();
                    break;
                case ENewItem.IsMethod:
                    builder.NewMethod();
                    break;
                case ENewItem.IsClass:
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
