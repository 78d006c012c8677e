// Stand-in for the naming standards COM component (AxCsNamingStandardsNet10.CNameBuilderClass), which can't be
// had; ComStandIns (stubs/ole32) creates it for `new CNameBuilder()`. It hands every call on to the 2K5 component's
// stand-in (CNameBuilder.cs), whose standards.txt it shares: the settings and databases given to Init are not read.
using System.Runtime.InteropServices;
using AxCsNamingStandardsNet10;
using DraraRen;

namespace NamingStandardsStandIn
{
    [Guid("E3A41F5C-82B7-4D09-9C6E-7F1B2A58D360"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CNameBuilder10 : _CNameBuilder
    {
        private readonly CNameBuilder builder = new CNameBuilder();

        public CNameBuilder10()
        {
            builder.Init(null, null, null, null, null, null, null);
        }

        public void Init(EnvDTE80.DTE2 DTEObject, EnvDTE.AddIn AddinObject, CAppSettings AppSettings_HKCU, CAppSettings AppSettings_HKLM, DAO.Database DbCode, DAO.Database DbTeam, DAO.Workspace Workspace)
        {
        }

        public void Customize()
        {
            builder.Customize();
        }

        public string GetStdVariableName(string VariableName, string VariableTypeFullName, short VarPosition, EFileType CurrentLanguage)
        {
            return builder.GetStdVariableName(VariableName, VariableTypeFullName, VarPosition, (CyvaTor.EFileType)CurrentLanguage);
        }

        public string GetStdArgumentName(string ArgumentName, string ArgumentTypeFullName, EFileType CurrentLanguage)
        {
            return builder.GetStdArgumentName(ArgumentName, ArgumentTypeFullName, (CyvaTor.EFileType)CurrentLanguage);
        }

        public string GetStdControlName(string SignificantText, string ControlTypeFullName, EFileType CurrentLanguage)
        {
            return builder.GetStdControlName(SignificantText, ControlTypeFullName, (CyvaTor.EFileType)CurrentLanguage);
        }
    }
}
