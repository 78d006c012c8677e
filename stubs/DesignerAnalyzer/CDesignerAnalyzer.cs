// Stand-in for the designer analyzer COM component of CodeSMART 10 (EvriVel.CDesignerAnalyzerClass), which can't be
// had; ComStandIns (stubs/ole32) creates it for `new CDesignerAnalyzerClass()`. Its results pane is a tool window
// listing the problems that ProblemFound reports (ResultsPane); GetOption is a plain options window (OptionsWindow)
// that saves the scope and the rules switched on to the settings section that the analyzer reads. Browse in code
// (the command or a double click on a row) asks the add-in, through BrowseInCodeAsked, to show the row's control;
// a right click asks for the pane's menu through MenuPopupAsked, with the hit column's tag. The grid's own commands
// (sorting, fields, grouping, files, printing) are the shared ResultGrid's (stubs/ResultPane).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using EvriVel;
using ResultPaneStandIn;

namespace DesignerAnalyzerStandIn
{
    [Guid("5D38EBD9-F11F-4B72-9CDA-6DBDBAED903E"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CDesignerAnalyzer : _CDesignerAnalyzer, __CDesignerAnalyzer_Event
    {
        private const short BrowseInCode = 1, NewSearch = 3, Clear = 5, Hide = 13;

        private EnvDTE80.DTE2 dte;
        private Func<string, string, object, object> getSetting;
        private Action<string, string, object> saveSetting;
        private EnvDTE.Window window;
        private ResultsPane pane;

        public event __CDesignerAnalyzer_MenuPopupAskedEventHandler MenuPopupAsked;
        public event __CDesignerAnalyzer_BrowseInCodeAskedEventHandler BrowseInCodeAsked;
        public event __CDesignerAnalyzer_OperationAskedEventHandler OperationAsked;
        public event __CDesignerAnalyzer_BrowseInCodeDiffSizeEventHandler BrowseInCodeDiffSize;

        public void Init(EnvDTE80.DTE2 DTEObject, EnvDTE.AddIn AddInObject, DraraRen.CAppSettings AppSettingsObject_HKCU, DraraRen.CAppSettings AppSettingsObject_HKLM, DAO.Workspace WorkspaceObject, DAO.Database dbTeam, bool EmptyGrid)
        {
            Open(DTEObject, AddInObject, (section, key, byDefault) => AppSettingsObject_HKCU.GetSetting(ref section, ref key, ref byDefault),
                (section, key, value) => AppSettingsObject_HKCU.SaveSetting(ref section, ref key, ref value));
        }

        /// <summary>
        /// Makes the results pane; the options window reads and saves its settings through the two functions.
        /// </summary>
        internal void Open(EnvDTE80.DTE2 DTEObject, EnvDTE.AddIn AddInObject, Func<string, string, object, object> getSetting, Action<string, string, object> saveSetting)
        {
            dte = DTEObject;
            this.getSetting = getSetting;
            this.saveSetting = saveSetting;
            object control = null;
            window = ((EnvDTE80.Windows2)dte.Windows).CreateToolWindow2(AddInObject, typeof(ResultsPane).Assembly.Location, typeof(ResultsPane).FullName,
                "Designer Analyzer Results", "{" + typeof(ResultsPane).GUID.ToString().ToUpper() + "}", ref control);
            pane = (ResultsPane)control;
            pane.Rows.DoubleClick += (sender, e) => ExecuteCommand(BrowseInCode);
            pane.Rows.MouseUp += (sender, e) =>
            {
                if (e.Button == MouseButtons.Right)
                    MenuPopupAsked?.Invoke(e.X, e.Y, !window.IsFloating, pane.Grid.GroupByBoxVisible, pane.Rows.Items.Count, pane.Rows.SelectedItems.Count > 0, true, pane.Grid.HitInfo(e.Location));
            };
        }

        public bool GetOption()
        {
            using (var options = new OptionsWindow(getSetting, saveSetting))
                return options.ShowDialog() == DialogResult.OK;
        }

        public void ShowResults()
        {
            window.Visible = true;
        }

        public EnvDTE.Window WindowObject()
        {
            return window;
        }

        public void ExecuteCommand(short CommandID)
        {
            switch (CommandID)
            {
                case BrowseInCode:
                    if (pane.Rows.SelectedItems.Count > 0)
                    {
                        ListViewItem row = pane.Rows.SelectedItems[0];
                        BrowseInCodeAsked?.Invoke(FindItem(row.SubItems[0].Text, row.SubItems[2].Text, row.SubItems[1].Text), row.SubItems[6].Text);
                    }
                    break;
                case Clear:
                    pane.Rows.Items.Clear();
                    break;
                case Hide:
                    window.Visible = false;
                    break;
                default:
                    if (!pane.Grid.Execute(CommandID))
                        throw new NotImplementedException("ExecuteCommand " + CommandID);
                    break;
            }
        }

        /// <summary>
        /// A new search starts from an empty pane.
        /// </summary>
        public void PrepareOperation(short CommandID)
        {
            if (CommandID == NewSearch)
                pane.Rows.Items.Clear();
        }

        public void FinishOperation(short CommandID)
        {
            pane.Grid.Arrange();
            window.Visible = true;
        }

        public void ProblemFound(string ProjectName, string ProjectItemName, string ProjectItemPath, string Category, string Text, string Severity, string ControlName)
        {
            pane.Rows.Items.Add(new ListViewItem(new[] { ProjectName, ProjectItemName, ProjectItemPath, Category, Text, Severity, ControlName }));
        }

        /// <summary>
        /// The plain list takes the system colours; there is no theme to follow.
        /// </summary>
        public void UpdateVisuals()
        {
        }

        public void Shutdown()
        {
            if (window != null)
                window.Close(EnvDTE.vsSaveChanges.vsSaveChangesNo);
            window = null;
            pane = null;
        }

        public void InitForOption(EnvDTE80.DTE2 DTEObject, EnvDTE.AddIn AddInObject, DraraRen.CAppSettings AppSettingsObject_HKCU, DraraRen.CAppSettings AppSettingsObject_HKLM, DAO.Workspace WorkspaceObject, DAO.Database dbTeam) { throw new NotImplementedException(); }
        public void CallDesignerAnalyzerOptions() { throw new NotImplementedException(); }

        /// <summary>
        /// The project item of a row: the item of that name in the project of that name, in the
        /// folder path given (folders joined by backslashes, empty at the project's root).
        /// </summary>
        private EnvDTE.ProjectItem FindItem(string projectName, string path, string itemName)
        {
            foreach (EnvDTE.Project project in dte.Solution.Projects)
            {
                if (project.Name != projectName)
                    continue;
                EnvDTE.ProjectItems items = project.ProjectItems;
                foreach (string folder in path.Split(new[] { '\\' }, StringSplitOptions.RemoveEmptyEntries))
                    items = items.Item(folder).ProjectItems;
                foreach (EnvDTE.ProjectItem item in items)
                    if (item.Name == itemName)
                        return item;
            }
            return null;
        }
    }

    /// <summary>
    /// The results pane: one row a problem (project, item, path, category, problem, severity, control).
    /// </summary>
    [Guid("C4A1F3B2-8E5D-4A7C-9B16-2F0D7E3A5C81")]
    public sealed class ResultsPane : UserControl
    {
        public readonly ListView Rows = new ListView { Name = "lvwResults", View = View.Details, FullRowSelect = true, MultiSelect = false, Dock = DockStyle.Fill };
        public readonly ResultGrid Grid;

        public ResultsPane()
        {
            foreach (string column in new[] { "Project", "Item", "Path", "Category", "Problem", "Severity", "Control" })
                Rows.Columns.Add(column, 100);
            Controls.Add(Rows);
            Grid = new ResultGrid(Rows, "Designer Analyzer Results");
        }
    }

    /// <summary>
    /// The analysis options: the scope and the rules to check, read from and saved to the
    /// settings section DesignerAnalyzer (a rule is on unless its setting is 0).
    /// </summary>
    internal sealed class OptionsWindow : Form
    {
        private const string Section = "DesignerAnalyzer";
        private static readonly string[] Scopes = { "Current component", "All open designers", "Current project", "Entire solution", "", "Solution folder" };
        private static readonly string[] Rules = { "AnalyzeFormCaption", "AnalyzeDCExistence", "AnalyzeTabOrder", "AnalyzeStartUpPosition", "AnalyzeSizeableFormsMinSize",
            "AnalyzeAllCaps", "AnalyzeDesignerMargins", "AnalyzeEmptyCaption", "AnalyzeHotkeys", "AnalyzeNotAligned", "OnlyIdentical", "AnalyzeSameSize", "SizeOnlyIdentical",
            "AnalyzeOkCancel", "AnalyzeStandardHotkeys", "AnalyzeNonSystemColor", "AnalyzeForeColor", "AnalyzeBackColor", "AnalyzeFont" };

        private readonly Func<string, string, object, object> getSetting;
        private readonly Action<string, string, object> saveSetting;
        private readonly ComboBox scope = new ComboBox { Name = "cmbScope", DropDownStyle = ComboBoxStyle.DropDownList, Left = 10, Top = 10, Width = 300 };
        private readonly CheckedListBox rules = new CheckedListBox { Name = "lstRules", Left = 10, Top = 40, Width = 300, Height = 330, CheckOnClick = true };

        public OptionsWindow(Func<string, string, object, object> getSetting, Action<string, string, object> saveSetting)
        {
            this.getSetting = getSetting;
            this.saveSetting = saveSetting;
            Text = "Designer Analyzer Options";
            ClientSize = new Size(320, 410);
            StartPosition = FormStartPosition.CenterScreen;
            foreach (string name in Scopes)
                if (name.Length > 0)
                    scope.Items.Add(name);
            int scopeValue = Convert.ToInt32(Read("Scope"));
            scope.SelectedItem = Scopes[Math.Max(0, Math.Min(Scopes.Length, scopeValue) - 1)];
            if (scope.SelectedIndex < 0)
                scope.SelectedIndex = 0;
            foreach (string rule in Rules)
                rules.Items.Add(rule, Convert.ToInt32(Read(rule)) != 0);
            var ok = new Button { Name = "btnOK", Text = "OK", DialogResult = DialogResult.OK, Left = 150, Top = 378, Width = 75 };
            var cancel = new Button { Name = "btnCancel", Text = "Cancel", DialogResult = DialogResult.Cancel, Left = 235, Top = 378, Width = 75 };
            ok.Click += (sender, e) => Save();
            Controls.AddRange(new Control[] { scope, rules, ok, cancel });
            AcceptButton = ok;
            CancelButton = cancel;
        }

        private object Read(string key)
        {
            return getSetting(Section, key, 1);
        }

        private void Write(string key, object value)
        {
            saveSetting(Section, key, value);
        }

        private void Save()
        {
            Write("Scope", Array.IndexOf(Scopes, (string)scope.SelectedItem) + 1);
            for (int i = 0; i < Rules.Length; i++)
                Write(Rules[i], rules.GetItemChecked(i) ? 1 : 0);
        }
    }
}
