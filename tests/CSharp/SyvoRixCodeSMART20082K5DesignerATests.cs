/*
 * Tests the designer analyzer and the standard properties window on a project whose form is open
 * in a designer host. The constructor builds the team database, points the settings at a registry
 * key unique to the instance, opens the project as IDE version 8.0, opens the form's designer and
 * makes one CDesigner. Dispose shuts it down, disposes the design surface and deletes the key.
 * Tests add controls with Add, switch rules with Rules, seed team tables with TeamRow, and call
 * Analyze, which runs the command, answers the options window and reads the pane back as "problem
 * [control]" rows. StandardProperties drives UIStdPropsForm through two timers, one for the window
 * and one for message boxes over it.
 */
using System;
using System.ComponentModel.Design;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using StandInIde = VisualStudioStandIn.StandInIde;
using CDesigner = SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer.CDesigner;
using UIStdPropsForm = SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer.UIStdPropsForm;
using Utils = SyvoRix.CodeSMART2008_2K5.Globals.Utils;
using Xunit;

namespace SyvoRix.Tests
{
    /// <summary>
    /// Part 024 (SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer): the designer analyzer of CodeSMART 2008 for VS 2005/2008.
    /// Its command asks the designer analyzer component (the COM class ValdeTro.CDesignerAnalyzerClass, which the COM
    /// stand-ins create) for its options, checks the designer of the active form against the rules switched on and
    /// lists what breaks them in the component's results pane; its standard properties window (UIStdPropsForm, which
    /// the add-in's UIStdPropsManager command opens) keeps the control folders in the team database.
    /// </summary>
    public class SyvoRixCodeSMART20082K5DesignerATests : IDisposable
    {
        private const string FormText = "namespace Shop\r\n{\r\n    public class OrderForm : System.Windows.Forms.Form\r\n    {\r\n    }\r\n}\r\n";
        private const string ClassText = "namespace Shop\r\n{\r\n    public class Order\r\n    {\r\n    }\r\n}\r\n";
        /// <summary>
        /// OrderForm.cs carries the Form subtype, while Order.cs has none and serves as the plain
        /// class file of the class-file test.
        /// </summary>
        private const string Project = "<Project>\r\n  <ItemGroup>\r\n    <Compile Include=\"OrderForm.cs\">\r\n      <SubType>Form</SubType>\r\n    </Compile>\r\n    <Compile Include=\"Order.cs\" />\r\n  </ItemGroup>\r\n</Project>\r\n";

        /// <summary>
        /// A GUID per instance keeps each test's settings apart; Dispose deletes that key.
        /// </summary>
        private readonly string appName = "DesignerAnalyzer2K5Test" + Guid.NewGuid().ToString("N");
        private readonly CyvaTor.CAppSettings settings;
        /// <summary>
        /// The engine is kept as a field because UIStdPropsForm.Init takes it as well as the
        /// workspace.
        /// </summary>
        private readonly DAO.DBEngine engine = new DAO.DBEngine();
        private readonly DAO.Workspace workspace;
        private readonly DAO.Database team;
        private readonly StandInIde ide;
        private readonly IDesignerHost host;
        private readonly string form;
        private readonly CDesigner designer;

        /// <summary>
        /// As the add-in starts: the team database made from its template, the user's settings under a new application
        /// name; and a project whose form is open in its designer.
        /// </summary>
        public SyvoRixCodeSMART20082K5DesignerATests()
        {
            ComStandIns.ComStandIns.Register();
            string folder = IdeFiles.Folder(("Shop.csproj", Project), ("OrderForm.cs", FormText), ("Order.cs", ClassText));
            Utils.CreateDatabaseFromDtd(true, Path.GetDirectoryName(typeof(Utils).Assembly.Location), folder);
            workspace = engine.CreateWorkspace("CodeSMART", "admin", "");
            team = workspace.OpenDatabase(Path.Combine(folder, "Team.mdb"));
            settings = new CyvaTor.CAppSettingsClass();
            settings.CompanyName = "SyvoRix";
            settings.AppName = appName;
            ide = StandInIde.Open(Path.Combine(folder, "Shop.csproj"));
            // Version 8.0 matches the VSVersion that the team's BackExceptions rows carry in the
            // color tests.
            ide.Version = "8.0";
            form = Path.Combine(folder, "OrderForm.cs");
            ide.OpenDocument(form);
            // Opening the form's project item in the designer view yields the IDesignerHost whose
            // root component is the form.
            host = (IDesignerHost)ide.Dte.ActiveDocument.ProjectItem.Open(EnvDTE.Constants.vsViewKindDesigner).Object;
            ((Form)host.RootComponent).Name = "OrderForm";
            // One CDesigner per test serves every Analyze and BrowseInCode call.
            designer = new CDesigner((EnvDTE.DTE)ide.Dte, null, settings, settings, workspace, team);
        }

