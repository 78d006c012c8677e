using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using SyvoRix.CodeSMART2008_2K3.CodeAnalyzer;
using VisualStudioStandIn;
using Xunit;

namespace SyvoRix.Tests
{
    /// <summary>
    /// The VS 2003 edition's code analyzer (085) analyses the stand-in IDE's documents through its analyzer and
    /// grammar components (MeldeZa), which the COM stand-ins create, and lists its findings in their tool window.
    /// </summary>
    public class SyvoRixCodeSMART20082K3CodeAnalyTests
    {
        /// <summary>
        /// A settings store as the add-in hands it in (HKCU), kept in memory.
        /// </summary>
        private sealed class Settings : SolvaRen.CAppSettings
        {
            /// <summary>
            /// Keys are stored as "Section\Key", the same join that GetSetting and SaveSetting
            /// build, so a test pre-fills an option as, for example, "CodeAnalyzer\\Scope".
            /// </summary>
            public readonly Dictionary<string, object> Values = new Dictionary<string, object>();
            public SolvaRen.ESettingsRoot RootKey { get; set; }
            public string MainBranch { get; set; }
            public string CompanyName { get; set; }
            public string AppName { get; set; }
            /// <summary>
            /// Always reports no error, because nothing in this store calls an API that could fail.
            /// </summary>
            public int LastApiError { get { return 0; } }
            /// <summary>
            /// The company and application names are ignored: the dictionary alone decides what a
            /// lookup returns.
            /// </summary>
            public void Init(ref string CompanyName, ref string AppName) { }
            /// <summary>
            /// A key the test never filled returns the caller's Default unchanged, so an empty
            /// store makes the analyzer run on its own defaults.
            /// </summary>
            public object GetSetting(ref string Section, ref string Key, ref object Default)
            {
                object value;
                return Values.TryGetValue(Section + "\\" + Key, out value) ? value : Default;
            }
            /// <summary>
            /// A repeated save overwrites the earlier value under the same joined key rather than
            /// adding a second entry.
            /// </summary>
            public void SaveSetting(ref string Section, ref string Key, ref object Setting) { Values[Section + "\\" + Key] = Setting; }
        }

        /// <summary>
        /// The IDE opened over the files (one file is the active document, more are a solution) and the analyzer
        /// that the add-in's Connect makes, once the command bar images are set up as at its start.
        /// </summary>
        private sealed class Session
        {
            public readonly StandInIde Ide;
            public readonly CodeAnalyzer Analyzer;

            public Session(Settings settings, params (string Name, string Text)[] files)
            {
                ComStandIns.ComStandIns.Register();
                // A null argument becomes an empty store, so every option falls back to the
                // default the analyzer asks with.
                settings = settings ?? new Settings();
                string folder = IdeFiles.Folder(files);
                // Templates are taken from the folder that holds the assembly containing Utils.
                string templates = Path.GetDirectoryName(typeof(SyvoRix.CodeSMART2008_2K3.Globals.Utils).Assembly.Location);
                // The assertion stops the test before OpenDatabase if creating the database in the
                // test folder reports failure, so a missing Team.mdb shows up here and not later.
                Assert.True(SyvoRix.CodeSMART2008_2K3.Globals.Utils.CreateDatabaseFromDtd(true, templates, folder));
                DAO.Workspace workspace = new DAO.DBEngine().CreateWorkspace("CodeSMART", "admin", "");
                DAO.Database team = workspace.OpenDatabase(Path.Combine(folder, "Team.mdb"));
                // A single file opens as the active document, while several files open as the
                // folder, which the IDE treats as a solution.
                Ide = StandInIde.Open(files.Length == 1 ? Path.Combine(folder, files[0].Name) : folder);
                EnvDTE.AddIn addin = Ide.AddAddIn("AxtCs2008_2K3.Connect", null);
                // The command bar images must be set up before the analyzer is constructed on the
                // next line, as at the add-in's start.
                SyvoRix.CodeSMART2008_2K3.Globals.CbrButtonInitializer.CommandbarFaceCopierEngine_Init((EnvDTE.DTE)Ide.Dte, addin, settings);
                // The second settings store is a fresh empty one, so whatever the analyzer reads
                // from it is always its default.
                Analyzer = new CodeAnalyzer((EnvDTE.DTE)Ide.Dte, addin, settings, new Settings(), workspace, team);
            }

            /// <summary>The rows of the results window as "category|kind|line|information|name".</summary>
            public List<string> Rows()
            {
                // Single throws unless exactly one tool window has this caption. The window's
                // Object is a Control whose first child is the results ListView.
                var grid = (ListView)((Control)Ide.ToolWindowsMade.Single(w => w.Caption == "Code Analyzer Problems").Object).Controls[0];
                return grid.Items.Cast<ListViewItem>().Select(i => string.Join("|", i.SubItems[0].Text, i.SubItems[1].Text, i.SubItems[4].Text, i.SubItems[5].Text, i.SubItems[2].Text)).ToList();
            }
        }

