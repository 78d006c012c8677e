// Stand-in for CodeSMART 10's code flow explorer (SynoLia.CCodeFlowClass), which can't be had; ComStandIns
// (stubs/ole32) creates it for `New CCodeFlowClass` in 049's CodeFlow. Create makes the tool window "Code Flow";
// Parse shows in it the flow of the method at the caret of the active document: the method, under it each of its
// flow statements (If, Else, Select/switch, Case, loops, Try, Catch, Finally, Return, Exit, Throw, GoTo, break,
// continue), nested by their indentation, each with its line.
using System;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using EnvDTE;
using SynoLia;

namespace FindRefsStandIn
{
    [Guid("6D064E12-EADC-44B8-91BF-3AF1E1381D28"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CCodeFlow : _CCodeFlow
    {
        private static readonly Regex FlowStatement = new Regex(@"^(#?(If|ElseIf|Else|Select|Case|For|ForEach|Do|While|Loop|Try|Catch|Finally|Return|Exit|Throw|GoTo|Using|SyncLock|With|switch|default|foreach|break|continue|goto|lock|using)\b)", RegexOptions.IgnoreCase);

        private EnvDTE80.DTE2 dte;
        private EnvDTE.AddIn addIn;
        private Window window;
        private TreeView tree;

        public void Init(ref EnvDTE80.DTE2 DTEObject, ref EnvDTE.AddIn AddInObject, ref DraraRen.CAppSettings AppSettingsObject_HKCU, ref DraraRen.CAppSettings AppSettingsObject_HKLM)
        {
            dte = DTEObject;
            addIn = AddInObject;
        }

        public void Create()
        {
            object control = null;
            window = ((EnvDTE80.Windows2)dte.Windows).CreateToolWindow2(addIn, typeof(CodeFlowPane).Assembly.Location, typeof(CodeFlowPane).FullName, "Code Flow", "{5B8C2F0D-7A0E-4E3B-9C61-2F4D8A1E6B37}", ref control);
            tree = ((CodeFlowPane)control).Tree;
        }

        public Window WindowObject() => window;

        public void ShowWindow()
        {
            window.Visible = true;
        }

        public void Shutdown()
        {
            window?.Close(vsSaveChanges.vsSaveChangesNo);
            window = null;
        }

        public void Parse()
        {
            tree.Nodes.Clear();
            var selection = (TextSelection)dte.ActiveDocument.Selection;
            CodeElement method;
            try
            {
                method = selection.ActivePoint.get_CodeElement(vsCMElement.vsCMElementFunction);
            }
            catch (Exception)
            {
                method = null;
            }
            if (method == null)
            {
                dte.StatusBar.Text = "Code Flow: there is no method at the caret.";
                return;
            }
            var root = tree.Nodes.Add(method.Name);
            int first = method.StartPoint.Line;
            string[] lines = method.StartPoint.CreateEditPoint().GetText(method.EndPoint).Replace("\r\n", "\n").Split('\n');
            var open = new System.Collections.Generic.List<Tuple<int, TreeNode>>();
            for (int i = 1; i < lines.Length - 1; i++)
            {
                string code = lines[i].Trim();
                if (!FlowStatement.IsMatch(code))
                    continue;
                int indent = lines[i].Length - lines[i].TrimStart().Length;
                open.RemoveAll(o => o.Item1 >= indent);
                var parent = open.Count > 0 ? open[open.Count - 1].Item2 : root;
                var node = parent.Nodes.Add((first + i) + ": " + code);
                node.Tag = first + i;
                open.Add(Tuple.Create(indent, node));
            }
            root.ExpandAll();
        }
    }

    /// <summary>The code flow's tool window: the tree of the method's flow statements.</summary>
    public sealed class CodeFlowPane : UserControl
    {
        public readonly TreeView Tree = new TreeView { Name = "tvwFlow", Dock = DockStyle.Fill };

        public CodeFlowPane()
        {
            Controls.Add(Tree);
        }
    }
}
