// Stand-ins for the support library's code editing helpers (DraraRen), which can't be had; ComStandIns
// (stubs/ole32) creates them for `New CUndoContext`, `New COpenDocuments`, `New CParamParser`,
// `New COutputPane` and `New CProjectItem`. The undo context wraps the IDE's own; the open documents list
// keeps the project items a bulk run changed; the parameter parser fills a template's {Name} parameters
// for a member (solution, project, document, class and member names, computer and user names, date and
// time); the output pane writes to the IDE's "CodeSMART" output pane. Members that no job calls throw
// NotImplementedException.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using DraraRen;
using EnvDTE;

namespace DraraRenStandIn
{
    [Guid("C9C8C752-08D0-4ECA-9B50-02030237C9DF"), ClassInterface(ClassInterfaceType.None)]
    public sealed class UndoContext : _CUndoContext
    {
        private EnvDTE80.DTE2 dte;
        private bool opened;

        public void Init(ref EnvDTE80.DTE2 dteMain)
        {
            dte = dteMain;
        }

        public void OpenContext(ref string Name, ref bool Strict)
        {
            // An undo context already open (one of the IDE's own) takes the edits in.
            if (dte.UndoContext.IsOpen)
                return;
            dte.UndoContext.Open(Name ?? "", Strict);
            opened = true;
        }

        public void SetAborted()
        {
            if (opened)
                dte.UndoContext.SetAborted();
        }

        public void CloseContext()
        {
            if (opened)
                dte.UndoContext.Close();
            opened = false;
        }

        public bool IsOpen
        {
            get { return opened; }
        }
    }

    [Guid("8F61EF02-E2E6-4853-9F62-7CEAE112C832"), ClassInterface(ClassInterfaceType.None)]
    public sealed class OpenDocuments : _COpenDocuments
    {
        private readonly List<ProjectItem> items = new List<ProjectItem>();
        private readonly List<object> keys = new List<object>();

        public void Add(ref ProjectItem Item, ref object Key)
        {
            items.Add(Item);
            keys.Add(Key is string ? Key : null);
        }

        public void Remove(ref object Index)
        {
            int i = Find(Index);
            items.RemoveAt(i);
            keys.RemoveAt(i);
        }

        public ProjectItem Item(ref object Index)
        {
            return items[Find(Index)];
        }

        public void Clear()
        {
            items.Clear();
            keys.Clear();
        }

        public IEnumerator GetEnumerator()
        {
            return items.GetEnumerator();
        }

        /// <summary>Saves the documents of the listed items, which a bulk run changed and left open.</summary>
        public void Show(ref string OperationName)
        {
            foreach (ProjectItem item in items)
            {
                if (item.Document != null && !item.Document.Saved)
                    item.Document.Save();
            }
        }

        public int Count
        {
            get { return items.Count; }
        }

        // A key, or a position counted from 1 as in a VB collection.
        private int Find(object index)
        {
            int i = index is string ? keys.IndexOf(index) : Convert.ToInt32(index) - 1;
            if (i < 0 || i >= items.Count)
                throw new ArgumentException("Invalid procedure call or argument");
            return i;
        }
    }

    [Guid("B86CACF9-D93C-4CAD-BC85-95D4AAA706D1"), ClassInterface(ClassInterfaceType.None)]
    public sealed class ParamParser : _CParamParser
    {
        private EnvDTE80.DTE2 dte;

        public void Init(ref EnvDTE80.DTE2 dteX)
        {
            dte = dteX;
        }

        /// <summary>
        /// The code with the member's parameters filled in, laid out as lines for insertion: each one ends in a
        /// line break.
        /// </summary>
        public string ParseCodeFunction(ref string Code, ref CodeFunction cfX, ref bool bIgnorePrompt, ref bool bIgnoreCodeReposition)
        {
            CodeElement member = (CodeElement)cfX;
            object parent = cfX.Parent;
            string className = parent is CodeElement ? ((CodeElement)parent).Name : "";
            string code = Parse(Code ?? "", member.ProjectItem, className, member.Name).Replace("\r\n", "\n").TrimEnd('\n');
            return code.Length == 0 ? "" : code.Replace("\n", "\r\n") + "\r\n";
        }

