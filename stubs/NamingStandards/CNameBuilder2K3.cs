// Stand-in for the VS 2003 edition's naming standards COM component (AxCsNamingStandardsNet2K3.CNameBuilderClass),
// which can't be had; ComStandIns (stubs/ole32) creates it for `new CNameBuilderClass()`. It hands every call on to
// the 2K5 component's stand-in (CNameBuilder.cs), whose standards.txt it shares: the settings objects are not read.
using System.Runtime.InteropServices;
using AxCsNamingStandardsNet2K3;
using SyvoRix.CodeSMART2008_2K3.Standards;

namespace NamingStandardsStandIn
{
    [Guid("94337E08-86BC-4C39-ACF3-5AA922297AAE"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CNameBuilder2K3 : _CNameBuilder
    {
        private readonly CNameBuilder builder = new CNameBuilder();

        public void Init(ref EnvDTE.DTE DteObject, ref EnvDTE.AddIn AddinObject, ref SolvaRen.CAppSettings AppSettingsObject_HKCU, ref SolvaRen.CAppSettings AppSettingsObject_HKLM, ref DAO.Database DbCode, ref DAO.Database DbTeam, ref DAO.Workspace WorkspaceObject)
        {
            builder.Init(DteObject, AddinObject, null, null, DbCode, DbTeam, WorkspaceObject);
        }

        public string GetStdControlName(string SignificantText, string ControlTypeFulName, SolvaRen.EFileType CurrentLanguage)
        {
            return builder.GetStdControlName(SignificantText, ControlTypeFulName, (CyvaTor.EFileType)CurrentLanguage);
        }

        public string GetStdVariableName(string VariableName, string VariableTypeFullName, ref short VarPosition, SolvaRen.EFileType CurrentLanguage)
        {
            return builder.GetStdVariableName(VariableName, VariableTypeFullName, VarPosition, (CyvaTor.EFileType)CurrentLanguage);
        }

        public string GetStdArgumentName(string ArgumentName, string ArgumentTypeFullName, SolvaRen.EFileType CurrentLanguage)
        {
            return builder.GetStdArgumentName(ArgumentName, ArgumentTypeFullName, (CyvaTor.EFileType)CurrentLanguage);
        }

        public string GetStdClassName(string SignificantText, ClassKind AClassKind)
        {
            return builder.GetStdClassName(SignificantText, (int)AClassKind);
        }

        public bool ConformsToStandards(string Name, ElementKind AnElementKind)
        {
            return builder.ConformsToStandards(Name, (int)AnElementKind);
        }

        public void Customize()
        {
            builder.Customize();
        }
    }
}
