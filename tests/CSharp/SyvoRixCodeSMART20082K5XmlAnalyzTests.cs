using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using StandInIde = VisualStudioStandIn.StandInIde;
using Analyzer = SyvoRix.CodeSMART2008_2K5.XmlAnalyzer.XmlAnalyzer;
using Xunit;

namespace SyvoRix.Tests
{
    /// <summary>
    /// Part 029 (SyvoRix.CodeSMART2008_2K5.XmlAnalyzer): the "Code Commenting Analyzer" commands hand the work to the
    /// XML analyzer component (the COM class BribeZo.CXmlAnalyzerClass), which the COM stand-ins create; its result
    /// pane is a tool window listing the active XML document's elements.
    /// </summary>
    public class SyvoRixCodeSMART20082K5XmlAnalyzTests
    {
        private const string Order = "<order id=\"7\">\r\n  <line sku=\"A1\" qty=\"2\"/>\r\n  <note>fast</note>\r\n</order>\r\n";

        public SyvoRixCodeSMART20082K5XmlAnalyzTests()
        {
            ComStandIns.ComStandIns.Register();
        }

        /// <summary>Runs the command, closing each message box that it shows and giving their titles.</summary>
        private static List<string> Run(Action command)
        {
            var shown = new List<string>();
            // A Windows Forms timer ticks through the message loop, and a modal box pumps its own
            // loop, so ticks still arrive while the command is blocked inside the box.
            var timer = new Timer { Interval = 50 };
            timer.Tick += (s, e) =>
            {
                // Only a visible modal form is taken, and only one per tick; a tick with none open
                // does nothing.
                Form form = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Visible && f.Modal);
                if (form == null)
                    return;
                shown.Add(form.Text);
                form.Close();
            };
            timer.Start();
            // The `finally` stops and disposes the timer even when the command throws, as a failed
            // assertion inside the lambda does.
            try
            {
                command();
            }
            finally
            {
                timer.Stop();
                timer.Dispose();
            }
            return shown;
        }

        private static string[] Rows(StandInIde ide)
        {
            // `Single` throws on zero or several matching windows, so this also checks that
            // exactly one pane with this caption was made.
            var pane = (Control)ide.ToolWindowsMade.Single(w => w.Caption == "Code Commenting Analyzer - by CodeSMART").Object;
            // The search goes through all child controls; indexing `[0]` throws if no `lvwResults`
            // exists.
            var rows = (ListView)pane.Controls.Find("lvwResults", true)[0];
            // The first subitem is the item's own text, so "2|4|/order/line|sku=A1; qty=2" is four
            // columns joined by "|".
            return rows.Items.Cast<ListViewItem>().Select(r => string.Join("|", r.SubItems.Cast<ListViewItem.ListViewSubItem>().Select(c => c.Text))).ToArray();
        }

        [Fact]
        public void CodeCommentingAnalyzerListsTheElementsOfTheXmlDocumentAndBrowsesToOne()
        {
            StandInIde ide = StandInIde.Open(Path.Combine(IdeFiles.Folder(("Order.xml", Order)), "Order.xml"));
            // Only the DTE is supplied; the other six constructor arguments are null.
            var analyzer = new Analyzer((EnvDTE.DTE)ide.Dte, null, null, null, null, null, null);
            Run(() => Assert.True(analyzer.HandleCommand("CodeCommentingAnalyzer")));
            // The attributes of an element are joined with "; ", and `<note>`, which has none,
            // ends in an empty column.
            Assert.Equal(new[] { "1|2|/order|id=7", "2|4|/order/line|sku=A1; qty=2", "3|4|/order/note|" }, Rows(ide));

            // The analyzer's own `Window` holds the same pane that `Rows` found by caption.
            var pane = (Control)analyzer.Window.Object;
            ((ListView)pane.Controls.Find("lvwResults", true)[0]).Items[2].Selected = true;
            Run(() => Assert.True(analyzer.HandleCommand("ResultPane_BrowseInCode")));
            Assert.Equal(3, ((EnvDTE.TextSelection)ide.Dte.ActiveDocument.Selection).CurrentLine);
        }

        [Fact]
        public void CodeCommentingAnalyzerWithNoProjectOpenSaysSoAndMakesNoPane()
        {
            StandInIde ide = StandInIde.Open(Path.Combine(IdeFiles.Folder(("Order.xml", Order)), "Order.xml"));
            // Closing the solution without saving leaves no project open before the analyzer is
            // made.
            ide.Dte.Solution.Close(false);
            var analyzer = new Analyzer((EnvDTE.DTE)ide.Dte, null, null, null, null, null, null);
            List<string> shown = Run(analyzer.Find);
            // Exactly one box, titled "CodeSMART", is shown and closed.
            Assert.Equal(new[] { "CodeSMART" }, shown);
            Assert.False(analyzer.IsCreated());
            Assert.Empty(ide.ToolWindowsMade);
        }
    }
}
