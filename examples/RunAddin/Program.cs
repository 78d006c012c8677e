// The host's part for an edition's add-in, as Visual Studio would play it, on the stand-in IDE:
//   RunAddin <ProgId> <folder or file> [<Command>[@<line>[-<line>]] ...] [type[@<line>]=<keys>] [select=<component>]
//            [menu=<pane>[@<column>]] [restart]
// makes the IDE over the folder or file, sets the add-in's AppPath as the installer would, creates the Connect class
// by its ProgId, calls OnConnection (ext_cm_Startup) and OnStartupComplete, then Exec for each command named (with
// the caret at the line given, or those lines selected), types the keys given through the keyboard hook (at the line
// given; \n is Enter, \t Tab, \T Shift+Tab), selects a component's node in the Designer Explorer, right-clicks a
// result pane (the tool window whose caption starts so) on its first row in the column given, as the user opens the
// pane's menu before its commands, unloads the add-in and loads it again (restart), prints what changed (the collapsed
// outlining sections too), and calls OnBeginShutdown and OnDisconnection.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using Microsoft.Win32;
using VisualStudioStandIn;

static class Program
{
    // The settings branch (HKCU) of each edition, where its installer writes Settings\AppPath.
    static readonly Dictionary<string, string> SettingsBranch = new Dictionary<string, string>
    {
        { "AxtCS10.Connect", @"Software\SyvoRix\CodeSMART 10" },
        { "AxtCs2008_2K5.Connect", @"Software\SyvoRix\CodeSMART 2009 for VS.NET" },
        { "AxtCs2008_2K3.Connect", @"Software\SyvoRix\CodeSMART 2009 for VS.NET" },
    };