        public void Dispose()
        {
            designer.Shutdown();
            (host.GetService(typeof(DesignSurface)) as DesignSurface)?.Dispose();
            // With false, a missing key is not an error, so cleanup also runs if the settings were
            // never written.
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(@"Software\SyvoRix\" + appName, false);
        }

        private T Add<T>(string name, string text, int left, int top) where T : Control
        {
            // CreateComponent adds the control to the host under the given name; every control is
            // 75 by 23, the size the margin test computes with.
            var control = (T)host.CreateComponent(typeof(T), name);
            control.Name = name;
            control.Text = text;
            control.SetBounds(left, top, 75, 23);
            // Setting Parent puts the control among the root form's controls, where the analyzer
            // checks it.
            control.Parent = (Form)host.RootComponent;
            return control;
        }

        /// <summary>Switches on only the rules given (by their settings' names), for the current component.</summary>
        private void Rules(params string[] on)
        {
            foreach (string rule in new[] { "AnalyzeFormCaption", "AnalyzeDCExistence", "AnalyzeTabOrder", "AnalyzeStartUpPosition", "AnalyzeSizeableFormsMinSize",
                "AnalyzeAllCaps", "AnalyzeDesignerMargins", "AnalyzeEmptyCaption", "AnalyzeHotkeys", "AnalyzeNotAligned", "AnalyzeSameSize",
                "AnalyzeOkCancel", "AnalyzeStandardHotkeys", "AnalyzeNonSystemColor", "AnalyzeForeColor", "AnalyzeBackColor", "AnalyzeFont", "Scope" })
            {
                string section = "DesignerAnalyzer", key = rule;
                // Every listed rule is written, on or off, so a rule from an earlier call in the
                // same test is turned off; Scope is always 1.
                object value = on.Contains(rule) || rule == "Scope" ? 1 : 0;
                settings.SaveSetting(ref section, ref key, ref value);
            }
        }

        /// <summary>
        /// Runs the add-in's command with the file (the form unless another is given) as the active document; the
        /// component's options window is confirmed (or cancelled), and any other modal window (an error) fails the
        /// test. Gives the rows of the results pane: the problem and the control of each.
        /// </summary>
        private string[] Analyze(string file = null, bool confirm = true)
        {
            // The file is opened again before each run so that it is the active document when the
            // command starts.
            ide.OpenDocument(file ?? form);
            string error = null;
            // The command must return true. A window with the requested button is answered with
            // it, and any other window is recorded as an error with its title and control texts.
            ModalWindows.Answering(() => Assert.True(designer.HandleCommand("DesignerAnalyzer")), window =>
            {
                Button button = window.Controls.Find(confirm ? "btnOK" : "btnCancel", true).OfType<Button>().FirstOrDefault();
                if (button != null)
                    button.PerformClick();
                else
                    error = window.Text + ": " + string.Join(" ", window.Controls.Cast<Control>().Select(c => c.Text));
            });
            // Checked after the command returns, so an error window fails the test and shows its
            // text.
            Assert.Null(error);
            // Sub-item 4 holds the problem and sub-item 6 the control's name; rows about the
            // designer itself have no control and end in "[]".
            return Pane().Items.Cast<ListViewItem>().Select(r => r.SubItems[4].Text + " [" + r.SubItems[6].Text + "]").ToArray();
        }

        private ListView Pane()
        {
            // Single fails unless exactly one tool window has been made and it holds exactly one
            // ListView.
            return ((Control)ide.ToolWindowsMade.Single().Object).Controls.OfType<ListView>().Single();
        }

        private void TeamRow(string table, params (string Field, object Value)[] values)
        {
            // A dynaset is opened so that AddNew and Update can write the new row with the given
            // fields.
            DAO.Recordset rs = team.OpenRecordset(table, DAO.RecordsetTypeEnum.dbOpenDynaset);
            rs.AddNew();
            foreach (var value in values)
                rs.Fields[value.Field].Value = value.Value;
            rs.Update();
            rs.Close();
        }

        /// <summary>
        /// Opens the standard properties window as the add-in's UIStdPropsManager command does (Init, ShowForm,
        /// Shutdown); the answer acts on its control tree and buttons, then the window is closed. A message box over it
        /// is closed by a timer of its own (Mono fires no timer again while its tick runs) and its title kept. Gives the
        /// folders that the tree listed under "Controls" when it opened, and the messages' titles.
        /// </summary>
        private (string[] Folders, string Messages) StandardProperties(Action<TreeView, Form> answer = null)
        {
            string[] folders = null;
            string messages = "";
            var timer = new Timer { Interval = 50 };
            var messageTimer = new Timer { Interval = 50 };
            timer.Tick += (s, e) =>
            {
                Form window = Application.OpenForms.OfType<UIStdPropsForm>().FirstOrDefault(f => f.Modal && f.Visible);
                // Folders are read once; after the first answer, later ticks do nothing even if
                // the window is still open.
                if (window == null || folders != null)
                    return;
                var tree = (TreeView)window.Controls.Find("tvwControls", true).Single();
                // The folders are read before the answer runs, so they show what the team database
                // held when the window opened.
                folders = tree.Nodes["R_Controls"].Nodes.Cast<TreeNode>().Select(n => n.Text).ToArray();
                answer?.Invoke(tree, window);
                window.Close();
            };
            messageTimer.Tick += (s, e) =>
            {
                // LastOrDefault takes the most recently opened visible modal form that is not the
                // properties window, which is the message box on top.
                Form message = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Modal && f.Visible && !(f is UIStdPropsForm));
                if (message == null)
                    return;
                // Titles are joined with no separator, so one box gives exactly its title.
                messages += message.Text;
                message.Close();
            };
            timer.Start();
            messageTimer.Start();
            var properties = new UIStdPropsForm();
            // ShowForm runs only when Init succeeds, and Shutdown is called either way.
            if (properties.Init((EnvDTE.DTE)ide.Dte, settings, engine, workspace, team))
                properties.ShowForm();
            properties.Shutdown();
            timer.Dispose();
            messageTimer.Dispose();
            return (folders, messages);
        }