        /// <summary>
        /// Fills the parameters a template names: {SolutionName}, {ProjectName}, {DocumentName}, {ClassName},
        /// {MemberName}, {ComputerName}, {UserName}, {Date} and {Time}; other text stays as it is.
        /// </summary>
        public string Parse(string code, ProjectItem item, string className, string memberName)
        {
            return code
                .Replace("{SolutionName}", System.IO.Path.GetFileNameWithoutExtension(dte.Solution.FullName))
                .Replace("{ProjectName}", item == null ? "" : item.ContainingProject.Name)
                .Replace("{DocumentName}", item == null ? "" : item.Name)
                .Replace("{ClassName}", className)
                .Replace("{MemberName}", memberName)
                .Replace("{ComputerName}", Environment.MachineName)
                .Replace("{UserName}", Environment.UserName)
                .Replace("{Date}", DateTime.Now.ToShortDateString())
                .Replace("{Time}", DateTime.Now.ToShortTimeString());
        }

        public void Init2(EnvDTE80.DTE2 dteX, CCodeEngine oCodeEngine) { dte = dteX; }

        public string GetMemberName(ref CodeElement celX) { return celX.Name; }

        public string GetComputerName() { return Environment.MachineName; }

        public string GetUserName() { return Environment.UserName; }

        public string GetCurrentDate() { return DateTime.Now.ToShortDateString(); }

        public string GetCurrentTime() { return DateTime.Now.ToShortTimeString(); }

        /// <summary>The code with the document's parameters filled in (no class or member: those stay as they are).</summary>
        public string ParseInDocument(ref string Code, ref TextDocument TextDoc, ref bool bIgnorePrompt, ref bool bIgnoreCodeReposition)
        {
            Document document = TextDoc.Parent;
            return Parse(Code, document.ProjectItem, "{ClassName}", "{MemberName}").Replace("{DocumentName}", document.Name);
        }

        void _CParamParser.GetActiveMemberNameAndType(ref string MemberName, ref string MemberType) { throw new NotImplementedException(); }
        void _CParamParser.GetActiveMemberInfo(ref string MemberName, ref string MemberType, ref string ReturnType, ref string Scope) { throw new NotImplementedException(); }
        string _CParamParser.GetClassName() { throw new NotImplementedException(); }
        string _CParamParser.GetDocumentName() { throw new NotImplementedException(); }
        string _CParamParser.GetMemberType(ref CodeElement celX) { throw new NotImplementedException(); }
        string _CParamParser.GetProjectName() { throw new NotImplementedException(); }
        string _CParamParser.GetSolutionName() { throw new NotImplementedException(); }
        string _CParamParser.GetMemberReturnType(ref CodeElement celX) { throw new NotImplementedException(); }
        string _CParamParser.GetMemberScope(ref CodeElement celX) { throw new NotImplementedException(); }
    }

    [Guid("790D0AF5-C4D6-498E-BDB4-655588453FCB"), ClassInterface(ClassInterfaceType.None)]
    public sealed class OutputPane : _COutputPane
    {
        private OutputWindowPane pane;

        public void Init(ref EnvDTE80.DTE2 DTEObject)
        {
            OutputWindowPanes panes = DTEObject.ToolWindows.OutputWindow.OutputWindowPanes;
            foreach (OutputWindowPane existing in panes)
            {
                if (existing.Name == "CodeSMART")
                    pane = existing;
            }
            if (pane == null)
                pane = panes.Add("CodeSMART");
        }

        public void Activate()
        {
            pane.Activate();
        }

        public void AddLine(ref string sText, ref bool DontActivate)
        {
            pane.OutputString(sText + Environment.NewLine);
            if (!DontActivate)
                pane.Activate();
        }

        public void AddTitle(ref string sText, ref bool DontActivate)
        {
            string title = "------ " + sText + " ------";
            AddLine(ref title, ref DontActivate);
        }

        public void AddSpace(ref bool DontActivate)
        {
            string empty = "";
            AddLine(ref empty, ref DontActivate);
        }
    }

    [Guid("17E7228F-6C94-4C5F-B4B0-9FC38A5F9900"), ClassInterface(ClassInterfaceType.None)]
    public sealed class ProjectItemCheck : _CProjectItem
    {
        /// <summary>
        /// True for an item that code tools leave alone: one that isn't a VB or C# code file (designer and
        /// generated files included).
        /// </summary>
        public bool IsExceptedProjectItem(ref ProjectItem piX, ref DraraRen.CAppSettings oApp)
        {
            string name = piX.Name ?? "";
            bool code = name.EndsWith(".vb", StringComparison.OrdinalIgnoreCase) || name.EndsWith(".cs", StringComparison.OrdinalIgnoreCase);
            return !code || name.IndexOf(".Designer.", StringComparison.OrdinalIgnoreCase) >= 0;
        }
    }
}
