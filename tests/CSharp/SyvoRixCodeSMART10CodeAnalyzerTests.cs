using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using SyvoRix.CodeSMART10.CodeAnalyzer;
using VisualStudioStandIn;
using Xunit;

namespace SyvoRix.Tests
{
    /// <summary>
    /// The code analyzer (009) analyses the code of the stand-in IDE's documents through the grammar and results
    /// components (QuadaRo), which the COM stand-ins create, and lists its findings in its tool window.
    /// </summary>
    public class SyvoRixCodeSMART10CodeAnalyzerTests
    {
        /// <summary>
        /// A settings store as the add-in hands it in (HKCU), kept in memory.
        /// </summary>
        private sealed class Settings : DraraRen.CAppSettings
        {
            /// <summary>
            /// Keyed "Section\Key", e.g. "CodeAnalyzer\Scope"; tests fill it before the Session is
            /// made.
            /// </summary>
            public readonly Dictionary<string, object> Values = new Dictionary<string, object>();
            public DraraRen.ESettingsRoot RootKey { get; set; }
            public string MainBranch { get; set; }
            public string CompanyName { get; set; }
            public string AppName { get; set; }
            /// <summary>
            /// Always 0: this store never fails.
            /// </summary>
            public int LastApiError { get { return 0; } }
            /// <summary>
            /// The names handed in are ignored; the store works without them.
            /// </summary>
            public void Init(ref string CompanyName, ref string AppName) { }
            /// <summary>
            /// A key never saved gives back the caller's Default, so an empty store leaves the
            /// analyzer with its own defaults.
            /// </summary>
            public object GetSetting(ref string Section, ref string Key, ref object Default)
            {
                object value;
                return Values.TryGetValue(Section + "\\" + Key, out value) ? value : Default;
            }
            /// <summary>
            /// Overwrites any earlier value under the same key.
            /// </summary>
            public void SaveSetting(ref string Section, ref string Key, ref object Setting) { Values[Section + "\\" + Key] = Setting; }
        }

        /// <summary>
        /// The IDE opened over the files (one file is the active document, more are a solution) and the analyzer
        /// that the add-in makes, with the settings it hands in.
        /// </summary>
        private sealed class Session
        {
            /// <summary>
            /// Kept for the tests that move the caret, type text or read the tool windows the IDE
            /// made.
            /// </summary>
            public readonly StandInIde Ide;
            public readonly CodeAnalyzer Analyzer;

            /// <summary>
            /// Pass null settings to get an empty store as HKCU; the HKLM store is always a new
            /// empty one.
            /// </summary>
            public Session(Settings settings, params (string Name, string Text)[] files)
            {
                ComStandIns.ComStandIns.Register();
                string folder = IdeFiles.Folder(files);
                // The folder beside the Globals assembly, which is handed to CreateDatabaseFromDtd
                // as its templates folder.
                string templates = Path.GetDirectoryName(typeof(SyvoRix.CodeSMART10.Globals.Utils).Assembly.Location);
                // Must succeed, since the next lines open Team.mdb from the same folder.
                Assert.True(SyvoRix.CodeSMART10.Globals.Utils.CreateDatabaseFromDtd(true, templates, folder));
                DAO.Workspace workspace = new DAO.DBEngine().CreateWorkspace("CodeSMART", "admin", "");
                DAO.Database team = workspace.OpenDatabase(Path.Combine(folder, "Team.mdb"));
                // One file opens that file as the active document; several open the folder as a
                // solution.
                Ide = StandInIde.Open(files.Length == 1 ? Path.Combine(folder, files[0].Name) : folder);
                // The settings go in as HKCU, an empty store as HKLM; the team database and
                // workspace are the ones just opened.
                Analyzer = new CodeAnalyzer(Ide.Dte, Ide.AddAddIn("AxtCS10.Connect", null), settings ?? new Settings(), new Settings(), team, workspace);
            }

            /// <summary>The rows of the results window as "category|kind|line|information|name".</summary>
            public List<string> Rows()
            {
                // Single throws unless exactly one tool window with this caption was made, so Rows
                // can only be called after the analyzer has made its window.
                var grid = (ListView)((Control)Ide.ToolWindowsMade.Single(w => w.Caption == "Code Analyzer Problems").Object).Controls[0];
                return grid.Items.Cast<ListViewItem>().Select(i => string.Join("|", i.SubItems[0].Text, i.SubItems[1].Text, i.SubItems[4].Text, i.SubItems[5].Text, i.SubItems[2].Text)).ToList();
            }
        }

