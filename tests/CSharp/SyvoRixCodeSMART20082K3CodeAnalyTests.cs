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
            public readonly Dictionary<string, object> Values = new Dictionary<string, object>();
            public SolvaRen.ESettingsRoot RootKey { get; set; }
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
                settings = settings ?? new Settings();
                string folder = IdeFiles.Folder(files);
                string templates = Path.GetDirectoryName(typeof(SyvoRix.CodeSMART2008_2K3.Globals.Utils).Assembly.Location);
                Assert.True(SyvoRix.CodeSMART2008_2K3.Globals.Utils.CreateDatabaseFromDtd(true, templates, folder));
                DAO.Workspace workspace = new DAO.DBEngine().CreateWorkspace("CodeSMART", "admin", "");
                DAO.Database team = workspace.OpenDatabase(Path.Combine(folder, "Team.mdb"));
                Ide = StandInIde.Open(files.Length == 1 ? Path.Combine(folder, files[0].Name) : folder);
                EnvDTE.AddIn addin = Ide.AddAddIn("AxtCs2008_2K3.Connect", null);
                SyvoRix.CodeSMART2008_2K3.Globals.CbrButtonInitializer.CommandbarFaceCopierEngine_Init((EnvDTE.DTE)Ide.Dte, addin, settings);
                Analyzer = new CodeAnalyzer((EnvDTE.DTE)Ide.Dte, addin, settings, new Settings(), workspace, team);
            }

            /// <summary>The rows of the results window as "category|kind|line|information|name".</summary>
            public List<string> Rows()
            {
                var grid = (ListView)((Control)Ide.ToolWindowsMade.Single(w => w.Caption == "Code Analyzer Problems").Object).Controls[0];
                return grid.Items.Cast<ListViewItem>().Select(i => string.Join("|", i.SubItems[0].Text, i.SubItems[1].Text, i.SubItems[4].Text, i.SubItems[5].Text, i.SubItems[2].Text)).ToList();
            }
        }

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
            settings.Values["CodeAnalyzer\\Scope"] = 4;
            List<string> rows = Analyze(settings, ("Circle.cs", shapes), ("Square.cs", square));
            Assert.Contains("Dead Code|7|13||Unused", rows);
            Assert.Contains(rows, r => r.StartsWith("Code Complexity|1|8|if|"));
            Assert.DoesNotContain(rows, r => r.EndsWith("|radius") || r.EndsWith("|side"));
        }
    }
}