        [Fact]
        public void DesignerAnalyzerListsTheRuleBreaksOfTheActiveForm()
        {
            Rules("AnalyzeAllCaps", "AnalyzeEmptyCaption");
            Add<Button>("btnSave", "SAVE", 10, 10);
            Add<Label>("lblName", "", 10, 40);
            Add<Button>("btnClose", "&Close", 10, 70);
            string[] rows = Analyze();
            Assert.True(2 == rows.Length, string.Join("\n", rows));
            Assert.Contains(rows, r => r.Contains("upper case") && r.EndsWith("[btnSave]"));
            // Only two rows appear: SAVE breaks the all-caps rule and lblName has an empty
            // caption, while &Close passes both rules.
            Assert.Contains(rows, r => r.EndsWith("[lblName]"));
        }

        [Fact]
        public void DesignerAnalyzerOnAClassFileOrCancelledListsNothing()
        {
            Rules("AnalyzeAllCaps");
            Add<Button>("btnSave", "SAVE", 10, 10);
            // Order.cs is not a form, so analysing it lists nothing and the status bar stays at
            // Ready.
            Assert.Empty(Analyze(Path.Combine(Path.GetDirectoryName(form), "Order.cs")));
            Assert.Equal("Ready", ide.Dte.StatusBar.Text);
            // After a confirmed run lists the SAVE button, a run whose options are cancelled also
            // leaves one row in the pane.
            Assert.Single(Analyze());
            Assert.Single(Analyze(confirm: false));
        }

        [Fact]
        public void CancelledOptionsLeaveTheTeamsOptionsAsTheyAre()
        {
            // The seeded team option must keep its value after the options window is cancelled.
            TeamRow("AnalysisOptions", ("OperationID", 2), ("OptionID", "_OKCaption"), ("OptionValue", "Fine"));
            Analyze(confirm: false);
            DAO.Recordset rs = team.OpenRecordset("SELECT OptionValue FROM AnalysisOptions WHERE OptionID = '_OKCaption'", DAO.RecordsetTypeEnum.dbOpenSnapshot);
            Assert.Equal("Fine", rs.Fields["OptionValue"].Value);
            rs.Close();
        }