        private static List<string> Analyze(string source, Settings settings = null)
        {
            // The single file is named Code.cs, so the IDE opens it as the active document.
            return Analyze(settings, ("Code.cs", source));
        }

        private static List<string> Analyze(Settings settings, params (string Name, string Text)[] files)
        {
            var session = new Session(settings, files);
            // HandleCommand returns true for a command it handles; the rows are read before
            // Shutdown.
            Assert.True(session.Analyzer.HandleCommand("CodeAnalyzer"));
            List<string> rows = session.Rows();
            session.Analyzer.Shutdown();
            return rows;
        }

        [Fact]
        public void AnalysisListsTheDeadMethodAndTheEmptyBlock()
        {
            string source = string.Join("\r\n",
                "namespace Shapes",
                "{",
                "    public class Circle",
                "    {",
                "        private double radius;",
                "",
                "        public Circle(double radius)",
                "        {",
                "            this.radius = radius;",
                "        }",
                "",
                "        public double Area()",
                "        {",
                "            if (radius < 0)",
                "            {",
                "            }",
                "            return 3.14 * radius * radius;",
                "        }",
                "",
                "        private double Unused()",
                "        {",
                "            return radius;",
                "        }",
                "    }",
                "}");
            List<string> rows = Analyze(source);
            Assert.Contains("Dead Code|7|20||Unused", rows);
            Assert.Contains(rows, r => r.StartsWith("Code Complexity|1|14|if|"));
            // The field radius is read in Area, so no Dead Code row may end in its name.
            Assert.DoesNotContain(rows, r => r.StartsWith("Dead Code|") && r.EndsWith("|radius"));
        }

        [Fact]
        public void SolutionAnalysisFindsAMistakeOfEachCategory()
        {
            string shapes = string.Join("\r\n",
                "namespace Shapes",
                "{",
                "    public interface Shape",
                "    {",
                "        string Describe(int times);",
                "    }",
                "}");
            string square = string.Join("\r\n",
                "namespace Shapes",
                "{",
                "    public class Square : Shape",
                "    {",
                "        private int count;",
                "        public string Describe(int times)",
                "        {",
                "            string text = \"\";",
                "            for (int i = 0; i < times; i++)",
                "            {",
                "                text = text + \"square \";",
                "            }",
                "            foreach (char c in text)",
                "            {",
                "            }",
                "            switch (times)",
                "            {",
                "                case 1:",
                "                    text = \"one\";",
                "                    break;",
                "            }",
                "            return text;",
                "        }",
                "    }",
                "}");
            var settings = new Settings();
            // With this Scope value the rows are expected to come from both files: Shape from
            // Shapes.cs and the rest from Square.cs.
            settings.Values["CodeAnalyzer\\Scope"] = 4;
            List<string> rows = Analyze(settings, ("Shapes.cs", shapes), ("Square.cs", square));
            Assert.Contains(rows, r => r.StartsWith("Coding Standards|1|") && r.EndsWith("|Shape"));
            Assert.Contains("Dead Code|4|5||count", rows);
            Assert.Contains(rows, r => r.StartsWith("Code Complexity|1|13|foreach|"));
            Assert.Contains(rows, r => r.StartsWith("Speed Optimization|0|11|"));
            Assert.Contains(rows, r => r.StartsWith("Potential Problems|5|16|"));
        }

        [Fact]
        public void ResultsPaneBrowsesToAFindingRefreshesAndClears()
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
            // A Session is kept here instead of Analyze, since several commands follow on the same
            // analyzer.
            var session = new Session(null, ("Counter.cs", source));
            int browsed = 0;
            // Keeps the line the analyzer asks to browse to.
            session.Analyzer.SelectInCode += (sender, e) => browsed = e.line;
            // Before any analysis there is nothing to refresh.
            Assert.True(session.Analyzer.HandleCommand("ResultPane_Refresh"));
            Assert.Empty(session.Rows());
            Assert.True(session.Analyzer.HandleCommand("CodeAnalyzer"));
            Assert.True(session.Analyzer.IsVisible());
            Assert.Equal(new[] { "Dead Code|7|9||Twice" }, session.Rows());

