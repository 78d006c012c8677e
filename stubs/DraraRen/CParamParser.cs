// Stand-in for the code parameter parser of the product's support COM library (DraraRen.CParamParserClass), which
// can't be had; ComStandIns (stubs/ole32) creates it for `new CParamParserClass()`. It gives the machine's and the
// user's names and today's date and time, and fills those and the solution, project and document names into a code
// text ({SolutionName}, {ProjectName}, {DocumentName}, {ComputerName}, {UserName}, {Date}, {Time}). It asks for no
// {Prompt} and knows no code model: the members that nothing calls throw.
using System;
using System.IO;
using System.Runtime.InteropServices;
using DraraRen;

namespace DraraRenStandIn
{
    [Guid("B86CACF9-D93C-4CAD-BC85-95D4AAA706D1"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CParamParser : _CParamParser
    {
        private EnvDTE80.DTE2 dte;

        public void Init(ref EnvDTE80.DTE2 dteX) { dte = dteX; }

        public void Init2(EnvDTE80.DTE2 dteX, CCodeEngine oCodeEngine) { dte = dteX; }

        public string GetComputerName() { return Environment.MachineName; }

        public string GetUserName() { return Environment.UserName; }

        public string GetCurrentDate() { return DateTime.Now.ToShortDateString(); }

        public string GetCurrentTime() { return DateTime.Now.ToShortTimeString(); }

        public string ParseInDocument(ref string Code, ref EnvDTE.TextDocument TextDoc, ref bool bIgnorePrompt, ref bool bIgnoreCodeReposition)
        {
            EnvDTE.Document document = TextDoc.Parent;
            EnvDTE.ProjectItem item = document.ProjectItem;
            return Code.Replace("{SolutionName}", Path.GetFileNameWithoutExtension(dte.Solution.FullName))
                .Replace("{ProjectName}", item == null ? "" : item.ContainingProject.Name)
                .Replace("{DocumentName}", document.Name)
                .Replace("{ComputerName}", GetComputerName())
                .Replace("{UserName}", GetUserName())
                .Replace("{Date}", GetCurrentDate())
                .Replace("{Time}", GetCurrentTime());
        }

        public void GetActiveMemberNameAndType(ref string MemberName, ref string MemberType) { throw new NotImplementedException(); }
        public void GetActiveMemberInfo(ref string MemberName, ref string MemberType, ref string ReturnType, ref string Scope) { throw new NotImplementedException(); }
        public string GetClassName() { throw new NotImplementedException(); }
        public string GetDocumentName() { throw new NotImplementedException(); }
        public string GetMemberName(ref EnvDTE.CodeElement celX) { throw new NotImplementedException(); }
        public string GetMemberType(ref EnvDTE.CodeElement celX) { throw new NotImplementedException(); }
        public string GetProjectName() { throw new NotImplementedException(); }
        public string GetSolutionName() { throw new NotImplementedException(); }
        public string ParseCodeFunction(ref string Code, ref EnvDTE.CodeFunction cfX, ref bool bIgnorePrompt, ref bool bIgnoreCodeReposition) { throw new NotImplementedException(); }
        public string GetMemberReturnType(ref EnvDTE.CodeElement celX) { throw new NotImplementedException(); }
        public string GetMemberScope(ref EnvDTE.CodeElement celX) { throw new NotImplementedException(); }
    }
}
