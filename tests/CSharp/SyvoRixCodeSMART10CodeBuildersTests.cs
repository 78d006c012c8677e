/*
 * Drives the code builders commands against a StandInIde document and checks the text, window
 * contents or status bar they leave behind. The constructor registers the COM classes and builds a
 * personal and a team database from their templates in a new temporary folder. It opens both
 * databases through one DAO workspace. Each test opens a file with Open and places the caret, then
 * calls Run. Run starts a polling timer before it invokes the command, so the modal window the
 * command opens can be found, filled and closed while the command is still blocking.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using StandInIde = VisualStudioStandIn.StandInIde;
using Builders = SyvoRix.CodeSMART10.CodeBuilders.CodeBuilders;
using SyvoRix.CodeSMART10.Globals;
using Xunit;

namespace SyvoRix.Tests
{
    /// <summary>
    /// Part 053 (SyvoRix.CodeSMART10.CodeBuilders): each command hands the active document to the code builders
    /// component (the COM class AxCsCodeBuildersNet10.CCodeBuildersNetClass), which the COM stand-ins create; its
    /// window asks for the name and type.
    /// </summary>
    public class SyvoRixCodeSMART10CodeBuildersTests
    {
        private const string Order = "namespace Shop\r\n{\r\n    public class Order\r\n    {\r\n        private int count;\r\n\r\n        public void Clear()\r\n        {\r\n            count = 0;\r\n        }\r\n    }\r\n}\r\n";
        /// <summary>
        /// Visual Basic sample whose only member is the field, so a new method can only go after
        /// the field and before End Class.
        /// </summary>
        private const string BasicOrder = "Public Class Order\r\n    Private count As Integer\r\nEnd Class\r\n";

        /// <summary>
        /// Carries the open personal and team databases that every Builders instance receives; its
        /// two fields are set in the constructor.
        /// </summary>
        private readonly DbServer dbServer = new DbServer();
        /// <summary>
        /// The one workspace that opens both databases; it is handed to each Builders along with
        /// dbServer.
        /// </summary>
        private readonly DAO.Workspace workspace;

        /// <summary>The personal and team databases, made from their templates as the add-in makes them.</summary>
        public SyvoRixCodeSMART10CodeBuildersTests()
        {
            // Must come before anything that creates the COM classes, including the Builders made
            // in Run.
            ComStandIns.ComStandIns.Register();
            string templates = Path.GetDirectoryName(typeof(Utils).Assembly.Location);
            // A new GUID per test instance keeps the databases of separate tests in separate
            // folders.
            string folder = Path.Combine(Path.GetTempPath(), "cs10cb_" + Guid.NewGuid().ToString("N"));
            // The flag picks the database: the team database (true) is opened below as Team.mdb,
            // and this call's is opened as Personal.mdb, both from the same folder.
            Utils.CreateDatabaseFromDtd(false, templates, folder);
            Utils.CreateDatabaseFromDtd(true, templates, folder);
            workspace = new DAO.DBEngine().CreateWorkspace("CodeSMART", "admin", "");
            dbServer.gDbCode = workspace.OpenDatabase(Path.Combine(folder, "Personal.mdb"));
            dbServer.gDbTeam = workspace.OpenDatabase(Path.Combine(folder, "Team.mdb"));
        }

        private StandInIde Open(string file, string text, int line, int column)
        {
            // The folder from IdeFiles.Folder, given the file's name and text, is combined with
            // that name to form the path StandInIde.Open loads.
            StandInIde ide = StandInIde.Open(Path.Combine(IdeFiles.Folder((file, text)), file));
            // The builders act on the class or member at the caret, so each test's position
            // chooses where the new code goes.
            ide.MoveTo(line, column);
            return ide;
        }

        /// <summary>
        /// Runs the command of the add-in's code builders; a window that it opens is filled with the values and
        /// confirmed (cancelled when there are none). Gives what the window showed, or null when none opened.
        /// </summary>
        private string[] Run(StandInIde ide, Action<Builders> command, params string[] values)
        {
            // Stays null when no modal window appeared before the command returned;
            // MistakesChangeNothing relies on this.
            string[] shown = null;
            // A WinForms timer ticks through the message loop, which the modal window's own loop
            // keeps pumping while the command blocks. Polling every 50 ms finds the window once it
            // is shown.
            var timer = new Timer { Interval = 50 };
            timer.Tick += (s, e) =>
            {
                // Only a visible modal form is answered; forms that are open but not shown modally
                // are skipped.
                Form form = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Visible && f.Modal);
                if (form == null)
                    return;
                // Stopped before anything else, so a later tick cannot answer the same or a second
                // window.
                timer.Stop();
                // Only direct child text boxes, in Controls order, are paired with values by
                // position: values[0] goes into the first box and values[1] into the second.
                List<TextBox> boxes = form.Controls.OfType<TextBox>().ToList();
                // Read before filling, so callers get what the window proposed, such as the
                // selected text in shown[1].
                shown = boxes.Select(b => b.Text).ToArray();
                // With no values the window is cancelled rather than confirmed; the button is then
                // found by btnOK or btnCancel, searching nested controls.
                for (int i = 0; i < values.Length; i++)
                    boxes[i].Text = values[i];
                ((Button)form.Controls.Find(values.Length > 0 ? "btnOK" : "btnCancel", true)[0]).PerformClick();
            };
            timer.Start();
            // A new Builders is made for each run, sharing only dbServer and the workspace with
            // earlier runs.
            command(new Builders(ide.Dte, null, null, null, dbServer, workspace));
            // Disposed once the command returns, so a timer whose window never opened stops
            // ticking.
            timer.Dispose();
            return shown;
        }

        [Fact]
        public void AddPropertyWritesThePropertyAfterTheMemberAtTheCaret()
        {
            // With the caret on count = 0 inside Clear, the property goes after Clear, the member
            // holding the caret, separated by a blank line.
            StandInIde ide = Open("Order.cs", Order, 9, 13);
            // The first text box takes the name and the second the type.
            Run(ide, b => b.AddProperty(), "Total", "decimal");
            Assert.Equal(Order.Replace("            count = 0;\r\n        }\r\n", "            count = 0;\r\n        }\r\n\r\n        public decimal Total { get; set; }\r\n"), ide.ActiveText);
        }

        [Fact]
        public void AddMethodWritesASubAtTheEndOfTheVisualBasicClass()
        {
            // The caret at 1,1 is on the class line; the Sub is appended after the last member,
            // with a blank line before it.
            StandInIde ide = Open("Order.vb", BasicOrder, 1, 1);
            // The empty second value still counts as a value, so the window is confirmed.
            Run(ide, b => b.AddMethod(), "Clear", "");
            Assert.Equal("Public Class Order\r\n    Private count As Integer\r\n\r\n    Public Sub Clear()\r\n    End Sub\r\nEnd Class\r\n", ide.ActiveText);
        }

        [Fact]
        public void InsertClassWritesTheClassAfterTheClassAtTheCaret()
        {
            // With the caret on the field inside Order, the new class lands after Order's closing
            // brace and still inside the namespace.
            StandInIde ide = Open("Order.cs", Order, 5, 9);
            Run(ide, b => b.InsertClass(), "OrderLine");
            Assert.Equal(Order.Replace("    }\r\n}", "    }\r\n\r\n    public class OrderLine\r\n    {\r\n    }\r\n}"), ide.ActiveText);
        }

        [Fact]
        public void SwitchAssignmentValuesSwitchesTheSelectedLines()
        {
            StandInIde ide = Open("Form.cs", "class Form\r\n{\r\n    void Save()\r\n    {\r\n        order.Name = txtName.Text;\r\n        order.Total = txtTotal.Value;\r\n    }\r\n}\r\n", 5, 1);
            ide.Select(5, 9, 6, 38);
            // No values are given, so any window that opened would be cancelled and the swap could
            // not happen.
            Run(ide, b => b.SwitchAssignmentValues());
            Assert.Contains("        txtName.Text = order.Name;\r\n        txtTotal.Value = order.Total;\r\n", ide.ActiveText);
        }

        [Fact]
        public void NewLongOrSqlStringTurnsTheSelectedTextIntoAStringVariable()
        {
            StandInIde ide = Open("Query.vb", "Module Query\r\n    Sub Run()\r\n        SELECT Name FROM Orders\r\n        WHERE Kind = \"new\"\r\n    End Sub\r\nEnd Module\r\n", 3, 1);
            ide.Select(3, 1, 5, 1);
            // shown[1] is the second text box, holding the selected text, while the variable name
            // goes into the first.
            string[] shown = Run(ide, b => b.NewLongOrSQLString(), "sOrders");
            // Splitting on \n, trimming and dropping empty lines removes the \r, the indentation
            // and the trailing break of the selection before comparing.
            Assert.Equal(new[] { "SELECT Name FROM Orders", "WHERE Kind = \"new\"" }, shown[1].Split('\n').Select(l => l.Trim()).Where(l => l.Length > 0));
            // Each line becomes a quoted piece joined by & _, the first piece gains a trailing
            // space, inner quotes are doubled, and the Dim replaces the selected lines.
            Assert.Equal("Module Query\r\n    Sub Run()\r\n        Dim sOrders As String = \"SELECT Name FROM Orders \" & _\r\n            \"WHERE Kind = \"\"new\"\"\"\r\n    End Sub\r\nEnd Module\r\n", ide.ActiveText);
        }

        /// <summary>No class at the caret, a cancelled window, an empty name or text: nothing changes, the status bar says why.</summary>
        [Fact]
        public void MistakesChangeNothing()
        {
            StandInIde ide = Open("Order.cs", Order, 1, 1);
            // Null shows the refusal came before any window opened.
            Assert.Null(Run(ide, b => b.AddProperty(), "Total", "decimal"));
            Assert.Equal("Add New Property: the caret is in no class.", ide.StatusBar.Text);

            // Moves the caret onto the field, inside Order, so the remaining refusals come from
            // the window's values.
            ide.MoveTo(5, 9);
            // With no values the window is cancelled; NotNull proves it did open.
            Assert.NotNull(Run(ide, b => b.AddMethod()));
            // A name of one space is reported as '', so it is trimmed before being judged, and
            // nothing is written.
            Run(ide, b => b.AddMethod(), " ", "int");
            Assert.Equal("Add New Method: '' is not a name.", ide.StatusBar.Text);
            // A space inside a name is refused as well.
            Run(ide, b => b.InsertClass(), "Order Line");
            Assert.Equal("Insert New Class: 'Order Line' is not a name.", ide.StatusBar.Text);
            // Text made only of spaces and line breaks counts as no text.
            Run(ide, b => b.NewLongOrSQLString(), "sSQL", " \r\n ");
            Assert.Equal("New Long or SQL String: there is no text.", ide.StatusBar.Text);
            // None of the refused or cancelled runs changed the document.
            Assert.Equal(Order, ide.ActiveText);
        }
    }
}
