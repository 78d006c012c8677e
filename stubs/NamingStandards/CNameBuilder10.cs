// Stand-in for the naming standards COM component (AxCsNamingStandardsNet10.CNameBuilderClass), which can't be
// had; ComStandIns (stubs/ole32) creates it for `new CNameBuilder()` (the 2K5 edition's component stands in
// CNameBuilder.cs). The component's own rules (prefixes by type, kept in the code databases) are not known here:
// it applies none, so a name follows the standards when it is a valid identifier, and the name asked for comes back
// made into one (characters that can't stand in an identifier dropped, a leading digit preceded by '_').
// Customize opens the 2K5 stand-in's window of control prefixes (CNameBuilder.cs).
using System.Linq;
using System.Runtime.InteropServices;
using AxCsNamingStandardsNet10;
using DraraRen;

namespace NamingStandardsStandIn
{
    [Guid("E3A41F5C-82B7-4D09-9C6E-7F1B2A58D360"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CNameBuilder10 : _CNameBuilder
    {
        public void Init(EnvDTE80.DTE2 DTEObject, EnvDTE.AddIn AddinObject, CAppSettings AppSettings_HKCU, CAppSettings AppSettings_HKLM, DAO.Database DbCode, DAO.Database DbTeam, DAO.Workspace Workspace)
        {
        }

        public void Customize()
        {
            var builder = new CNameBuilder();
            builder.Init(null, null, null, null, null, null, null);
            builder.Customize();
        }

        public string GetStdVariableName(string VariableName, string VariableTypeFullName, short VarPosition, EFileType CurrentLanguage)
        {
            return Identifier(VariableName);
        }

        public string GetStdArgumentName(string ArgumentName, string ArgumentTypeFullName, EFileType CurrentLanguage)
        {
            return Identifier(ArgumentName);
        }

        public string GetStdControlName(string SignificantText, string ControlTypeFullName, EFileType CurrentLanguage)
        {
            return Identifier(SignificantText);
        }

        private static string Identifier(string text)
        {
            string name = new string((text ?? "").Where(c => char.IsLetterOrDigit(c) || c == '_').ToArray());
            return name.Length > 0 && char.IsDigit(name[0]) ? "_" + name : name;
        }
    }
}