        [Fact]
        public void AllCapsRuleReportsAnUpperCaseCaptionWithAHotkey()
        {
            Rules("AnalyzeAllCaps");
            Add<Button>("btnExit", "E&XIT", 10, 10);
            // E&XIT is upper case apart from its ampersand, and the hotkey does not keep the rule
            // from reporting it.
            Assert.Equal(new[] { "The <btnExit> control has the caption property value in upper case [btnExit]" }, Analyze());
        }

        [Fact]
        public void StandardPropertiesFolderIsSavedAndReadBackUnderItsNewName()
        {
            // A folder already in the team database shows that the new one is added beside it.
            TeamRow("CtlFolders", ("Name", "Buttons"), ("Kind", 1));
            StandardProperties((tree, window) =>
            {
                // Add Folder places a node named New Folder under the Controls root in edit mode;
                // typing into the tree's edit box and ending the edit without cancelling renames
                // it.
                tree.SelectedNode = tree.Nodes["R_Controls"];
                ((Button)window.Controls.Find("btnAddFolder", true).Single()).PerformClick();
                TreeNode added = tree.SelectedNode;
                Assert.Equal("New Folder", added.Text);
                tree.Controls.OfType<TextBox>().Single().Text = "Grids";
                added.EndEdit(false);
            });
            // Opening the window a second time reads the folders back from the team database, so
            // the rename must have been saved.
            Assert.Equal(new[] { "Buttons", "Grids" }, StandardProperties().Folders);
        }

        [Fact]
        public void StandardPropertiesNewFolderWithoutAPlaceSaysSoAndAddsNothing()
        {
            var (_, messages) = StandardProperties((tree, window) =>
            {
                tree.SelectedNode = null;
                ((Button)window.Controls.Find("btnAddFolder", true).Single()).PerformClick();
            });
            // With no node selected, Add Folder shows a single message box with the asserted title
            // and adds no folder.
            Assert.Equal("CodeSMART", messages);
            Assert.Empty(StandardProperties().Folders);
        }

        [Fact]
        public void StandardPropertiesAddAndRemovePropertyAfterTheTypeChangedOrWithAnEmptyGrid()
        {
            string[] added = null;
            // -1 and null show whether the answer ran as far as each assignment.
            int left = -1;
            Exception error = null;
            // Record.Exception catches a failure inside the window's handler, where it would
            // otherwise escape from the timer tick instead of failing this test.
            StandardProperties((tree, window) => error = Record.Exception(() =>
            {
                var types = (ComboBox)window.Controls.Find("cmbControls", true).Single();
                var list = (CheckedListBox)window.Controls.Find("checkedListBox1", true).Single();
                var grid = (PropertyGrid)window.Controls.Find("propGrid", true).Single();
                var remove = (Button)window.Controls.Find("btnRemoveProp", true).Single();
                // Remove is clicked first while the grid is empty, which must not throw.
                remove.PerformClick();
                // Types are chosen by assembly-qualified name; Button is added with DialogResult
                // and Text checked.
                types.SelectedItem = typeof(Button).AssemblyQualifiedName;
                ((Button)window.Controls.Find("btnAddControl", true).Single()).PerformClick();
                list.SetItemChecked(list.Items.IndexOf("DialogResult"), true);
                list.SetItemChecked(list.Items.IndexOf("Text"), true);
                // The type then changes to Label before Add Property, so only Text, which a Label
                // also has, ends up in the grid.
                types.SelectedItem = typeof(Label).AssemblyQualifiedName;
                ((Button)window.Controls.Find("btnAddProp", true).Single()).PerformClick();
                added = grid.SelectedGridItem.Parent.GridItems.Cast<GridItem>().Select(i => i.Label).ToArray();
                remove.PerformClick();
                // After removing, the selected object of the grid has no properties left.
                left = System.ComponentModel.TypeDescriptor.GetProperties(grid.SelectedObject).Count;
            }));
            Assert.Null(error);
            Assert.Equal(new[] { "Text" }, added);
            Assert.Equal(0, left);
        }

        [Fact]
        public void DesignersBackColorIsCheckedAgainstTheTeamsColorForItsType()
        {
            Rules("AnalyzeNonSystemColor", "AnalyzeBackColor");
            TeamRow("NonSysExceptions", ("Property", "TransparencyKey"));
            // With the TransparencyKey exception and no BackExceptions row, the form gives no row.
            Assert.Empty(Analyze());
            TeamRow("BackExceptions", ("FullName", host.RootComponent.GetType().FullName), ("BackColor", 0x123456), ("VSVersion", "8.0"));
            // Once the form's type has a team back color for version 8.0, the designer's BackColor
            // is reported, with an empty control.
            Assert.Equal(new[] { "The <OrderForm.cs> designer has a nonstandard value for the <BackColor> property []" }, Analyze());
        }