            Assert.True(session.Analyzer.HandleCommand("ResultPane_BrowseInCode"));
            // The one finding's line, 9, reaches the SelectInCode handler.
            Assert.Equal(9, browsed);

            // Twice put to use, a refresh of the same document finds nothing; Clear empties the list.
            session.Ide.MoveTo(7, 9);
            session.Ide.Type("Twice();\r\n        ");
            Assert.True(session.Analyzer.HandleCommand("ResultPane_Refresh"));
            // The refresh runs the analysis again, and Twice now has a caller.
            Assert.Empty(session.Rows());
            session.Ide.MoveTo(1, 1);
            // Shifts every line down by one before the analysis that Clear then empties.
            session.Ide.Type("// Counts\r\n");
            Assert.True(session.Analyzer.HandleCommand("CodeAnalyzer"));
            Assert.True(session.Analyzer.HandleCommand("ResultPane_Clear"));
            Assert.Empty(session.Rows());
            Assert.True(session.Analyzer.HandleCommand("ResultPane_Hide"));
            // Hide closes the window shown by the analysis; IsVisible follows it.
            Assert.False(session.Analyzer.IsVisible());
            session.Analyzer.Shutdown();
        }

        [Fact]
        public void DeadCodeIsWhatNothingUsesSaveAnInterfacesParameters()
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
                "        private decimal discount;",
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
                "        private int stock;",
                "        public int Stock",
                "        {",
                "            get { return stock; }",
                "        }",
                "    }",
                "}");
            List<string> dead = Analyze(source).Where(r => r.StartsWith("Dead Code|")).ToList();
            Assert.Equal(new[] { "Dead Code|3|15||days", "Dead Code|4|10||discount", "Dead Code|7|19||Log" }, dead.OrderBy(r => r).ToArray());

            // Turned off in the options, unused methods are not listed.
            var settings = new Settings();
            // Setting the value to 0 leaves the other dead code checks as they were.
            settings.Values["CodeAnalyzer\\DeadCode\\Method"] = 0;
            Assert.DoesNotContain("Dead Code|7|19||Log", Analyze(source, settings));
        }

        [Fact]
        public void ComplexityCountsEmptyBlocksConditionsAndNesting()
        {
            string source = string.Join("\r\n",
                "class Meter",
                "{",
                "    private int level;",
                "    public void Read(int a, int b)",
                "    {",
                "        if (a > 0)",
                "        {",
                "            level = a;",
                "        }",
                "        else",
                "        {",
                "        }",
                "        while (level > b)",
                "        {",
                "        }",
                "        try",
                "        {",
                "            level = b;",
                "        }",
                "        catch (System.Exception)",
                "        {",
                "        }",
                "        finally",
                "        {",
                "        }",
                "        if (a > 1 && a > 2 && a > 3 && b > 1 && b > 2 || b > 3)",
                "            level = 0;",
                "        if (a > 1 && a > 2 && a > 3 && b > 1 && b > 2)",
                "            level = 1;",
                "        for (int i = 0; i < a; i++)",
                "            if (i > b)",
                "                while (level < i)",
                "                    if (level > 0)",
                "                        if (level > 1)",
                "                            level--;",
                "    }",
                "}");
            // Take(4) drops the name, keeping category, kind, line and information.
            List<string> rows = Analyze(source).Where(r => r.StartsWith("Code Complexity|")).Select(r => string.Join("|", r.Split('|').Take(4))).ToList();
            Assert.Equal(new[] { "Code Complexity|1|10|else", "Code Complexity|1|13|while", "Code Complexity|1|23|finally", "Code Complexity|8|26|6:if", "Code Complexity|9|34|if:5" }, rows.OrderBy(r => r, StringComparer.Ordinal).ToArray());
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
            Assert.Equal(new[] { "Code Complexity|1|7|case" }, Analyze(cs).Where(r => r.StartsWith("Code Complexity|1|")).Select(r => string.Join("|", r.Split('|').Take(4))).ToArray());
        }

        [Fact]
        public void StandardsCheckEnumsConstructorsAndShortNames()
        {
            string source = string.Join("\r\n",
                "namespace Zoo",
                "{",
                "    public enum Animal",
                "    {",
                "        AnimalCat = 1,",
                "        Dog",
                "    }",
                "    public enum Size",
                "    {",
                "        Large = -1,",
                "        Small",
                "    }",
                "    public abstract class Keeper",
                "    {",
                "        public Keeper()",
                "        {",
                "        }",
                "        public int Feed(int kg)",
                "        {",
                "            int n = kg * 2;",
                "            for (int i = 0; i < n; i++)",
                "            {",
                "                kg++;",
                "            }",
                "            return n + kg;",
                "        }",
                "    }",
                "}");
            List<string> rows = Analyze(source).Where(r => r.StartsWith("Coding Standards|")).ToList();
            // Animal has no zero value and an item named after it; Size reaches zero after -1.
            Assert.Contains(rows, r => r.StartsWith("Coding Standards|12|") && r.EndsWith("|Animal"));
            Assert.Contains("Coding Standards|4|5|AnimalCat|AnimalCat", rows);
            Assert.DoesNotContain(rows, r => r.EndsWith("|Size") || r.EndsWith("|Large") || r.EndsWith("|Small"));
            Assert.Contains("Coding Standards|9|15|Keeper|Keeper", rows);
            // Short names of a parameter and a local; the typed for variable is let be.
            Assert.Contains("Coding Standards|3|18||kg", rows);
            Assert.Contains("Coding Standards|3|20||n", rows);
            Assert.Equal(5, rows.Count);
        }

        [Fact]
        public void SpeedOptimizationsLookInsideLoops()
        {
            string source = string.Join("\r\n",
                "class Report",
                "{",
                "    public string Build(string[] names)",
                "    {",
                "        string text = \"\";",
                "        text = text + \"head\";",
                "        foreach (string name in names)",
                "        {",
                "            text += name + \", \";",
                "            System.Text.StringBuilder line = new System.Text.StringBuilder();",
                "            line.Append(name);",
                "        }",
                "        System.GC.Collect();",
                "        return text;",
                "    }",
                "}");
            List<string> rows = Analyze(source).Where(r => r.StartsWith("Speed Optimization|")).ToList();
            // By default only the joining inside the loop is listed, with the object made in it and the collection.
            Assert.Equal(new[] { "Speed Optimization|0|9||text += name + \", \"", "Speed Optimization|3|10||line", "Speed Optimization|4|13||System.GC.Collect();" },
                rows.OrderBy(r => r, StringComparer.Ordinal).ToArray());

            var settings = new Settings();
            settings.Values["CodeAnalyzer\\Optimization\\StringConcatenationReportInLoopOnly"] = 0;
            Assert.Contains("Speed Optimization|0|6||text = text + \"head\"", Analyze(source, settings));
        }

        [Fact]
        public void PotentialProblemsInFieldsLocalsAndConditions()
        {
            string source = string.Join("\r\n",
                "class Account",
                "{",
                "    public int Balance;",
                "    public static readonly int Limit = 10;",
                "    private bool open;",
                "    public bool Close(bool force)",
                "    {",
                "        string reason = null;",
                "        string note = \"\";",
                "        int open = 1;",
                "        bool done;",
                "        if (done = force)",
                "        {",
                "            reason = \"forced\";",
                "        }",
                "        return done && open > Balance && reason != note && this.open;",
                "    }",
                "}");
            List<string> rows = Analyze(source).Where(r => r.StartsWith("Potential Problems|")).ToList();
            // The public field (not the static read-only one), the local that hides a field, the string
            // initialised to null (not the one set to ""), the assignment as a condition.
            Assert.Equal(new[] { "Potential Problems|1|3||Balance", "Potential Problems|2|10|open|open", "Potential Problems|3|8|string reason = null|reason", "Potential Problems|4|12||done = force" },
                rows.OrderBy(r => r, StringComparer.Ordinal).ToArray());
        }

        [Fact]
        public void MethodScopeAnalysesTheMethodAtTheCaretOnly()
        {
            // The project (named after the one file) and the namespace share a name, as the refresh data expect.
            string source = string.Join("\r\n",
                "namespace Gates",
                "{",
                "    class Gate",
                "    {",
                "        private bool open;",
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
            // Scope 0 analyses only the method that holds the caret.
            settings.Values["CodeAnalyzer\\Scope"] = 0;
            var session = new Session(settings, ("Gates.cs", source));
            session.Ide.MoveTo(14, 13);
            Assert.True(session.Analyzer.HandleCommand("CodeAnalyzer"));
            Assert.Equal(new[] { "Code Complexity|1|14|while" }, session.Rows().Select(r => string.Join("|", r.Split('|').Take(4))).ToArray());
            session.Analyzer.Shutdown();
        }

        [Fact]
        public void VisualBasicAnalysisListsItsOwnMistakesToo()
        {
            string source = string.Join("\r\n",
                "Public Class Counter",
                "    Private total As Integer",
                "",
                "    Public Function Add(ByVal value As Integer) As Integer",
                "        If value < 0 Then",
                "        End If",
                "        total += value",
                "        Dim items() As Integer",
                "        For i As Integer = 1 To value",
                "            ReDim items(i)",
                "        Next",
                "        If total > 100 Then",
                "            Exit Function",
                "        End If",
                "        Return total",
                "    End Function",
                "",
                "    Private Function Twice() As Integer",
                "        Return total * 2",
                "    End Function",
                "End Class");
            List<string> rows = Analyze(null, ("Counter.vb", source)).Select(r => string.Join("|", r.Split('|').Take(4))).ToList();
            Assert.Equal(new[] { "Code Complexity|1|5|if", "Dead Code|7|18|", "Potential Problems|6|13|Exit Function", "Speed Optimization|9|10|ReDim items(i)" },
                rows.OrderBy(r => r, StringComparer.Ordinal).ToArray());
        }

        [Fact]
        public void VisualBasicRulesOnLocalsWithBlocksAndOldFunctions()
        {
            string source = string.Join("\r\n",
                "Public Class Label",
                "    Public Caption As String",
                "",
                "    Public Function Format(ByVal name As String, Optional ByVal width As Integer = 10) As String",
                "        Dim unused As Integer",
                "        Dim code$",
                "        Dim text As String = name",
                "        With Me",
                "            .Caption = text",
                "        End With",
                "        Do While text.Length < width",
                "            text = text & \" \"",
                "        Loop",
                "        Select Case width",
                "            Case 1",
                "                text = Microsoft.VisualBasic.Left(text, 1)",
                "        End Select",
                "        code = Microsoft.VisualBasic.Replace(text, \" \", \"_\")",
                "        Return code",
                "    End Function",
                "End Class");
            // By line: 2 is the public field, 4 the optional parameter, 5 the unused local, 8 the
            // With block, 12 the joining in the loop, 14 the Select, 16 Left and 18 Replace.
            List<string> rows = Analyze(null, ("Label.vb", source)).Select(r => string.Join("|", r.Split('|').Take(4))).ToList();
            // The unused local (not code$, used under its name without the type character), the optional parameter
            // of a public method, the public field, the With block for one use, the joining in the loop, the Select
            // without Case Else, and the old VB functions (Replace also as a speed matter).
            Assert.Equal(new[] { "Code Complexity|2|8|1", "Dead Code|1|5|", "Potential Problems|0|4|", "Potential Problems|11|16|Left", "Potential Problems|11|18|Replace",
                "Potential Problems|1|2|", "Potential Problems|5|14|vb", "Speed Optimization|0|12|", "Speed Optimization|1|18|Replace" },
                rows.OrderBy(r => r, StringComparer.Ordinal).ToArray());
        }

        [Fact]
        public void TypeRulesLookAtOverridesModifiersAndBases()
        {
            string source = string.Join("\r\n",
                "namespace Kit",
                "{",
                "    public sealed class Box",
                "    {",
                "        protected virtual int Size()",
                "        {",
                "            return 1;",
                "        }",
                "    }",
                "    public class Tag : System.Attribute",
                "    {",
                "    }",
                "    public class Cache<T>",
                "    {",
                "        public static int Count()",
                "        {",
                "            return 0;",
                "        }",
                "    }",
                "}");
            // A protected virtual member of a sealed class, an attribute class without AttributeUsage, a static
            // member of a generic class.
            Assert.Equal(new[] { "Coding Standards|10|5|protected|Size", "Coding Standards|11|15||Count", "Potential Problems|10|10||Tag" },
                Analyze(source).OrderBy(r => r, StringComparer.Ordinal).ToArray());
        }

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
            Assert.Equal(new[] { "Potential Problems|7|3|Equals|Money" }, Analyze(source).Where(r => r.StartsWith("Potential Problems|")).ToArray());
        }
    }
}