    static int Main(string[] args)
    {
        if (args.Length < 2 || !SettingsBranch.ContainsKey(args[0]))
        {
            Console.Error.WriteLine("RunAddin <ProgId> <folder or file> [<Command>[@<line>[-<line>]] ...] [type[@<line>]=<keys>]; ProgIds: " + string.Join(", ", SettingsBranch.Keys));
            return 2;
        }
        string progId = args[0];
        ComStandIns.ComStandIns.Register();
        // A form's designer file given: the IDE opens over its folder (the form's project), as the user opens the form's project.
        bool design = Regex.IsMatch(args[1], @"\.Designer\.(vb|cs)$", RegexOptions.IgnoreCase);
        var ide = StandInIde.Open(design ? Path.GetDirectoryName(Path.GetFullPath(args[1])) : args[1]);
        StandInIde.Running = ide;
        string addinFolder = Path.GetDirectoryName(typeof(Program).Assembly.Location);
        using (var key = Registry.CurrentUser.CreateSubKey(SettingsBranch[progId] + @"\Settings"))
            key.SetValue("AppPath", addinFolder);

        object connect = Microsoft.VisualBasic.Interaction.CreateObject(progId);
        var addin = ide.AddAddIn(progId, connect);
        var extensibility = (Extensibility.IDTExtensibility2)connect;
        var target = (EnvDTE.IDTCommandTarget)connect;
        Array custom = new object[0];
        string textBefore = ide.ActiveText;
        AnsweringWindows(() => extensibility.OnConnection(ide.Dte, Extensibility.ext_ConnectMode.ext_cm_Startup, addin, ref custom));
        AnsweringWindows(() => extensibility.OnStartupComplete(ref custom));
        // What the start leaves for a moment later (the update check, a few seconds after it) has its turn before the
        // commands: the host runs its messages for five seconds.
        AnsweringWindows(() =>
        {
            for (DateTime until = DateTime.Now.AddSeconds(5); DateTime.Now < until; System.Threading.Thread.Sleep(50))
                System.Windows.Forms.Application.DoEvents();
        });
        Console.WriteLine("Command bars: " + string.Join(", ", ide.CommandBarNames.Distinct()));
        Console.WriteLine("Commands: " + string.Join(", ", ide.CommandNames));
        Console.WriteLine("MenuBar controls: " + string.Join(", ", ide.Controls("MenuBar").Select(c => c.Caption)));
        // The form (the designer file's form file, where there is one) opens in its designer, as a double click on the form
        // opens it after the start.
        if (design)
        {
            string form = Regex.Replace(args[1], @"\.Designer(?=\.(vb|cs)$)", "", RegexOptions.IgnoreCase);
            ide.OpenDocument(File.Exists(form) ? form : args[1]).ProjectItem.Open(EnvDTE.Constants.vsViewKindDesigner);
        }
        string designBefore = PrintDesignerIfChanged(ide, "");

        foreach (string arg in args.Skip(2))
        {
            if (arg.StartsWith("type=") || arg.StartsWith("type@"))
            {
                // The code window is activated, as a click into it does: a keyboard hook follows the window activated.
                ide.Dte.MainWindow.Activate();
                ide.Dte.ActiveDocument.Activate();
                int equals = arg.IndexOf('=');
                if (equals > 5)
                    ide.MoveTo(int.Parse(arg.Substring(5, equals - 5)), 1);
                AnsweringWindows(() => DraraRenStandIn.CKeyboardEvents.Type(arg.Substring(equals + 1).Replace("\\n", "\n").Replace("\\t", "\t").Replace("\\T", DraraRenStandIn.CKeyboardEvents.ShiftTab.ToString()), ide.Type));
                continue;
            }
            if (arg.StartsWith("menu="))
            {
                RightClick(ide, arg.Substring(5).Split('@'));
                continue;
            }
            if (arg == "restart")
            {
                // The add-in unloaded and loaded again in the same IDE, as the user does in the Add-in Manager.
                AnsweringWindows(() => extensibility.OnBeginShutdown(ref custom));
                AnsweringWindows(() => extensibility.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_UserClosed, ref custom));
                connect = Microsoft.VisualBasic.Interaction.CreateObject(progId);
                addin = ide.AddAddIn(progId, connect);
                extensibility = (Extensibility.IDTExtensibility2)connect;
                target = (EnvDTE.IDTCommandTarget)connect;
                AnsweringWindows(() => extensibility.OnConnection(ide.Dte, Extensibility.ext_ConnectMode.ext_cm_Startup, addin, ref custom));
                AnsweringWindows(() => extensibility.OnStartupComplete(ref custom));
                Console.WriteLine("MenuBar controls: " + string.Join(", ", ide.Controls("MenuBar").Select(c => c.Caption)));
                continue;
            }
            if (arg.StartsWith("select="))
            {
                // A click on the component's node in the Designer Explorer's tree, which its commands act on.
                foreach (var tree in ide.Dte.Windows.Cast<EnvDTE.Window>().Where(w => w.Caption == "Designer Explorer")
                    .SelectMany(w => Descendants((System.Windows.Forms.Control)w.Object)).OfType<System.Windows.Forms.TreeView>())
                    tree.SelectedNode = tree.Nodes.Find(arg.Substring(7), true).FirstOrDefault();
                continue;
            }
            string[] parts = arg.Split('@');
            string[] lines = parts.Length > 1 ? parts[1].Split('-') : new string[0];
            if (lines.Length == 1)
                ide.MoveTo(int.Parse(lines[0]), 1);
            else if (lines.Length > 1)
            {
                ide.Select(int.Parse(lines[0]), 1, int.Parse(lines[1]), 1);
                ((EnvDTE.TextSelection)ide.Dte.ActiveDocument.Selection).EndOfLine(true);
            }
            object input = null, output = null;
            bool handled = false;
            string windowsBefore = Windows(ide), collapsedBefore = Collapsed(ide);
            Console.WriteLine("== " + progId + "." + parts[0]);
            AnsweringWindows(() => target.Exec(progId + "." + parts[0], EnvDTE.vsCommandExecOption.vsCommandExecOptionDoDefault, ref input, ref output, ref handled));
            if (ide.ActiveText != textBefore)
                Console.WriteLine("Document:" + Environment.NewLine + ide.ActiveText);
            textBefore = ide.ActiveText;
            if (Collapsed(ide) != collapsedBefore)
                Console.WriteLine("Collapsed:" + Collapsed(ide));
            designBefore = PrintDesignerIfChanged(ide, designBefore);
            string windowsAfter = Windows(ide);
            if (windowsAfter != windowsBefore)
                Console.WriteLine("Windows:" + Environment.NewLine + windowsAfter);
            Console.WriteLine("Status bar: " + ide.Dte.StatusBar.Text);
        }
        if (ide.ActiveText != textBefore)
            Console.WriteLine("Document:" + Environment.NewLine + ide.ActiveText);
        PrintDesignerIfChanged(ide, designBefore);