        [Fact]
        public void MarginsRuleMeasuresTheRightEdgeInsideTheFrame()
        {
            Rules("AnalyzeDesignerMargins");
            ((Form)host.RootComponent).ClientSize = new System.Drawing.Size(300, 200);
            Add<Button>("btnFind", "&Find", 12, 12);
            Button close = Add<Button>("btnClose", "&Close", 300 - 12 - 75, 200 - 12 - 23);
            Assert.Empty(Analyze());
            close.Left -= 3;
            // The client area is 300 by 200, and the close button sits at 300 - 12 - 75 = 213 and
            // 200 - 12 - 23 = 165, so it has 12 pixels on the right and bottom. Moving it 3 pixels
            // to the left leaves 15 pixels inside the frame, which the rule reports against 12.
            Assert.Equal(new[] { "The distance between <btnClose> and the designer right edge is nonstandard: 15 pixels (it should be 12) [btnClose]" }, Analyze());
        }

        [Fact]
        public void BrowseInCodeSelectsTheRowsControlAndWithoutARowNothing()
        {
            Rules("AnalyzeEmptyCaption");
            Label name = Add<Label>("lblName", "", 10, 40);
            Analyze();
            var selection = (ISelectionService)host.GetService(typeof(ISelectionService));
            selection.SetSelectedComponents(new object[] { host.RootComponent });
            // With only the form selected and no row selected, the command still returns true and
            // leaves the form selected.
            Assert.True(designer.HandleCommand("ResultPane_BrowseInCode"));
            Assert.Same(host.RootComponent, selection.PrimarySelection);
            Pane().Items[0].Selected = true;
            Assert.True(designer.HandleCommand("ResultPane_BrowseInCode"));
            // With the first row selected, the command selects lblName in the designer.
            Assert.Same(name, selection.PrimarySelection);
        }

        [Fact]
        public void FormRulesCheckCaptionStartPositionMinimumSizeAndDefaultButtons()
        {
            Rules("AnalyzeFormCaption", "AnalyzeDCExistence", "AnalyzeStartUpPosition", "AnalyzeSizeableFormsMinSize");
            var root = (Form)host.RootComponent;
            root.Text = "Form12";
            root.StartPosition = FormStartPosition.Manual;
            root.AcceptButton = Add<Button>("btnOK", "&OK", 10, 10);
            string[] rows = Analyze();
            // Four rows appear: the default-looking caption Form12, the Manual start position, the
            // sizeable form without MinimumSize, and the accept button with no cancel button.
            Assert.True(4 == rows.Length, string.Join("\n", rows));
            Assert.Contains(rows, r => r.Contains("caption seems to have the default value"));
            Assert.Contains(rows, r => r.Contains("StartPosition property is set to 'Manual'"));
            Assert.Contains(rows, r => r.Contains("MinimumSize property not explicitly set"));
            Assert.Contains(rows, r => r.Contains("doesn't have the 'CancelButton' property set"));
            root.Text = "Orders";
            root.FormBorderStyle = FormBorderStyle.FixedDialog;
            root.StartPosition = FormStartPosition.CenterParent;
            root.CancelButton = root.AcceptButton;
            // Changing the caption, border, start position and cancel button together clears all
            // four rows.
            Assert.Empty(Analyze());
        }

        [Fact]
        public void HotkeyRulesCheckMnemonicsStandardHotkeysAndOkCancelButtons()
        {
            Rules("AnalyzeHotkeys", "AnalyzeOkCancel", "AnalyzeStandardHotkeys");
            ((Form)host.RootComponent).AcceptButton = Add<Button>("btnOK", "&OK", 200, 10);
            Add<Button>("btnCancel", "Cancel", 200, 40);
            Add<Button>("btnHelp", "He&lp", 200, 70);
            string[] rows = Analyze();
            // Four rows appear: btnCancel has no hotkey, lacks the standard Cancel hotkey and is
            // not the form's cancel button, and He&lp has a hotkey other than the expected one;
            // &OK gives no row.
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
            Add<Label>("lblName", "Name:", 10, 10).TabIndex = 0;
            Add<TextBox>("txtName", "", 90, 10).TabIndex = 1;
            // The label comes before the text box in tab order and its caption has no ampersand,
            // so it is reported.
            Assert.Equal(new[] { "The control <lblName> doesn't appear to have a hotkey - make sure this is not a mistake [lblName]" }, Analyze());
        }