        /// <summary>
        /// Runs one analysis through the same command a user gives. The rows are copied into a list
        /// by ToList before Shutdown, so the caller can still inspect them afterwards.
        /// </summary>
        private static List<string> Analyze(Settings settings, params (string Name, string Text)[] files)
        {
            var session = new Session(settings, files);
            Assert.True(session.Analyzer.HandleCommand("CodeAnalyzer"));
            List<string> rows = session.Rows();
            session.Analyzer.Shutdown();
            return rows;
        }

        [Fact]
        public void SolutionAnalysisListsDeadCodeAndComplexity()
        {
            string shapes = string.Join("\r\n",
                "namespace Shapes",
                "{",
                "    public class Circle",
                "    {",
                "        private double radius;",
                "        public double Area()",
                "        {",
                "            if (radius < 0)",
                "            {",
                "            }",
                "            return 3.14 * radius * radius;",
                "        }",
                "        private double Unused()",
                "        {",
                "            return radius;",
                "        }",
                "    }",
                "}");
            string square = string.Join("\r\n",
                "namespace Shapes",
                "{",
                "    public class Square",
                "    {",
                "        private int side;",
                "        public int Area()",
                "        {",
                "            return side * side;",
                "        }",
                "    }",
                "}");
            var settings = new Settings();
            // The scope value 4 is given together with two files, so the IDE opens the folder as a
            // solution.
            settings.Values["CodeAnalyzer\\Scope"] = 4;
            List<string> rows = Analyze(settings, ("Circle.cs", shapes), ("Square.cs", square));
            Assert.Contains("Dead Code|7|13||Unused", rows);
            Assert.Contains(rows, r => r.StartsWith("Code Complexity|1|8|if|"));
            // The fields radius and side are both read in their classes, so neither is listed as
            // dead code.
            Assert.DoesNotContain(rows, r => r.EndsWith("|radius") || r.EndsWith("|side"));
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
            Assert.Equal(new[] { "Code Complexity|1|4|case" }, Analyze(null, ("Dial.vb", vb)).Where(r => r.StartsWith("Code Complexity|1|")).Select(r => string.Join("|", r.Split('|').Take(4))).ToArray());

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
            Assert.Equal(new[] { "Code Complexity|1|7|case" }, Analyze(null, ("Dial.cs", cs)).Where(r => r.StartsWith("Code Complexity|1|")).Select(r => string.Join("|", r.Split('|').Take(4))).ToArray());
        }

        [Fact]
        public void ResultsPaneBrowsesToAFindingRefreshesClearsAndHides()
        {
            string source = string.Join("\r\n",
                "class Counter",
                "{",
                "    private int total;",
                "    public int Add(int value)",
                "    {",
                "        total += value;",
                "        return total;",
                "    }",
                "    private int Twice()",
                "    {",
                "        return total * 2;",
                "    }",
                "}");
            // Built by hand rather than through Analyze, so the same session can take several
            // commands in turn.
            var session = new Session(null, ("Counter.cs", source));
            Assert.True(session.Analyzer.HandleCommand("CodeAnalyzer"));
            Assert.True(session.Analyzer.IsVisible());
            Assert.Equal(new[] { "Dead Code|7|9||Twice" }, session.Rows());

            session.Ide.MoveTo(1, 1);
            Assert.True(session.Analyzer.HandleCommand("ResultPane_BrowseInCode"));
            Assert.Equal(9, ((EnvDTE.TextSelection)session.Ide.Dte.ActiveDocument.Selection).ActivePoint.Line);

            Assert.True(session.Analyzer.HandleCommand("ResultPane_Clear"));
            Assert.Empty(session.Rows());

            // Twice put to use, a refresh of the same document finds nothing.
            Assert.True(session.Analyzer.HandleCommand("CodeAnalyzer"));
            // One row is expected again after the clear: the Twice finding.
            Assert.Single(session.Rows());
            session.Ide.MoveTo(7, 9);
            session.Ide.Type("Twice();\r\n        ");
            Assert.True(session.Analyzer.HandleCommand("ResultPane_Refresh"));
            Assert.Empty(session.Rows());
            Assert.True(session.Analyzer.HandleCommand("ResultPane_Hide"));
            Assert.False(session.Analyzer.IsVisible());
            // A command name the analyzer does not handle returns false.
            Assert.False(session.Analyzer.HandleCommand("ResultPane_Unknown"));
            session.Analyzer.Shutdown();
        }

