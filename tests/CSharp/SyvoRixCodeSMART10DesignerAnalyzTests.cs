/*
 * Drives the designer analyzer command of CDesigner against a form open in its designer and reads
 * the rows it writes into the results pane. The constructor puts a project and its two files in
 * one folder and builds the team database there. It gives CAppSettings an application name no
 * other run uses, opens OrderForm.cs in the designer through DTE and keeps its IDesignerHost.
 * Tests add controls through that host with Add, switch rules with Rules and seed team tables with
 * TeamRow. They then call Analyze, which answers the options window from a timer while
 * HandleCommand blocks, and read the pane's rows through Shown.
 */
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
    public class SyvoRixCodeSMART10DesignerAnalyzTests : IDisposable
    {
        /// <summary>
        /// The class derives from Form, so it opens in a designer; ClassText, with no base class,
        /// is the file that is not a form.
        /// </summary>
        private const string FormText = "namespace Shop\r\n{\r\n    public class OrderForm : System.Windows.Forms.Form\r\n    {\r\n    }\r\n}\r\n";
        private const string ClassText = "namespace Shop\r\n{\r\n    public class Order\r\n    {\r\n    }\r\n}\r\n";
        /// <summary>
        /// The project lists both files, with OrderForm.cs marked as a Form; the project-scope test
        /// reaches the form through this project while Order.cs is active.
        /// </summary>
        private const string Project = "<Project>\r\n  <ItemGroup>\r\n    <Compile Include=\"OrderForm.cs\">\r\n      <SubType>Form</SubType>\r\n    </Compile>\r\n    <Compile Include=\"Order.cs\" />\r\n  </ItemGroup>\r\n</Project>\r\n";

        /// <summary>
        /// The same CAppSettings object goes to CDesigner twice and is where Rules writes the rule
        /// switches whose effect the tests check.
        /// </summary>
        private readonly DraraRen.CAppSettings settings;
        private readonly DAO.Workspace workspace;
        private readonly DAO.Database team;
        private readonly StandInIde ide;
        /// <summary>
        /// Designer host of OrderForm; controls created through it belong to the design surface the
        /// analyzer inspects.
        /// </summary>
        private readonly IDesignerHost host;
        private readonly string form;
        /// <summary>
        /// Built last in the constructor and shut down in Dispose.
        /// </summary>
        private readonly CDesigner designer;

        /// <summary>
        /// The team database made from its template as the add-in makes it, the user's settings under a new
        /// application name, and a project whose form is open in its designer.
        /// </summary>
        public SyvoRixCodeSMART10DesignerAnalyzTests()
        {
            ComStandIns.ComStandIns.Register();
            string templates = Path.GetDirectoryName(typeof(SyvoRix.CodeSMART10.Globals.Utils).Assembly.Location);
            // The project, the form and the class go into one folder, which also receives Team.mdb
            // below.
            string folder = IdeFiles.Folder(("Shop.csproj", Project), ("OrderForm.cs", FormText), ("Order.cs", ClassText));
            SyvoRix.CodeSMART10.Globals.Utils.CreateDatabaseFromDtd(true, templates, folder);
            workspace = new DAO.DBEngine().CreateWorkspace("CodeSMART", "admin", "");
            team = workspace.OpenDatabase(Path.Combine(folder, "Team.mdb"));
            settings = new DraraRen.CAppSettingsClass();
            // The GUID suffix gives every test instance its own settings, so switches saved by
            // other tests are not read back.
            string company = "SyvoRix", application = "DesignerAnalyzerTest" + Guid.NewGuid().ToString("N");
            settings.Init(ref company, ref application);
            ide = StandInIde.Open(Path.Combine(folder, "Shop.csproj"));
            form = Path.Combine(folder, "OrderForm.cs");
            ide.OpenDocument(form);
            // Opening the project item in the designer view yields an IDesignerHost as Object; the
            // root component is the form the rules check.
            host = (IDesignerHost)ide.Dte.ActiveDocument.ProjectItem.Open(EnvDTE.Constants.vsViewKindDesigner).Object;
            ((Form)host.RootComponent).Name = "OrderForm";
            // Created after the form is open in its designer; the same settings object fills two
            // parameters.
            designer = new CDesigner(ide.Dte, null, settings, settings, workspace, team);
        }

        /// <summary>The design surface and the results pane go before the run ends (Mono's graphics library is gone at exit).</summary>
        public void Dispose()
        {
            // Runs after every test, since xUnit makes a new instance for each test and disposes
            // it.
            designer.Shutdown();
            (host.GetService(typeof(DesignSurface)) as DesignSurface)?.Dispose();
        }

        /// <summary>Adds a control of the type, named and with the text given, to the form at the place given.</summary>
        private T Add<T>(string name, string text, int left, int top, int width, int height) where T : Control
        {
            // CreateComponent sites the control in the designer under the name, and Name is set on
            // the control too; the analyzer's rows quote that name in brackets.
            var control = (T)host.CreateComponent(typeof(T), name);
            control.Name = name;
            control.Text = text;
            // Positions matter to the margin, alignment and tab order rules, which read these
            // bounds.
            control.SetBounds(left, top, width, height);
            // Setting Parent places the control on the root form, where the rules look.
            control.Parent = (Form)host.RootComponent;
            return control;
        }

        /// <summary>Switches on only the rules given (by their settings' names) for the current component.</summary>
        private void Rules(params string[] on)
        {
            string section = "DesignerAnalyzer";
            // Every listed rule is written each call, on as 1 and off as 0, so a rule switched on
            // by an earlier call in the same test is switched off again.
            foreach (string rule in new[] { "AnalyzeFormCaption", "AnalyzeDCExistence", "AnalyzeTabOrder", "AnalyzeStartUpPosition", "AnalyzeSizeableFormsMinSize",
                "AnalyzeAllCaps", "AnalyzeDesignerMargins", "AnalyzeEmptyCaption", "AnalyzeHotkeys", "AnalyzeNotAligned", "AnalyzeSameSize",
                "AnalyzeOkCancel", "AnalyzeStandardHotkeys", "AnalyzeNonSystemColor", "AnalyzeFont" })
            {
                string key = rule;
                object value = on.Contains(rule) ? 1 : 0;
                settings.SaveSetting(ref section, ref key, ref value);
            }
            // Scope is stored as 1 on each call, which the summary above ties to the current
            // component; Analyze can still pick another scope in the options window.
            string scope = "Scope";
            object current = 1;
            settings.SaveSetting(ref section, ref scope, ref current);
        }

        /// <summary>
        /// Runs the add-in's command on the file (the form unless another is given) as the active document; the
        /// options window that the component opens is confirmed (or cancelled), with the scope chosen where one is given.
        /// Gives the rows of the results pane: the problem and the control of each.
        /// </summary>
        private string[] Analyze(string file = null, string scope = null, bool confirm = true)
        {
            // Opening the file makes it the active document the command starts from, while the
            // form stays open in its designer.
            ide.OpenDocument(file ?? form);
            var timer = new Timer { Interval = 50 };
            timer.Tick += (s, e) =>
            {
                // Picks the most recently opened visible modal form that has a btnOK, which is the
                // options window.
                Form options = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Visible && f.Modal && f.Controls.Find("btnOK", true).Length > 0);
                if (options == null)
                    return;
                timer.Stop();
                // The scope is chosen by its display text, such as "Current project".
                if (scope != null)
                    ((ComboBox)options.Controls.Find("cmbScope", true)[0]).SelectedItem = scope;
                ((Button)options.Controls.Find(confirm ? "btnOK" : "btnCancel", true)[0]).PerformClick();
            };
            timer.Start();
            // HandleCommand returns true for a command it handles and blocks while the options
            // window is modal.
            Assert.True(designer.HandleCommand("DesignerAnalyzer"));
            timer.Dispose();
            return Shown();
        }

        /// <summary>The results pane's list.</summary>
        private ListView Pane()
        {
            // Single() requires that the results pane is the only tool window made and its list
            // the only ListView in it; otherwise it throws.
            return ((Control)ide.ToolWindowsMade.Single().Object).Controls.OfType<ListView>().Single();
        }

        private string[] Shown()
        {
            // Column 4 holds the message and column 6 the control, so a row reads "message
            // [control]". Rows about the form or the designer have no control and end in "[]".
            return Pane().Items.Cast<ListViewItem>().Select(r => r.SubItems[4].Text + " [" + r.SubItems[6].Text + "]").ToArray();
        }

        /// <summary>Adds a row to a table of the team database.</summary>
        private void TeamRow(string table, params (string Field, object Value)[] values)
        {
            // A dynaset recordset is opened so that AddNew can add the row.
            DAO.Recordset rs = team.OpenRecordset(table, DAO.RecordsetTypeEnum.dbOpenDynaset);
            rs.AddNew();
            foreach (var value in values)
                rs.Fields[value.Field].Value = value.Value;
            // Update writes the new row, and the analyzer reads it from the same open team
            // database.
            rs.Update();
            rs.Close();
        }

        [Fact]
        public void DesignerAnalyzerListsTheRuleBreaksOfTheActiveForm()
        {
            // Only two rules are on: SAVE breaks the all-caps rule, the label's empty text breaks
            // the empty-caption rule, and &Close breaks neither, giving two rows.
            Rules("AnalyzeAllCaps", "AnalyzeEmptyCaption");
            Add<Button>("btnSave", "SAVE", 10, 10, 75, 23);
            Add<Label>("lblName", "", 10, 40, 75, 23);
            Add<Button>("btnClose", "&Close", 10, 70, 75, 23);
            string[] rows = Analyze();
            Assert.Equal(2, rows.Length);
            Assert.Contains(rows, r => r.Contains("upper case") && r.EndsWith("[btnSave]"));
            Assert.Contains(rows, r => r.EndsWith("[lblName]"));
        }
        [Fact]
        public void DesignerAnalyzerOnAClassFileListsNothing()
        {
            Rules("AnalyzeAllCaps", "AnalyzeEmptyCaption", "AnalyzeDCExistence");
            Add<Button>("btnSave", "SAVE", 10, 10, 75, 23);
            // Order.cs is not a form, so even with three rules on, nothing is listed and the
            // status bar stays at "Ready".
            Assert.Empty(Analyze(Path.Combine(Path.GetDirectoryName(form), "Order.cs")));
            Assert.Equal("Ready", ide.Dte.StatusBar.Text);
        }

        [Fact]
        public void CancelledOptionsLeaveTheTeamsOptionsAsTheyAre()
        {
            // A team option row is seeded before the options window opens; its value must still be
            // "Fine" after the window is cancelled.
            TeamRow("AnalysisOptions", ("OperationID", 2), ("OptionID", "_OKCaption"), ("OptionValue", "Fine"));
            // confirm: false presses btnCancel.
            Analyze(confirm: false);
            DAO.Recordset rs = team.OpenRecordset("SELECT OptionValue FROM AnalysisOptions WHERE OptionID = '_OKCaption'", DAO.RecordsetTypeEnum.dbOpenSnapshot);
            Assert.Equal("Fine", rs.Fields["OptionValue"].Value);
            rs.Close();
        }

        [Fact]
        public void ProjectScopeChecksTheFormsOfTheActiveDocumentsProject()
        {
            Rules("AnalyzeAllCaps");
            Add<Button>("btnSave", "SAVE", 10, 10, 75, 23);
            string order = Path.Combine(Path.GetDirectoryName(form), "Order.cs");
            // With Order.cs active, "Current project" still finds btnSave on OrderForm, while
            // "Current component" checks only Order.cs and lists nothing.
            Assert.Equal(new[] { "The <btnSave> control has the caption property value in upper case [btnSave]" }, Analyze(order, "Current project"));
            Assert.Empty(Analyze(order, "Current component"));
        }

        [Fact]
        public void BrowseInCodeSelectsTheControlOfTheRowInItsDesigner()
        {
            Rules("AnalyzeEmptyCaption");
            Add<Button>("btnSave", "&Save", 10, 10, 75, 23);
            Label name = Add<Label>("lblName", "", 10, 40, 75, 23);
            Analyze();
            // The only row is lblName's, since &Save has a caption. Browsing from it makes lblName
            // the designer's primary selection.
            Pane().Items[0].Selected = true;
            Assert.True(designer.HandleCommand("ResultPane_BrowseInCode"));
            var selection = (ISelectionService)host.GetService(typeof(ISelectionService));
            Assert.Same(name, selection.PrimarySelection);
        }

        [Fact]
        public void RefreshChecksTheSameFormAgainAndClearEmptiesThePane()
        {
            Rules("AnalyzeAllCaps");
            Button save = Add<Button>("btnSave", "SAVE", 10, 10, 75, 23);
            Add<Button>("btnNew", "NEW", 10, 40, 75, 23);
            Assert.Equal(2, Analyze().Length);
            // The caption is fixed before refreshing, so Refresh must run the check again rather
            // than reuse the earlier rows.
            save.Text = "&Save";
            // Making Order.cs active shows that Refresh checks the form of the last run, not the
            // active document: only btnNew is left.
            ide.OpenDocument(Path.Combine(Path.GetDirectoryName(form), "Order.cs"));
            Assert.True(designer.HandleCommand("ResultPane_Refresh"));
            Assert.Equal(new[] { "The <btnNew> control has the caption property value in upper case [btnNew]" }, Shown());
            // Clear empties the pane without running the check.
            Assert.True(designer.HandleCommand("ResultPane_Clear"));
            Assert.Empty(Shown());
        }

        [Fact]
        public void AllCapsRuleReportsAnUpperCaseCaptionWithAHotkey()
        {
            Rules("AnalyzeAllCaps");
            // The & is ignored when judging case, so E&XIT still counts as upper case.
            Add<Button>("btnExit", "E&XIT", 10, 10, 75, 23);
            Assert.Equal(new[] { "The <btnExit> control has the caption property value in upper case [btnExit]" }, Analyze());
        }

        [Fact]
        public void FormRulesCheckCaptionStartPositionMinimumSizeAndDefaultButtons()
        {
            Rules("AnalyzeFormCaption", "AnalyzeDCExistence", "AnalyzeStartUpPosition", "AnalyzeSizeableFormsMinSize");
            var root = (Form)host.RootComponent;
            // "Form12" is reported as a default caption. Manual start position, a sizable border
            // with no MinimumSize, and an AcceptButton without a CancelButton give the other three
            // rows.
            root.Text = "Form12";
            root.StartPosition = FormStartPosition.Manual;
            root.AcceptButton = Add<Button>("btnOK", "&OK", 10, 10, 75, 23);
            string[] rows = Analyze();
            Assert.True(4 == rows.Length, string.Join("\n", rows));
            Assert.Contains(rows, r => r.Contains("caption seems to have the default value"));
            Assert.Contains(rows, r => r.Contains("StartPosition property is set to 'Manual'"));
            Assert.Contains(rows, r => r.Contains("MinimumSize property not explicitly set"));
            Assert.Contains(rows, r => r.Contains("doesn't have the 'CancelButton' property set"));

            // The team's default caption replaces "Form"; a fixed border needs no minimum size.
            TeamRow("AnalysisOptions", ("OperationID", 2), ("OptionID", "_DefaultFormCaption"), ("OptionValue", "Window"));
            // Only the caption row is left: CenterParent and a CancelButton, here the same button
            // as AcceptButton, settle the other two. The row names no control, so it ends in [].
            root.Text = "Window";
            root.FormBorderStyle = FormBorderStyle.FixedDialog;
            root.StartPosition = FormStartPosition.CenterParent;
            root.CancelButton = root.AcceptButton;
            Assert.Equal(new[] { "The <OrderForm> caption seems to have the default value. Do not forget to set it to an explicit value []" }, Analyze());
        }

        [Fact]
        public void HotkeyRulesCheckMnemonicsStandardHotkeysAndOkCancelButtons()
        {
            Rules("AnalyzeHotkeys", "AnalyzeOkCancel", "AnalyzeStandardHotkeys");
            var root = (Form)host.RootComponent;
            // &OK has a hotkey and is the AcceptButton. Cancel has no hotkey and is not the
            // CancelButton, giving two of the four rows. The other two are the row that flags it
            // as having no hotkey at all, and He&lp's hotkey, reported as missing or nonstandard.
            root.AcceptButton = Add<Button>("btnOK", "&OK", 200, 10, 75, 23);
            Add<Button>("btnCancel", "Cancel", 200, 40, 75, 23);
            Add<Button>("btnHelp", "He&lp", 200, 70, 75, 23);
            string[] rows = Analyze();
            Assert.True(4 == rows.Length, string.Join("\n", rows));
            Assert.Contains(rows, r => r.Contains("<btnCancel> doesn't appear to have a hotkey"));
            Assert.Contains(rows, r => r.Contains("<btnCancel> command button has the caption set to 'Cancel' but its hotkey is missing"));
            Assert.Contains(rows, r => r.Contains("<btnHelp> command button has the caption set to 'He&lp' but its hotkey is missing or nonstandard"));
            Assert.Contains(rows, r => r.Contains("<btnCancel> command button has the caption set to 'Cancel' but it isn't a cancel button"));
        }

        [Fact]
        public void HotkeysRuleReportsALabelWithoutAHotkeyBeforeAnotherControl()
        {
            Rules("AnalyzeHotkeys");
            // A label whose text has no & and whose TabIndex comes just before a text box is
            // reported; the text box itself is not.
            Add<Label>("lblName", "Name:", 10, 10, 75, 23).TabIndex = 0;
            Add<TextBox>("txtName", "", 90, 10, 100, 20).TabIndex = 1;
            Assert.Equal(new[] { "The control <lblName> doesn't appear to have a hotkey - make sure this is not a mistake [lblName]" }, Analyze());
        }

        [Fact]
        public void TabOrderRuleFollowsTheRowsTopToBottomAndLeftToRight()
        {
            Rules("AnalyzeTabOrder");
            // txtCity sits 2 pixels lower than txtName yet counts as the same row, so name, city,
            // notes is the expected tab order; swapping city and notes breaks it.
            TextBox name = Add<TextBox>("txtName", "", 10, 10, 100, 20);
            TextBox city = Add<TextBox>("txtCity", "", 120, 12, 100, 20);
            TextBox notes = Add<TextBox>("txtNotes", "", 10, 60, 210, 20);
            name.TabIndex = 0;
            city.TabIndex = 1;
            notes.TabIndex = 2;
            Assert.Empty(Analyze());
            city.TabIndex = 2;
            notes.TabIndex = 1;
            // This row names the designer's file and ends in [] with no control.
            Assert.Equal(new[] { "The <OrderForm.cs> designer appears to have an incorrect tab order - make sure this is not the case []" }, Analyze());
        }

        [Fact]
        public void TabOrderRuleTakesAWideRowWholeBeforeTheNextRow()
        {
            Rules("AnalyzeTabOrder");
            // txtCity sits far to the right, on the same top as txtName. Its row is still taken
            // whole before txtNotes below, so the order 0, 1, 2 passes.
            Add<TextBox>("txtName", "", 10, 10, 100, 20).TabIndex = 0;
            Add<TextBox>("txtCity", "", 500, 10, 100, 20).TabIndex = 1;
            Add<TextBox>("txtNotes", "", 10, 40, 100, 20).TabIndex = 2;
            Assert.Empty(Analyze());
        }

        [Fact]
        public void ColorAndFontRulesCheckAgainstSystemColorsTheTeamsExceptionsAndTheTeamsFont()
        {
            // Red is both non-system and nonstandard, giving two rows. The tinted button's colour
            // matches the BackExceptions row for Button, so it is only non-system. lblTitle's
            // serif 10pt font gives the fourth.
            Rules("AnalyzeNonSystemColor", "AnalyzeBackColor", "AnalyzeFont");
            var root = (Form)host.RootComponent;
            root.Font = new System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, 8.25f);
            Add<Button>("btnRed", "&Red", 10, 10, 75, 23).BackColor = System.Drawing.Color.Red;
            Add<Button>("btnTinted", "&Tinted", 10, 40, 75, 23).BackColor = System.Drawing.ColorTranslator.FromWin32(0x123456);
            Add<Label>("lblTitle", "&Title", 10, 70, 75, 23).Font = new System.Drawing.Font(System.Drawing.FontFamily.GenericSerif, 10f);
            TeamRow("BackExceptions", ("FullName", "System.Windows.Forms.Button"), ("BackColor", 0x123456), ("VSVersion", "10.0"));
            // Lists TransparencyKey in the team's NonSysExceptions table.
            TeamRow("NonSysExceptions", ("Property", "TransparencyKey"));
            // The team font is set to the form's own font name, so only the label's different font
            // is reported, and its row gives the 10pt size.
            TeamRow("AnalysisOptions", ("OperationID", 2), ("OptionID", "_FontName"), ("OptionValue", root.Font.Name));
            string[] rows = Analyze();
            Assert.True(4 == rows.Length, string.Join("\n", rows));
            Assert.Contains("The <btnRed> control has a non-system value for the <BackColor> property [btnRed]", rows);
            Assert.Contains("The <btnRed> control has a nonstandard value for the <BackColor> property [btnRed]", rows);
            Assert.Contains("The <btnTinted> control has a non-system value for the <BackColor> property [btnTinted]", rows);
            Assert.Contains(rows, r => r.StartsWith("The <lblTitle> control has a nonstandard value for the 'Font' property") && r.Contains(", 10pt'"));
        }

        [Fact]
        public void LayoutRulesCheckTheMarginsAndTheAlignmentOfControls()
        {
            Rules("AnalyzeDesignerMargins", "AnalyzeNotAligned");
            // The messages give 12 as the standard left margin: 9 and 14 are reported and 12 is
            // not. Only btnSave and btnClose are reported as misaligned, with the row placed on
            // btnSave.
            Add<Button>("btnFind", "&Find", 9, 12, 75, 23);
            Add<Button>("btnSave", "&Save", 12, 60, 75, 23);
            Add<Button>("btnClose", "&Close", 14, 90, 75, 23);
            string[] rows = Analyze();
            Assert.True(3 == rows.Length, string.Join("\n", rows));
            Assert.Contains("The distance between <btnFind> and the designer left edge is nonstandard: 9 pixels (it should be 12) [btnFind]", rows);
            Assert.Contains("The distance between <btnClose> and the designer left edge is nonstandard: 14 pixels (it should be 12) [btnClose]", rows);
            Assert.Contains("Controls <btnSave> and <btnClose> do not seem to be properly aligned on their 'left' values [btnSave]", rows);
        }

        [Fact]
        public void StandardPropertiesAddControlListsOnlyTheChosenTypesPropertiesOnce()
        {
            string[] listed = null;
            var properties = new UIStdPropsForm();
            // The first action opens the form only when Init succeeds; the second works the
            // window's controls.
            ModalWindows.Answering(() =>
            {
                if (properties.Init(ide.Dte, settings, new DAO.DBEngine(), workspace, team))
                    properties.ShowForm();
            }, window =>
            {
                var types = (ComboBox)window.Controls.Find("cmbControls", true).Single();
                var addControl = (Button)window.Controls.Find("btnAddControl", true).Single();
                // Types are chosen by assembly-qualified name. After Button and then Label are
                // added, DialogResult, which Button has and Label lacks, is absent, and no name
                // repeats.
                types.SelectedItem = typeof(Button).AssemblyQualifiedName;
                addControl.PerformClick();
                types.SelectedItem = typeof(Label).AssemblyQualifiedName;
                addControl.PerformClick();
                listed = ((CheckedListBox)window.Controls.Find("checkedListBox1", true).Single()).Items.Cast<string>().ToArray();
            });
            // Called after the window has closed.
            properties.Shutdown();
            Assert.Contains("Text", listed);
            Assert.DoesNotContain("DialogResult", listed);
            Assert.Equal(listed.Distinct().Count(), listed.Length);
        }

        [Fact]
        public void StandardPropertiesAddAndRemovePropertyAfterTheTypeChangedOrWithAnEmptyGrid()
        {
            string[] added = null;
            int left = -1;
            // Record.Exception keeps a failure inside the window actions, so it is asserted after
            // the window closes.
            Exception error = null;
            var properties = new UIStdPropsForm();
            ModalWindows.Answering(() =>
            {
                if (properties.Init(ide.Dte, settings, new DAO.DBEngine(), workspace, team))
                    properties.ShowForm();
            }, window => error = Record.Exception(() =>
            {
                var types = (ComboBox)window.Controls.Find("cmbControls", true).Single();
                var list = (CheckedListBox)window.Controls.Find("checkedListBox1", true).Single();
                var grid = (PropertyGrid)window.Controls.Find("propGrid", true).Single();
                var remove = (Button)window.Controls.Find("btnRemoveProp", true).Single();
                // Remove is pressed first while the grid is empty, the empty-grid case.
                remove.PerformClick();
                types.SelectedItem = typeof(Button).AssemblyQualifiedName;
                ((Button)window.Controls.Find("btnAddControl", true).Single()).PerformClick();
                // DialogResult and Text are checked while Button is chosen, then the type changes
                // to Label before Add Property; only Text, which Label also has, reaches the grid.
                list.SetItemChecked(list.Items.IndexOf("DialogResult"), true);
                list.SetItemChecked(list.Items.IndexOf("Text"), true);
                types.SelectedItem = typeof(Label).AssemblyQualifiedName;
                ((Button)window.Controls.Find("btnAddProp", true).Single()).PerformClick();
                // The labels of the selected item's sibling items are the properties now in the
                // grid.
                added = grid.SelectedGridItem.Parent.GridItems.Cast<GridItem>().Select(i => i.Label).ToArray();
                remove.PerformClick();
                // After Remove, the object in the grid has no properties left.
                left = System.ComponentModel.TypeDescriptor.GetProperties(grid.SelectedObject).Count;
            }));
            properties.Shutdown();
            Assert.Null(error);
            Assert.Equal(new[] { "Text" }, added);
            Assert.Equal(0, left);
        }
    }
}