        AnsweringWindows(() => extensibility.OnBeginShutdown(ref custom));
        AnsweringWindows(() => extensibility.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, ref custom));
        // The IDE quits, disposing its designers and windows, and the windows answered go (closed, not disposed): Mono's
        // graphics library is gone when their finalizers run.
        ide.Quit();
        answered.ForEach(f => f.Dispose());
        return 0;
    }

    // The modal windows answered, disposed at the end.
    static readonly List<System.Windows.Forms.Form> answered = new List<System.Windows.Forms.Form>();

    // Runs the action as a user at the IDE would meet it: each modal window that it shows (a dialog, a message box)
    // is printed with its texts and answered by its OK button (its AcceptButton) with what it holds, else closed.
    static void AnsweringWindows(Action action)
    {
        var timer = new System.Windows.Forms.Timer { Interval = 50 };
        timer.Tick += (s, e) =>
        {
            var form = System.Windows.Forms.Application.OpenForms.Cast<System.Windows.Forms.Form>().FirstOrDefault(f => f.Modal && f.Visible);
            if (form == null)
                return;
            answered.Add(form);
            // Mono's message box draws its text itself, from a field of its form.
            var message = form.GetType().GetField("msgbox_text", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance);
            Console.WriteLine("Dialog: " + form.Text + (message != null ? ": " + message.GetValue(form) : "") + string.Concat(Descendants(form).Where(c => c is System.Windows.Forms.Label || c is System.Windows.Forms.TextBoxBase).Select(c => Environment.NewLine + "    " + c.Text)));
            if (form.AcceptButton != null)
                form.AcceptButton.PerformClick();
            if (form.Visible)
                form.Close();
        };
        timer.Start();
        action();
        timer.Dispose();
    }

    // A right click on the pane's list, on its first row (else its top) in the column given (else the first); prints the
    // commands shown enabled on the menu that it asked for.
    static void RightClick(StandInIde ide, string[] pane)
    {
        var list = Descendants(ide.ToolWindowsMade.LastOrDefault(w => w.Caption.StartsWith(pane[0]))?.Object as System.Windows.Forms.Control).OfType<System.Windows.Forms.ListView>().FirstOrDefault();
        Console.WriteLine("== menu of " + pane[0] + (list == null ? ": there is no such pane." : ""));
        if (list == null)
            return;
        int x = list.Columns.Cast<System.Windows.Forms.ColumnHeader>().Take(pane.Length > 1 ? int.Parse(pane[1]) : 0).Sum(c => c.Width) + 2;
        int y = list.Items.Count > 0 ? list.Items[0].Bounds.Y + 2 : 2;
        var bars = ide.CommandBarNames.Distinct().Select(n => ide.CommandBars.Item(n)).ToDictionary(b => b, b => b.PopupsShown);
        AnsweringWindows(() => typeof(System.Windows.Forms.Control).GetMethod("OnMouseUp", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance)
            .Invoke(list, new object[] { new System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Right, 1, x, y, 0) }));
        foreach (var bar in bars.Keys.Where(b => b.PopupsShown > bars[b]))
            Console.WriteLine("Menu: " + string.Join(", ", ide.Controls(bar.Name).Where(c => c.Visible && c.Enabled).Select(c => c.Caption.Replace("&", ""))));
    }

    // The active document's collapsed outlining sections, each on its own line.
    static string Collapsed(StandInIde ide)
    {
        return ide.ActiveText == null ? "" : string.Concat(ide.CollapsedText.Select(c => Environment.NewLine + "    [" + c + "]"));
    }

    // The components of the active document's designer (name, type, text, tab index, parent, the one selected), printed
    // when they changed.
    static string PrintDesignerIfChanged(StandInIde ide, string before)
    {
        var host = ide.Dte.ActiveDocument?.ActiveWindow.Object as System.ComponentModel.Design.IDesignerHost;
        string design = host == null ? "" : string.Concat(host.Container.Components.Cast<System.ComponentModel.IComponent>().Select(c =>
            Environment.NewLine + "    " + c.Site.Name + " " + c.GetType().FullName + (c is System.Windows.Forms.Control control
                ? " \"" + control.Text + "\" tab " + control.TabIndex + (control.Parent?.Site != null ? " in " + control.Parent.Site.Name : "") : "")
            + (c == (host.GetService(typeof(System.ComponentModel.Design.ISelectionService)) as System.ComponentModel.Design.ISelectionService)?.PrimarySelection ? " (selected)" : "")));
        if (design != before)
            Console.WriteLine("Designer:" + design);
        return design;
    }

    // Each window's caption and what it shows: a tool window's control's text and its lists' rows.
    static string Windows(StandInIde ide)
    {
        return string.Join(Environment.NewLine, ide.Dte.Windows.Cast<EnvDTE.Window>().Where(w => w.Visible).Select(w =>
            "  " + w.Caption + Shows(w.Object as System.Windows.Forms.Control)));
    }

    static string Shows(System.Windows.Forms.Control control)
    {
        if (control == null)
            return "";
        var lines = new List<string>();
        foreach (var list in Descendants(control).OfType<System.Windows.Forms.ListView>())
            lines.AddRange(list.Items.Cast<System.Windows.Forms.ListViewItem>().Select(i => string.Join(" | ", i.SubItems.Cast<System.Windows.Forms.ListViewItem.ListViewSubItem>().Select(s => s.Text))));
        foreach (var box in Descendants(control).OfType<System.Windows.Forms.TextBoxBase>())
            lines.Add(box.Text);
        foreach (var tree in Descendants(control).OfType<System.Windows.Forms.TreeView>())
            lines.AddRange(tree.Nodes.Cast<System.Windows.Forms.TreeNode>().Select(n => n.Text));
        return string.Concat(lines.Select(l => Environment.NewLine + "    " + l));
    }

    static IEnumerable<System.Windows.Forms.Control> Descendants(System.Windows.Forms.Control control)
    {
        if (control == null)
            return Enumerable.Empty<System.Windows.Forms.Control>();
        return new[] { control }.Concat(control.Controls.Cast<System.Windows.Forms.Control>().SelectMany(Descendants));
    }
}
