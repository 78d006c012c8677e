using System;
using System.ComponentModel.Design;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using StandInIde = VisualStudioStandIn.StandInIde;
using SyvoRix.CodeSMART10.DesignerAnalyzer;
using Xunit;

namespace SyvoRix.Tests
{
    /// <summary>
    /// Part 010 (SyvoRix.CodeSMART10.DesignerAnalyzer): the command DesignerAnalyzer asks the designer analyzer
    /// component (the COM class EvriVel.CDesignerAnalyzerClass, which the COM stand-ins create) for its options,
    /// checks the designer of the active form against the rules switched on and lists what breaks them in the
    /// component's results pane.
    /// </summary>
    public class SyvoRixCodeSMART10DesignerAnalyzTests
    {
        private const string FormText = "namespace Shop\r\n{\r\n    public class OrderForm : System.Windows.Forms.Form\r\n    {\r\n    }\r\n}\r\n";
        private const string ClassText = "namespace Shop\r\n{\r\n    public class Order\r\n    {\r\n    }\r\n}\r\n";
        private const string Project = "<Project>\r\n  <ItemGroup>\r\n    <Compile Include=\"OrderForm.cs\">\r\n      <SubType>Form</SubType>\r\n    </Compile>\r\n    <Compile Include=\"Order.cs\" />\r\n  </ItemGroup>\r\n</Project>\r\n";

        private readonly DraraRen.CAppSettings settings;
        private readonly DAO.Workspace workspace;
        private readonly DAO.Database team;
        private readonly StandInIde ide;
        private readonly IDesignerHost host;

        /// <summary>
        /// The team database made from its template as the add-in makes it, the user's settings under a new
        /// application name, and a project whose form is open in its designer.
        /// </summary>
        public SyvoRixCodeSMART10DesignerAnalyzTests()
        {
            ComStandIns.ComStandIns.Register();
            string templates = Path.GetDirectoryName(typeof(SyvoRix.CodeSMART10.Globals.Utils).Assembly.Location);
            string folder = IdeFiles.Folder(("Shop.csproj", Project), ("OrderForm.cs", FormText), ("Order.cs", ClassText));
            SyvoRix.CodeSMART10.Globals.Utils.CreateDatabaseFromDtd(true, templates, folder);
            workspace = new DAO.DBEngine().CreateWorkspace("CodeSMART", "admin", "");
            team = workspace.OpenDatabase(Path.Combine(folder, "Team.mdb"));
            settings = new DraraRen.CAppSettingsClass();
            string company = "SyvoRix", application = "DesignerAnalyzerTest" + Guid.NewGuid().ToString("N");
            settings.Init(ref company, ref application);
            ide = StandInIde.Open(Path.Combine(folder, "Shop.csproj"));
            ide.OpenDocument(Path.Combine(folder, "OrderForm.cs"));
            host = (IDesignerHost)ide.Dte.ActiveDocument.ProjectItem.Open(EnvDTE.Constants.vsViewKindDesigner).Object;
        }

        /// <summary>Adds a control of the type, named and with the text given, to the form at the place given.</summary>
        private T Add<T>(string name, string text, int left, int top, int width, int height) where T : Control
        {
            var control = (T)host.CreateComponent(typeof(T), name);
            control.Text = text;
            control.SetBounds(left, top, width, height);
            control.Parent = (Form)host.RootComponent;
            return control;
        }

        /// <summary>Switches on only the rules given (by their settings' names) for the current component.</summary>
        private void Rules(params string[] on)
        {
            string section = "DesignerAnalyzer";
            foreach (string rule in new[] { "AnalyzeFormCaption", "AnalyzeDCExistence", "AnalyzeTabOrder", "AnalyzeStartUpPosition", "AnalyzeSizeableFormsMinSize",
                "AnalyzeAllCaps", "AnalyzeDesignerMargins", "AnalyzeEmptyCaption", "AnalyzeHotkeys", "AnalyzeNotAligned", "AnalyzeSameSize",
                "AnalyzeOkCancel", "AnalyzeStandardHotkeys", "AnalyzeNonSystemColor", "AnalyzeFont" })
            {
                string key = rule;
                object value = on.Contains(rule) ? 1 : 0;
                settings.SaveSetting(ref section, ref key, ref value);
            }
            string scope = "Scope";
            object current = 1;
            settings.SaveSetting(ref section, ref scope, ref current);
        }

        /// <summary>
        /// Runs the add-in's command; the options window that the component opens is confirmed as it stands.
        /// Gives the rows of the results pane: category, problem and control of each.
        /// </summary>
        private string[] Analyze(CDesigner designer)
        {
            var timer = new Timer { Interval = 50 };
            timer.Tick += (s, e) =>
            {
                Form form = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Visible && f.Controls.Find("btnOK", true).Length > 0);
                if (form == null)
                    return;
                timer.Stop();
                ((Button)form.Controls.Find("btnOK", true)[0]).PerformClick();
            };
            timer.Start();
            Assert.True(designer.HandleCommand("DesignerAnalyzer"));
            timer.Dispose();
            var rows = (ListView)ide.ToolWindowsMade.Single().Object.GetType().GetField("Rows").GetValue(ide.ToolWindowsMade.Single().Object);
            return rows.Items.Cast<ListViewItem>().Select(r => r.SubItems[3].Text + ": " + r.SubItems[4].Text + " [" + r.SubItems[6].Text + "]").ToArray();
        }

        private CDesigner Designer()
        {
            return new CDesigner(ide.Dte, null, settings, settings, workspace, team);
        }

        [Fact]
        public void DesignerAnalyzerListsTheRuleBreaksOfTheActiveForm()
        {
            Rules("AnalyzeAllCaps", "AnalyzeEmptyCaption");
            Add<Button>("btnSave", "SAVE", 10, 10, 75, 23);
            Add<Label>("lblName", "", 10, 40, 75, 23);
            Add<Button>("btnClose", "&Close", 10, 70, 75, 23);
            string[] rows = Analyze(Designer());
            Assert.Equal(2, rows.Length);
            Assert.Contains(rows, r => r.Contains("upper case") && r.EndsWith("[btnSave]"));
            Assert.Contains(rows, r => r.EndsWith("[lblName]"));
        }
    }
}
