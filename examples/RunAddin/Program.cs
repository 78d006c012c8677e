// The host's part for an edition's add-in, as Visual Studio would play it, on the stand-in IDE:
//   RunAddin <ProgId> <folder or file> [<Command>[@<line>] ...] [type[@<line>]=<keys>]
// makes the IDE over the folder or file, sets the add-in's AppPath as the installer would, creates the Connect class
// by its ProgId, calls OnConnection (ext_cm_Startup) and OnStartupComplete, then Exec for each command named (with
// the caret at the line given), types the keys given through the keyboard hook (at the line given; \n is Enter, \t Tab,
// \T Shift+Tab), prints what changed, and calls OnBeginShutdown and OnDisconnection.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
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
            Console.Error.WriteLine("RunAddin <ProgId> <folder or file> [<Command>[@<line>] ...] [type[@<line>]=<keys>]; ProgIds: " + string.Join(", ", SettingsBranch.Keys));
            return 2;
        }
        string progId = args[0];
        ComStandIns.ComStandIns.Register();
        var ide = StandInIde.Open(args[1]);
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
        Console.WriteLine("Command bars: " + string.Join(", ", ide.CommandBarNames.Distinct()));
        Console.WriteLine("Commands: " + string.Join(", ", ide.CommandNames));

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
            string[] parts = arg.Split('@');
            if (parts.Length > 1)
                ide.MoveTo(int.Parse(parts[1]), 1);
            object input = null, output = null;
            bool handled = false;
            string windowsBefore = Windows(ide);
            Console.WriteLine("== " + progId + "." + parts[0]);
            AnsweringWindows(() => target.Exec(progId + "." + parts[0], EnvDTE.vsCommandExecOption.vsCommandExecOptionDoDefault, ref input, ref output, ref handled));
            if (ide.ActiveText != textBefore)
                Console.WriteLine("Document:" + Environment.NewLine + ide.ActiveText);
            textBefore = ide.ActiveText;
            string windowsAfter = Windows(ide);
            if (windowsAfter != windowsBefore)
                Console.WriteLine("Windows:" + Environment.NewLine + windowsAfter);
            Console.WriteLine("Status bar: " + ide.Dte.StatusBar.Text);
        }
        if (ide.ActiveText != textBefore)
            Console.WriteLine("Document:" + Environment.NewLine + ide.ActiveText);

        AnsweringWindows(() => extensibility.OnBeginShutdown(ref custom));
        AnsweringWindows(() => extensibility.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, ref custom));
        return 0;
    }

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
        return new[] { control }.Concat(control.Controls.Cast<System.Windows.Forms.Control>().SelectMany(Descendants));
    }
}
