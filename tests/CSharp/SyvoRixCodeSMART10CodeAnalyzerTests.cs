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
            public readonly Dictionary<string, object> Values = new Dictionary<string, object>();
            public DraraRen.ESettingsRoot RootKey { get; set; }
            public string MainBranch { get; set; }
            public string CompanyName { get; set; }
            public string AppName { get; set; }
            public int LastApiError { get { return 0; } }
            public void Init(ref string CompanyName, ref string AppName) { }
            public object GetSetting(ref string Section, ref string Key, ref object Default)
            {
                object value;
                return Values.TryGetValue(Section + "\\" + Key, out value) ? value : Default;
            }
            public void SaveSetting(ref string Section, ref string Key, ref object Setting) { Values[Section + "\\" + Key] = Setting; }
        }

        /// <summary>
        /// Opens the IDE over the one C# file, runs the analysis of the active document with the settings, and
        /// answers the rows of the results window as "category|kind|line|information|name".
        /// </summary>
        private static List<string> Analyze(string source, Settings settings = null)
        {
            return Analyze(settings, ("Code.cs", source));
        }

        private static List<string> Analyze(Settings settings, params (string Name, string Text)[] files)
        {
            ComStandIns.ComStandIns.Register();
            string folder = IdeFiles.Folder(files);
            string templates = Path.GetDirectoryName(typeof(SyvoRix.CodeSMART10.Globals.Utils).Assembly.Location);
            Assert.True(SyvoRix.CodeSMART10.Globals.Utils.CreateDatabaseFromDtd(true, templates, folder));
            DAO.Workspace workspace = new DAO.DBEngine().CreateWorkspace("CodeSMART", "admin", "");
            DAO.Database team = workspace.OpenDatabase(Path.Combine(folder, "Team.mdb"));
            StandInIde ide = StandInIde.Open(files.Length == 1 ? Path.Combine(folder, files[0].Name) : folder);
            var analyzer = new CodeAnalyzer(ide.Dte, ide.AddAddIn("AxtCS10.Connect", null), settings ?? new Settings(), new Settings(), team, workspace);
            Assert.True(analyzer.HandleCommand("CodeAnalyzer"));
            var grid = (ListView)((Control)ide.ToolWindowsMade.Single(w => w.Caption == "Code Analyzer Problems").Object).Controls[0];
            List<string> rows = grid.Items.Cast<ListViewItem>().Select(i => string.Join("|", i.SubItems[0].Text, i.SubItems[1].Text, i.SubItems[4].Text, i.SubItems[5].Text, i.SubItems[2].Text)).ToList();
            analyzer.Shutdown();
            team.Close();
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
            settings.Values["CodeAnalyzer\\Scope"] = 4;
            List<string> rows = Analyze(settings, ("Shapes.cs", shapes), ("Square.cs", square));
            Assert.Contains(rows, r => r.StartsWith("Coding Standards|1|") && r.EndsWith("|Shape"));
            Assert.Contains("Dead Code|4|5||count", rows);
            Assert.Contains(rows, r => r.StartsWith("Code Complexity|1|13|foreach|"));
            Assert.Contains(rows, r => r.StartsWith("Speed Optimization|0|11|"));
            Assert.Contains(rows, r => r.StartsWith("Potential Problems|5|16|"));
        }
    }
}