        [Fact]
        public void TabOrderRuleFollowsTheRowsTopToBottomAndLeftToRight()
        {
            Rules("AnalyzeTabOrder");
            TextBox name = Add<TextBox>("txtName", "", 10, 10);
            TextBox city = Add<TextBox>("txtCity", "", 120, 12);
            TextBox notes = Add<TextBox>("txtNotes", "", 10, 60);
            name.TabIndex = 0;
            city.TabIndex = 1;
            notes.TabIndex = 2;
            // Name at top 10 and city at top 12 count as one row and notes at top 60 as the next,
            // so tab indexes 0, 1, 2 are correct.
            Assert.Empty(Analyze());
            city.TabIndex = 2;
            notes.TabIndex = 1;
            // Giving notes 1 and city 2 jumps to the next row before finishing the first, and this
            // is reported against the designer.
            Assert.Equal(new[] { "The <OrderForm.cs> designer appears to have an incorrect tab order - make sure this is not the case []" }, Analyze());
        }

        [Fact]
        public void TabOrderRuleTakesEachRowWholeBeforeTheNextRow()
        {
            Rules("AnalyzeTabOrder");
            Add<TextBox>("txtName", "", 10, 10).TabIndex = 0;
            TextBox city = Add<TextBox>("txtCity", "", 500, 10);
            TextBox notes = Add<TextBox>("txtNotes", "", 10, 40);
            city.TabIndex = 1;
            notes.TabIndex = 2;
            // Name and city at top 10 form one row, with city far to the right, and notes at 40
            // the next, so 0, 1, 2 passes.
            Assert.Empty(Analyze());
            // The second row's right control sits a little lower than its left one.
            city.Location = new System.Drawing.Point(10, 60);
            notes.Location = new System.Drawing.Point(120, 62);
            // Now the second row holds city at (10, 60) and notes at (120, 62); left to right it
            // still matches tab indexes 1 and 2.
            Assert.Empty(Analyze());
        }

        [Fact]
        public void ControlColorAndFontRulesCheckAgainstSystemColorsTheTeamsExceptionsAndTheTeamsFont()
        {
            Rules("AnalyzeNonSystemColor", "AnalyzeBackColor", "AnalyzeFont");
            var root = (Form)host.RootComponent;
            // The form's font is set so the team's _FontName option can carry the same name.
            root.Font = new System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, 8.25f);
            Add<Button>("btnRed", "&Red", 10, 10).BackColor = System.Drawing.Color.Red;
            Add<Button>("btnTinted", "&Tinted", 10, 40).BackColor = System.Drawing.ColorTranslator.FromWin32(0x123456);
            Add<Label>("lblTitle", "&Title", 10, 70).Font = new System.Drawing.Font(System.Drawing.FontFamily.GenericSerif, 10f);
            TeamRow("BackExceptions", ("FullName", "System.Windows.Forms.Button"), ("BackColor", 0x123456), ("VSVersion", "8.0"));
            TeamRow("NonSysExceptions", ("Property", "TransparencyKey"));
            TeamRow("AnalysisOptions", ("OperationID", 2), ("OptionID", "_FontName"), ("OptionValue", root.Font.Name));
            string[] rows = Analyze();
            // Four rows appear. Red is non-system and not the team's back color for Button. The
            // tinted button is non-system but matches the team's Button exception, so it has no
            // nonstandard row. lblTitle's serif 10pt font differs from the team's font.
            Assert.True(4 == rows.Length, string.Join("\n", rows));
            Assert.Contains("The <btnRed> control has a non-system value for the <BackColor> property [btnRed]", rows);
            Assert.Contains("The <btnRed> control has a nonstandard value for the <BackColor> property [btnRed]", rows);
            Assert.Contains("The <btnTinted> control has a non-system value for the <BackColor> property [btnTinted]", rows);
            Assert.Contains(rows, r => r.StartsWith("The <lblTitle> control has a nonstandard value for the 'Font' property") && r.Contains(", 10pt'"));
        }
    }
}
