using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using SyvoRix.CodeSMART2008_2K5.ExtFind;
using StandInIde = VisualStudioStandIn.StandInIde;
using Xunit;

namespace SyvoRix.Tests
{
    /// <summary>
    /// Part 077 (SyvoRix.CodeSMART2008_2K5.ExtFind): extended find and replace of the 2K5 edition, through the find
    /// component (ObteVio.CExtFindClass) and the window handler (PelvoRio.CWindowHandlerClass) that the COM stand-ins
    /// create, on the stand-in IDE over two source files. The component's searches are tested with part 047.
    /// </summary>
    public class SyvoRixCodeSMART20082K5ExtFindTests : IDisposable
    {
        private const string Order = "public class Order\r\n{\r\n    public decimal Total;\r\n}\r\n";
        private const string Invoice = "public class Invoice\r\n{\r\n    public int Totals;\r\n    public decimal Sum() { return Total; }\r\n}\r\n";

        private readonly string appName = "CodeSMART 2K5 ExtFind Tests " + Guid.NewGuid().ToString("N");
        private readonly string folder = IdeFiles.Folder(("Order.cs", Order), ("Invoice.cs", Invoice));
        private readonly CyvaTor.CAppSettings settings;
        private readonly StandInIde ide;
        private ExtendedFind extFind;

        public SyvoRixCodeSMART20082K5ExtFindTests()
        {
            ComStandIns.ComStandIns.Register();
            settings = new CyvaTor.CAppSettingsClass();
            settings.CompanyName = "SyvoRix";
            settings.AppName = appName;
            ide = StandInIde.Open(folder);
            // Its two marker engines need the editor's text manager, which the stand-in IDE hasn't: each says so in a box.
            ModalWindows.Answering(() => extFind = new ExtendedFind((EnvDTE.DTE)ide.Dte, null, settings, settings, null, null));
        }

        public void Dispose()
        {
            extFind.Shutdown();
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(@"Software\SyvoRix\" + appName, false);
            Directory.Delete(folder, true);
        }

        /// <summary>Opens the find window as the add-in's command does, fills in the text, replacement and scope and presses the button.</summary>
        private void FindAndReplace(string find, string replace, int scope, string button)
        {
            ModalWindows.Answering(extFind.ShowFindDialog, form =>
            {
                Find<TextBox>(form, "txtFind").Text = find;
                Find<TextBox>(form, "txtReplace").Text = replace;
                Find<ComboBox>(form, "cboScope").SelectedIndex = scope;
                Find<Button>(form, button).PerformClick();
            });
        }

        private static T Find<T>(Control parent, string name) where T : Control
        {
            return (T)parent.Controls.Find(name, true).Single();
        }

        /// <summary>The rows of a result pane: file name, line, column and the line's text.</summary>
        private string[] Rows(int pane)
        {
            var control = (Control)ide.ToolWindowsMade.Last(w => w.Caption.StartsWith("Find & Replace " + pane)).Object;
            return Find<ListView>(control, "lvwResults").Items.Cast<ListViewItem>().Select(i => Path.GetFileName(i.SubItems[0].Text) + ":" + i.SubItems[1].Text + ":" + i.SubItems[2].Text + ":" + i.SubItems[3].Text).ToArray();
        }

        [Fact]
        public void FindInTheSolutionListsBothFilesAndBrowsesToAMatch()
        {
            int completed = 0, line = 0;
            extFind.OperationCompleted += () => completed++;
            extFind.SelectInCode += l => line = l;

            FindAndReplace("decimal", "", 2, "btnFind");

            Assert.Equal(new[] { "Invoice.cs:4:12:public decimal Sum() { return Total; }", "Order.cs:3:12:public decimal Total;" }, Rows(1));
            Assert.Equal(1, completed);
            Assert.True(extFind.HandleCommand("ResultPane_BrowseInCode", 1));
            Assert.Equal(4, line);
            Assert.EndsWith("Invoice.cs", ide.Dte.ActiveDocument.FullName);
        }

        [Fact]
        public void ReplaceInTheCurrentDocumentLeavesTheOtherFile()
        {
            ide.OpenDocument(Path.Combine(folder, "Order.cs"));

            FindAndReplace("decimal", "double", 0, "btnReplace");

            Assert.Equal(Order.Replace("decimal", "double"), ide.ActiveText);
            Assert.Equal(Invoice, File.ReadAllText(Path.Combine(folder, "Invoice.cs")));
            Assert.Equal(new[] { "Order.cs:3:12:public decimal Total;" }, Rows(1));
        }

        [Fact]
        public void FindLocallySearchesTheActiveDocumentInThePaneActivatedLast()
        {
            extFind.ShowResults(2);
            Assert.Equal(2, Convert.ToInt32(settings.GetSetting("ExtendedFindReplace", "P2", 0)));
            ide.OpenDocument(Path.Combine(folder, "Invoice.cs"));
            ide.MoveTo(4, 38);

            extFind.FindLocally();
            Assert.Equal(new[] { "Invoice.cs:4:35:public decimal Sum() { return Total; }" }, Rows(2));
            Assert.Empty(Rows(1));

            // No word at the caret: nothing is searched, the status bar says so.
            ide.MoveTo(2, 1);
            extFind.FindLocally();
            Assert.Equal("Find & Replace: there is no word at the caret.", ide.StatusBar.Text);
            Assert.Single(Rows(2));
        }

        [Fact]
        public void RefreshIsNotAvailableInTheEvaluationVersion()
        {
            FindAndReplace("decimal", "", 2, "btnFind");

            string box = ModalWindows.Answering(() => extFind.HandleCommand("ResultPane_Refresh", 1));

            Assert.Equal("CodeSMART", box);
            Assert.Equal(2, Rows(1).Length);
        }
    }
}
