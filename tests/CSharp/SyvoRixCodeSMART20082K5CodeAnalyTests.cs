/*
 * Tests the code analyzer end to end. Each test writes source files into a folder, builds Team.mdb
 * from its templates in that folder and opens the files in StandInIde. It then constructs
 * CodeAnalyzer with the DTE, an add-in, one CAppSettings object for both settings arguments, the
 * team database and its workspace. HandleCommand("CodeAnalyzer") runs an analysis, and Rows reads
 * the results ListView of the "Code Analyzer Problems" tool window back as text for the asserts.
 * Settings live under a registry key named per instance, so Set changes only this test's options,
 * and Dispose shuts the analyzer down and deletes that key.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using SyvoRix.CodeSMART2008_2K5.CodeAnalyzer;
using StandInIde = VisualStudioStandIn.StandInIde;
using Xunit;

namespace SyvoRix.Tests
{
    /// <summary>
    /// The code analyzer of the 2K5 edition (020) analyses the stand-in IDE's documents through the 2K5 grammar and
    /// results components (LordaRex), which the COM stand-ins create, and lists its findings in its tool window.
    /// </summary>
    public class SyvoRixCodeSMART20082K5CodeAnalyTests : IDisposable
    {
        /// <summary>
        /// A new GUID per instance gives every test, each of which xUnit runs on a fresh instance,
        /// its own settings key; Dispose deletes exactly this key.
        /// </summary>
        private readonly string appName = "CodeSMART 2K5 CodeAnaly Tests " + Guid.NewGuid().ToString("N");
        private readonly CyvaTor.CAppSettings settings;
        private StandInIde ide;
        private CodeAnalyzer analyzer;

        public SyvoRixCodeSMART20082K5CodeAnalyTests()
        {
            ComStandIns.ComStandIns.Register();
            // CompanyName and AppName together select the key under the current user that Dispose
            // deletes.
            settings = new CyvaTor.CAppSettingsClass();
            settings.CompanyName = "SyvoRix";
            settings.AppName = appName;
        }

        public void Dispose()
        {
            // Null-conditional because a test that failed before Open never made an analyzer.
            analyzer?.Shutdown();
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(@"Software\SyvoRix\" + appName, false);
        }

        private void Set(string section, string key, object value)
        {
            // SaveSetting takes all three arguments by ref; the method's own parameters serve as
            // those variables.
            settings.SaveSetting(ref section, ref key, ref value);
        }

        /// <summary>Opens the files (one is the active document, more are a solution) and makes the analyzer as the add-in does.</summary>
        private void Open(params (string Name, string Text)[] files)
        {
            string folder = IdeFiles.Folder(files);
            // The database templates are looked for in the folder of the analyzer's assembly file.
            string templates = Path.GetDirectoryName(typeof(SyvoRix.CodeSMART2008_2K5.Globals.Utils).Assembly.Location);
            // With true, the team database is built in the source folder; it is then opened as
            // Team.mdb through a new DAO workspace.
            Assert.True(SyvoRix.CodeSMART2008_2K5.Globals.Utils.CreateDatabaseFromDtd(true, templates, folder));
            DAO.Workspace workspace = new DAO.DBEngine().CreateWorkspace("CodeSMART", "admin", "");
            DAO.Database team = workspace.OpenDatabase(Path.Combine(folder, "Team.mdb"));
            ide = StandInIde.Open(files.Length == 1 ? Path.Combine(folder, files[0].Name) : folder);
            // Its five marker engines need the editor's text manager, which the stand-in IDE hasn't: each says so in a box.
            ModalWindows.Answering(() => analyzer = new CodeAnalyzer((EnvDTE.DTE)ide.Dte, ide.AddAddIn("AxtCs2008_2K5.Connect", null), settings, settings, team, workspace, null));
        }

        /// <summary>The rows of the results window as "category|kind|line|information|name".</summary>
        private List<string> Rows()
        {
            // The tool window is found by caption among the windows that the IDE made, and its
            // first control is the results ListView.
            var grid = (ListView)((Control)ide.ToolWindowsMade.Single(w => w.Caption == "Code Analyzer Problems").Object).Controls[0];
            return grid.Items.Cast<ListViewItem>().Select(i => string.Join("|", i.SubItems[0].Text, i.SubItems[1].Text, i.SubItems[4].Text, i.SubItems[5].Text, i.SubItems[2].Text)).ToList();
        }

        [Fact]
        public void SolutionAnalysisListsTheDeadMethodAndTheInterfaceWithoutPrefix()
        {
            string shapes = "namespace Shapes\r\n{\r\n    public interface Shape\r\n    {\r\n        double Area();\r\n    }\r\n}\r\n";
            string circle = string.Join("\r\n",
                "namespace Shapes",
                "{",
                "    public class Circle : Shape",
                "    {",
                "        private double radius;",
                "        public double Area()",
                "        {",
                "            return 3.14 * radius * radius;",
                "        }",
                "        private double Unused()",
                "        {",
                "            return radius;",
                "        }",
                "    }",
                "}");
            // Scope is saved before Open makes the analyzer; with two files the IDE opens the
            // folder, so the interface and its implementer lie in different files of one analysis.
            Set("CodeAnalyzer", "Scope", 4);
            Open(("Shapes.cs", shapes), ("Circle.cs", circle));
            Assert.True(analyzer.HandleCommand("CodeAnalyzer"));
            List<string> rows = Rows();
            Assert.Contains("Dead Code|7|10||Unused", rows);
            // The interface Shape is expected under Coding Standards kind 1, while the read field
            // radius and the implemented Area must not be listed.
            Assert.Contains(rows, r => r.StartsWith("Coding Standards|1|") && r.EndsWith("|Shape"));
            Assert.DoesNotContain(rows, r => r.EndsWith("|radius") || r.EndsWith("|Area"));
        }

        [Fact]
        public void EmptyCasesAreWeighedByTheirOwnSelectsCaseElse()
        {
            // Two Selects in one method: the empty Case beside a Case Else with a body is listed, the empty Case of
            // the Select without Case Else is not.
            string vb = string.Join("\r\n",
                "Public Class Dial",
                "    Public Function Turn(ByVal a As Integer, ByVal b As Integer) As Integer",
                "        Select Case a",
                "            Case 1",
                "            Case Else",
                "                Return 1",
                "        End Select",
                "        Select Case b",
                "            Case 1",
                "            Case 2",
                "                Return 2",
                "        End Select",
                "        Return 0",
                "    End Function",
                "End Class");
            Open(("Dial.vb", vb));
            Assert.True(analyzer.HandleCommand("CodeAnalyzer"));
            Assert.Equal(new[] { "Code Complexity|1|4|case" }, Rows().Where(r => r.StartsWith("Code Complexity|1|")).Select(r => string.Join("|", r.Split('|').Take(4))).ToArray());
            // The first analyzer is shut down before Open replaces it with a new IDE and analyzer;
            // Dispose then shuts down only the second one.
            analyzer.Shutdown();

            // The same with two switches.
            string cs = string.Join("\r\n",
                "class Dial",
                "{",
                "    public int Turn(int a, int b)",
                "    {",
                "        switch (a)",
                "        {",
                "            case 1:",
                "                break;",
                "            default:",
                "                return 1;",
                "        }",
                "        switch (b)",
                "        {",
                "            case 1:",
                "                break;",
                "            case 2:",
                "                return 2;",
                "        }",
                "        return 0;",
                "    }",
                "}");
            Open(("Dial.cs", cs));
            Assert.True(analyzer.HandleCommand("CodeAnalyzer"));
            Assert.Equal(new[] { "Code Complexity|1|7|case" }, Rows().Where(r => r.StartsWith("Code Complexity|1|")).Select(r => string.Join("|", r.Split('|').Take(4))).ToArray());
        }

        [Fact]
        public void ResultsPaneBrowsesToAFindingAndClears()
        {
            string source = "class Counter\r\n{\r\n    private int total;\r\n    public int Add(int value)\r\n    {\r\n        total += value;\r\n        return total;\r\n    }\r\n    private int Twice()\r\n    {\r\n        return total * 2;\r\n    }\r\n}\r\n";
            Open(("Counter.cs", source));
            int browsed = 0;
            // The handler keeps the line that SelectInCode carries, so the event and the editor's
            // caret can be checked separately.
            analyzer.SelectInCode += (sender, e) => browsed = e.line;
            Assert.True(analyzer.HandleCommand("CodeAnalyzer"));
            Assert.True(analyzer.IsVisible());
            Assert.Equal(new[] { "Dead Code|7|9||Twice" }, Rows());
            Assert.True(analyzer.HandleCommand("ResultPane_BrowseInCode"));
            Assert.Equal(9, browsed);
            Assert.Equal(9, ((EnvDTE.TextSelection)ide.Dte.ActiveDocument.Selection).ActivePoint.Line);
            // The evaluation version has no refresh: it says so and the list stays.
            Assert.Equal("CodeSMART", ModalWindows.Answering(() => analyzer.HandleCommand("ResultPane_Refresh")));
            Assert.Single(Rows());
            Assert.True(analyzer.HandleCommand("ResultPane_Clear"));
            Assert.Empty(Rows());
            Assert.True(analyzer.HandleCommand("ResultPane_Hide"));
            Assert.False(analyzer.IsVisible());
            // An unknown command name is not handled and yields false.
            Assert.False(analyzer.HandleCommand("ResultPane_Unknown"));
        }

        [Fact]
        public void VisualBasicLoopsNestedTooDeepAndOldFunctions()
        {
            string source = string.Join("\r\n",
                "Public Class Grid",
                "    Public Function Fill(ByVal size As Integer) As String",
                "        Dim text As String = \"\"",
                "        Dim cells() As Integer",
                "        For i As Integer = 1 To size",
                "            For j As Integer = 1 To size",
                "                Do While j < size",
                "                    While i < j",
                "                        For k As Integer = 1 To size",
                "                            ReDim cells(k)",
                "                            text = Microsoft.VisualBasic.Left(text, k)",
                "                        Next",
                "                    End While",
                "                Loop",
                "            Next",
                "        Next",
                "        Return Microsoft.VisualBasic.Replace(text, \" \", \"_\")",
                "    End Function",
                "End Class");
            Open(("Grid.vb", source));
            Assert.True(analyzer.HandleCommand("CodeAnalyzer"));
            // The fifth loop deep, the ReDim in a loop, and the old VB functions (Replace also as a speed matter).
            Assert.Equal(new[] { "Code Complexity|9|9|For:5", "Potential Problems|11|11|Left", "Potential Problems|11|17|Replace", "Speed Optimization|1|17|Replace", "Speed Optimization|9|10|ReDim cells(k)" },
                Rows().Select(r => string.Join("|", r.Split('|').Take(4))).OrderBy(r => r, StringComparer.Ordinal).ToArray());
        }

        [Fact]
        public void DeadCodeOptionsLeaveOutWhatIsTurnedOff()
        {
            string source = "class Store\r\n{\r\n    private int stock;\r\n    private int count;\r\n    public int Count()\r\n    {\r\n        return count;\r\n    }\r\n    private void Log(int level)\r\n    {\r\n    }\r\n}\r\n";
            Open(("Store.cs", source));
            Assert.True(analyzer.HandleCommand("CodeAnalyzer"));
            Assert.Equal(new[] { "Dead Code|3|9||level", "Dead Code|4|3||stock", "Dead Code|7|9||Log" }, Rows().Where(r => r.StartsWith("Dead Code|")).OrderBy(r => r, StringComparer.Ordinal).ToArray());
            // Unused methods turned off, the next analysis lists the rest.
            Set(@"CodeAnalyzer\DeadCode", "Method", 0);
            Assert.True(analyzer.HandleCommand("CodeAnalyzer"));
            Assert.Equal(new[] { "Dead Code|3|9||level", "Dead Code|4|3||stock" }, Rows().Where(r => r.StartsWith("Dead Code|")).OrderBy(r => r, StringComparer.Ordinal).ToArray());
        }

        [Fact]
        public void ShowResultsMakesTheEmptyPaneAndShutdownLetsItBeMadeAgain()
        {
            Open(("Empty.cs", "class Empty\r\n{\r\n}\r\n"));
            // Constructing the analyzer does not make its pane; ShowResults(true) makes it and
            // shows it empty.
            Assert.False(analyzer.IsCreated());
            analyzer.ShowResults(true);
            Assert.True(analyzer.IsCreated());
            Assert.True(analyzer.IsVisible());
            Assert.Empty(Rows());
            // CloseWindow only hides the pane, while Shutdown releases it, so IsCreated is false
            // again.
            analyzer.CloseWindow();
            Assert.False(analyzer.IsVisible());
            analyzer.Shutdown();
            Assert.False(analyzer.IsCreated());
        }

        [Fact]
        public void EqualsOverriddenWithoutGetHashCodeIsListed()
        {
            string source = string.Join("\r\n",
                "namespace Kit",
                "{",
                "    public class Money",
                "    {",
                "        public override bool Equals(object other)",
                "        {",
                "            return other is Money;",
                "        }",
                "    }",
                "    public class Point",
                "    {",
                "        public override int GetHashCode()",
                "        {",
                "            return 1;",
                "        }",
                "        public override bool Equals(object other)",
                "        {",
                "            return other is Point;",
                "        }",
                "    }",
                "}");
            Open(("Kit.cs", source));
            Assert.True(analyzer.HandleCommand("CodeAnalyzer"));
            // Money overrides Equals alone; Point overrides both.
            Assert.Equal(new[] { "Potential Problems|7|3|Equals|Money" }, Rows().Where(r => r.StartsWith("Potential Problems|")).ToArray());
        }
    }
}
