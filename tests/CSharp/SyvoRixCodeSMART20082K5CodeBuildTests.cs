/*
 * Tests the code builder commands. The constructor registers the COM classes and creates the
 * personal and team databases in a fresh temporary folder, opening both through one DAO workspace
 * into a shared DbServer. Each test opens one file in StandInIde with the caret at a given line
 * and column. Run starts a timer before calling the command, because the command's window is modal
 * and blocks the call; the timer fills the window's text boxes in order and clicks btnOK. Each
 * test then compares the document's whole text or the status bar with what is expected.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using StandInIde = VisualStudioStandIn.StandInIde;
using Builders = SyvoRix.CodeSMART2008_2K5.CodeBuilders.CodeBuilders;
using DbServer = SyvoRix.CodeSMART2008_2K5.Globals.DbServer;
using Utils = SyvoRix.CodeSMART2008_2K5.Globals.Utils;
using Xunit;

namespace SyvoRix.Tests
{
    /// <summary>
    /// Part 021 (SyvoRix.CodeSMART2008_2K5.CodeBuilders): each command hands the active document to the code builders
    /// component of the 2K5 edition (the COM class AxCsCodeBuildersNet2K5.CCodeBuildersNetClass), which the COM
    /// stand-ins create; its window asks for the name and type. The builders' rules are tested with part 053.
    /// </summary>
    public class SyvoRixCodeSMART20082K5CodeBuildTests
    {
        private const string Shop = "namespace Shop\r\n{\r\n    public class Order\r\n    {\r\n    }\r\n\r\n    public class Customer\r\n    {\r\n        private string name;\r\n    }\r\n}\r\n";

        private readonly DbServer dbServer = new DbServer();
        private readonly DAO.Workspace workspace;

        /// <summary>The personal and team databases, made from their templates as the add-in makes them.</summary>
        public SyvoRixCodeSMART20082K5CodeBuildTests()
        {
            ComStandIns.ComStandIns.Register();
            string templates = Path.GetDirectoryName(typeof(Utils).Assembly.Location);
            // A unique temporary folder holds both databases; false builds Personal.mdb and true
            // builds Team.mdb, the two files opened below.
            string folder = Path.Combine(Path.GetTempPath(), "cs2k5cb_" + Guid.NewGuid().ToString("N"));
            Utils.CreateDatabaseFromDtd(false, templates, folder);
            Utils.CreateDatabaseFromDtd(true, templates, folder);
            workspace = new DAO.DBEngine().CreateWorkspace("CodeSMART", "admin", "");
            dbServer.gDbCode = workspace.OpenDatabase(Path.Combine(folder, "Personal.mdb"));
            dbServer.gDbTeam = workspace.OpenDatabase(Path.Combine(folder, "Team.mdb"));
        }

        private StandInIde Open(string file, string text, int line, int column)
        {
            StandInIde ide = StandInIde.Open(Path.Combine(IdeFiles.Folder((file, text)), file));
            ide.MoveTo(line, column);
            return ide;
        }

        /// <summary>Runs the command; the window that it opens is filled with the values and confirmed.</summary>
        private void Run(StandInIde ide, Action<Builders> command, params string[] values)
        {
            // A Windows Forms timer ticks on the message loop that the modal window runs, so it
            // fires while command is still blocked.
            var timer = new Timer { Interval = 50 };
            timer.Tick += (s, e) =>
            {
                Form form = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Visible && f.Modal);
                if (form == null)
                    return;
                // The timer is stopped before the window is answered, so no later tick acts on the
                // same window again.
                timer.Stop();
                // Text boxes are filled in the order that Controls lists them; a value without a
                // box would throw IndexOutOfRangeException, and boxes beyond the values keep their
                // text.
                TextBox[] boxes = form.Controls.OfType<TextBox>().ToArray();
                for (int i = 0; i < values.Length; i++)
                    boxes[i].Text = values[i];
                ((Button)form.Controls.Find("btnOK", true)[0]).PerformClick();
            };
            timer.Start();
            // A new Builders is constructed for each command over the test's DbServer and
            // workspace.
            command(new Builders(ide.Dte, null, null, null, dbServer, workspace));
            timer.Dispose();
        }

        [Fact]
        public void AddPropertyWritesThePropertyIntoTheClassAtTheCaret()
        {
            StandInIde ide = Open("Shop.cs", Shop, 7, 5);
            Run(ide, b => b.AddProperty(), "City", "string");
            Assert.Equal(Shop.Replace("private string name;\r\n", "private string name;\r\n\r\n        public string City { get; set; }\r\n"), ide.ActiveText);
        }

        [Fact]
        public void InsertClassWritesTheVisualBasicClassAfterTheClassAtTheCaret()
        {
            StandInIde ide = Open("Order.vb", "Public Class Order\r\nEnd Class\r\n", 1, 1);
            Run(ide, b => b.InsertClass(), "OrderLine");
            Assert.Equal("Public Class Order\r\nEnd Class\r\n\r\nPublic Class OrderLine\r\nEnd Class\r\n", ide.ActiveText);
        }

        [Fact]
        public void AddMethodOutsideAClassChangesNothing()
        {
            StandInIde ide = Open("Shop.cs", Shop, 1, 1);
            Run(ide, b => b.AddMethod(), "Clear", "");
            Assert.Equal("Add New Method: the caret is in no class.", ide.StatusBar.Text);
            Assert.Equal(Shop, ide.ActiveText);
        }
    }
}