        [Fact]
        public void DeadCodeSparesAnInterfacesParametersAndFollowsItsOptions()
        {
            string source = string.Join("\r\n",
                "namespace Shop",
                "{",
                "    public interface IPriced",
                "    {",
                "        decimal Price(int quantity);",
                "    }",
                "    public class Item : IPriced",
                "    {",
                "        private decimal unit;",
                "        public decimal Price(int quantity)",
                "        {",
                "            return this.unit;",
                "        }",
                "        private decimal Tax(decimal rate, int days)",
                "        {",
                "            return unit * rate;",
                "        }",
                "        private void Log()",
                "        {",
                "        }",
                "        public decimal Total()",
                "        {",
                "            return Tax(2m, 0) + unit;",
                "        }",
                "    }",
                "}");
            // The unused parameter of the interface's method is spared, the other one and the empty method are not.
            List<string> dead = Analyze(null, ("Shop.cs", source)).Where(r => r.StartsWith("Dead Code|")).ToList();
            // OrderBy makes the comparison independent of the order in which the analyzer lists
            // rows.
            Assert.Equal(new[] { "Dead Code|3|14||days", "Dead Code|7|18||Log" }, dead.OrderBy(r => r).ToArray());

            // Turned off in the options, unused methods are not listed.
            var settings = new Settings();
            settings.Values["CodeAnalyzer\\DeadCode\\Method"] = 0;
            Assert.Equal(new[] { "Dead Code|3|14||days" }, Analyze(settings, ("Shop.cs", source)).Where(r => r.StartsWith("Dead Code|")).ToArray());
        }

        [Fact]
        public void MethodScopeAnalysesTheMethodAtTheCaretOnly()
        {
            string source = string.Join("\r\n",
                "namespace Gates",
                "{",
                "    class Gate",
                "    {",
                "        public void Open(bool now)",
                "        {",
                "            if (now)",
                "            {",
                "            }",
                "        }",
                "        public void Close(bool now)",
                "        {",
                "            while (now)",
                "            {",
                "            }",
                "        }",
                "    }",
                "}");
            var settings = new Settings();
            // With scope 0, the caret's position decides what is analysed, so it has to be placed
            // before the command runs.
            settings.Values["CodeAnalyzer\\Scope"] = 0;
            var session = new Session(settings, ("Gates.cs", source));
            session.Ide.MoveTo(13, 13);
            Assert.True(session.Analyzer.HandleCommand("CodeAnalyzer"));
            // Take(4) drops the name field before comparing.
            Assert.Equal(new[] { "Code Complexity|1|13|while" }, session.Rows().Select(r => string.Join("|", r.Split('|').Take(4))).ToArray());
            session.Analyzer.Shutdown();
        }

        [Fact]
        public void VisualBasicOldFunctionsAreListedAsProblemsAndReplaceAsOptimization()
        {
            string source = string.Join("\r\n",
                "Public Class Label",
                "    Private caption As String",
                "    Public Function Format(ByVal name As String) As String",
                "        Dim text As String = Microsoft.VisualBasic.Left(name, 3)",
                "        caption = Microsoft.VisualBasic.Replace(text, \" \", \"_\")",
                "        Select Case caption",
                "            Case \"a\"",
                "                Return text",
                "        End Select",
                "        Return caption",
                "    End Function",
                "End Class");
            // Left and Replace are old VB functions, Replace also a speed matter; the Select has no Case Else.
            Assert.Equal(new[] { "Potential Problems|11|4|Left|Left", "Potential Problems|11|5|Replace|Replace", "Potential Problems|5|6|vb|", "Speed Optimization|1|5|Replace|Replace" },
                Analyze(null, ("Label.vb", source)).Select(r => r.StartsWith("Potential Problems|5|") ? r.Substring(0, r.LastIndexOf('|') + 1) : r).OrderBy(r => r, System.StringComparer.Ordinal).ToArray());
        }

        /// <summary>
        /// The rows are compared in the order the analyzer lists them, with no sorting.
        /// </summary>
        [Fact]
        public void EqualsOverriddenWithoutGetHashCodeIsListedWhicheverComesFirst()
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
            // Money overrides Equals alone; Point overrides both, GetHashCode first.
            Assert.Equal(new[] { "Potential Problems|7|3|Equals|Money" }, Analyze(null, ("Kit.cs", source)).Where(r => r.StartsWith("Potential Problems|")).ToArray());
        }

        [Fact]
        public void AbstractMethodsAreNotListedAsHavingNoFunctionality()
        {
            string source = string.Join("\r\n",
                "public abstract class Meter",
                "{",
                "    public abstract void Read();",
                "    public void Reset()",
                "    {",
                "    }",
                "}");
            // Read has no body to do anything in; only the empty Reset is listed.
            Assert.Equal(new[] { "Code Complexity|0|4||Reset" }, Analyze(null, ("Meter.cs", source)).Where(r => r.StartsWith("Code Complexity|")).ToArray());
            source = string.Join("\r\n",
                "Public MustInherit Class Meter",
                "    Public MustOverride Sub Read()",
                "    Public Sub Reset()",
                "    End Sub",
                "End Class");
            Assert.Equal(new[] { "Code Complexity|0|3||Reset" }, Analyze(null, ("Meter.vb", source)).Where(r => r.StartsWith("Code Complexity|")).ToArray());
        }
    }
}
