// Stand-in for Visual Studio's windows (EnvDTE.Window, Windows, the main window, the tool windows that
// Windows2.CreateToolWindow2 makes, which host the add-in's user control in a real WinForms form), its status bar
// (EnvDTE.StatusBar) and its output window panes (EnvDTE.OutputWindow, OutputWindowPanes, OutputWindowPane).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using EnvDTE;

namespace VisualStudioStandIn
{
    public sealed class Window : ComObject
    {
        private readonly StandInIde ide;

        /// <summary>A document's window (content null), its designer (an IDesignerHost), or a tool window hosting a control.</summary>
        internal Window(StandInIde ide, Document document, object content, string caption)
            : base(typeof(EnvDTE80.Window2), typeof(EnvDTE.Window), typeof(EnvDTE80.Window2))
        {
            this.ide = ide;
            Document = document;
            Object = content;
            Caption = caption;
            if (content is Control control)
            {
                Form = new Form { Text = caption, ShowInTaskbar = false };
                control.Dock = DockStyle.Fill;
                Form.Controls.Add(control);
            }
        }

        /// <summary>The form that hosts a tool window's control; null for a document window or the main window.</summary>
        public Form Form { get; }

        public object DTE
        {
            get { return ide.Proxy; }
        }

        public Windows Collection
        {
            get { return ide.Windows; }
        }

        public Document Document { get; }

        /// <summary>A tool window's control, or a designer window's IDesignerHost.</summary>
        public object Object { get; internal set; }

        /// <summary>The kind of the window's Object, as every window has one: a document's code window is the code
        /// editor's (vsViewKindCode), its designer the designer's, a tool window the Guid it was made with.</summary>
        public string ObjectKind { get; internal set; }

        public string Caption
        {
            get { return Form?.Text ?? caption; }
            set
            {
                caption = value;
                if (Form != null)
                    Form.Text = value;
            }
        }
        private string caption;

        public string Kind
        {
            get { return Document != null ? "Document" : "Tool"; }
        }

        public vsWindowType Type
        {
            get { return Document != null ? vsWindowType.vsWindowTypeDocument : Form != null ? vsWindowType.vsWindowTypeToolWindow : vsWindowType.vsWindowTypeMainWindow; }
        }

        public bool Visible
        {
            // The setter acts only on a tool window's form. For a document window or the main
            // window the value is ignored, and the getter reports whether the document is still in
            // the open list, or true for the main window.
            get { return Form?.Visible ?? (Document == null || ide.Documents.List.Contains(Document)); }
            set
            {
                if (Form != null)
                    Form.Visible = value;
            }
        }

        /// <summary>A tool window's form; for the main window a form made when its handle is first asked for.</summary>
        public IntPtr HWnd
        {
            get
            {
                if (Form == null && Document == null && mainForm == null)
                    mainForm = new Form { Text = Caption, ShowInTaskbar = false };
                return (Form ?? mainForm)?.Handle ?? IntPtr.Zero;
            }
        }
        private Form mainForm;

        /// <summary>Disposes the window's form (a tool window's, the main window's) and the forms that it owns.</summary>
        internal void DisposeForms()
        {
            foreach (Form form in new[] { Form, mainForm }.Where(f => f != null))
                Dispose(form);
        }

        private static void Dispose(Form form)
        {
            foreach (Form owned in form.OwnedForms)
                Dispose(owned);
            form.Dispose();
        }

        /// <summary>
        /// A window with no form, a document window or the main window, reports a fixed position of
        /// 0, 0 and a size of 1024 by 768. It ignores these setters, while Visual Studio moves and
        /// sizes such windows.
        /// </summary>
        public int Left { get { return Form?.Left ?? 0; } set { if (Form != null) Form.Left = value; } }

        public int Top { get { return Form?.Top ?? 0; } set { if (Form != null) Form.Top = value; } }

        public int Width { get { return Form?.Width ?? 1024; } set { if (Form != null) Form.Width = value; } }

        public int Height { get { return Form?.Height ?? 768; } set { if (Form != null) Form.Height = value; } }

        /// <summary>
        /// This and the next three properties are plain stored values in this stub. Setting them
        /// docks, floats, links or hides nothing, where Visual Studio changes the window itself.
        /// </summary>
        public vsWindowState WindowState { get; set; } = vsWindowState.vsWindowStateNormal;

        public bool IsFloating { get; set; }

        public bool Linkable { get; set; }

        public bool AutoHides { get; set; }

        /// <summary>
        /// Empty body: the picture is ignored and no tab changes, where Visual Studio shows it on
        /// the window's tab.
        /// </summary>
        public void SetTabPicture(object picture)
        {
        }

        public object Selection
        {
            get { return Document?.Selection; }
        }

        public ProjectItem ProjectItem
        {
            get { return Document?.ProjectItem; }
        }

        public Project Project
        {
            get { return Document?.ProjectItem?.ContainingProject; }
        }

        public void Activate()
        {
            if (Document != null)
                ide.Activate(Document, this);
            else
                ide.ActivateWindow(this);
        }

        public void SetFocus()
        {
            Activate();
        }

        public void Close(vsSaveChanges save)
        {
            if (Document != null && Document.DesignerWindow == this)
                ide.CloseDesigner(Document);
            else if (Document != null)
                Document.Close(save);
            else
                Visible = false;
        }
    }

    [System.Reflection.DefaultMember("Item")]
    /// <summary>A text document window's Object.</summary>
    public sealed class TextWindow : ComObject
    {
        internal TextWindow(Window parent) : base(typeof(EnvDTE.TextWindow))
        {
            Parent = parent;
        }

        public Window Parent { get; }
    }

    public sealed class Windows : ComObject
    {
        private readonly StandInIde ide;
        private readonly List<Window> list;

        internal Windows(StandInIde ide, List<Window> list) : base(typeof(EnvDTE80.Windows2), typeof(EnvDTE.Windows), typeof(EnvDTE80.Windows2))
        {
            this.ide = ide;
            this.list = list;
        }

        public object DTE
        {
            get { return ide.Proxy; }
        }

        public object Parent
        {
            get { return ide.Proxy; }
        }

        public int Count
        {
            get { return list.Count; }
        }

        /// <summary>By 1-based position, by caption or by the kind Guid it was made with (the Output window's too).</summary>
        public Window Item(object index)
        {
            if (index is string name)
                return list.Append(ide.Output).FirstOrDefault(w => w.Caption == name || string.Equals(w.ObjectKind, name, StringComparison.OrdinalIgnoreCase)) ?? throw new ArgumentException(name);
            return list[Convert.ToInt32(index) - 1];
        }

        public IEnumerator GetEnumerator()
        {
            return list.Select(w => w.Proxy).ToList().GetEnumerator();
        }

        /// <summary>Makes the class's user control from the assembly file and hosts it in a new tool window.</summary>
        public Window CreateToolWindow2(object addin, string assembly, string @class, string caption, string guidPosition, ref object controlObject)
        {
            Control control = (Control)Assembly.LoadFrom(assembly).CreateInstance(@class, false);
            var window = new Window(ide, null, control, caption) { ObjectKind = guidPosition };
            list.Add(window);
            controlObject = control;
            return window;
        }
    }

    public sealed class StatusBar : ComObject
    {
        private readonly StandInIde ide;

        internal StatusBar(StandInIde ide) : base(typeof(EnvDTE.StatusBar), typeof(EnvDTE.StatusBar))
        {
            this.ide = ide;
        }

        public object DTE
        {
            get { return ide.Proxy; }
        }

        public string Text { get; set; } = "";

        /// <summary>The progress shown: its label, amount and total; null while none is shown.</summary>
        public Tuple<string, int, int> ShownProgress { get; private set; }

        public void Clear()
        {
            Text = "";
        }

        public void Progress(bool inProgress, string label, int amountCompleted, int total)
        {
            ShownProgress = inProgress ? Tuple.Create(label, amountCompleted, total) : null;
        }

        /// <summary>
        /// Animate, Highlight and SetLineColumnCharacter have empty bodies, and ShowTextUpdates
        /// ignores its argument and always returns true. Nothing is animated, highlighted or shown
        /// as a caret position, unlike Visual Studio's status bar. Only Text and ShownProgress keep
        /// what callers set.
        /// </summary>
        public void Animate(bool on, object animationType)
        {
        }

        public void Highlight(bool highlight)
        {
        }

        public bool ShowTextUpdates(bool textUpdates)
        {
            return true;
        }

        public void SetLineColumnCharacter(int line, int column, int character)
        {
        }
    }

    [System.Reflection.DefaultMember("Item")]
    public sealed class ToolWindows : ComObject
    {
        internal ToolWindows(StandInIde ide) : base(typeof(EnvDTE80.ToolWindows), typeof(EnvDTE80.ToolWindows), typeof(EnvDTE.OutputWindow), typeof(OutputWindowPanes))
        {
            DTE = ide.Proxy;
            Panes.Add(new OutputWindowPane(this, "Build") { Guid = "{1BD8A850-02D1-11D1-BEE7-00A0C913D1F8}" });
        }

        internal readonly List<OutputWindowPane> Panes = new List<OutputWindowPane>();

        public object DTE { get; }

        public ToolWindows OutputWindow
        {
            get { return this; }
        }

        public ToolWindows OutputWindowPanes
        {
            get { return this; }
        }

        public int Count
        {
            get { return Panes.Count; }
        }

        public OutputWindowPane Item(object index)
        {
            if (index is string name)
                return Panes.FirstOrDefault(p => p.Name == name || string.Equals(p.Guid, name, StringComparison.OrdinalIgnoreCase)) ?? throw new ArgumentException(name);
            return Panes[Convert.ToInt32(index) - 1];
        }

        public OutputWindowPane Add(string name)
        {
            var pane = new OutputWindowPane(this, name);
            Panes.Add(pane);
            return pane;
        }

        public IEnumerator GetEnumerator()
        {
            return Panes.Select(p => p.Proxy).ToList().GetEnumerator();
        }
    }

    public sealed class OutputWindowPane : ComObject
    {
        private readonly ToolWindows windows;
        internal readonly StringBuilder Text = new StringBuilder();

        internal OutputWindowPane(ToolWindows windows, string name) : base(typeof(EnvDTE.OutputWindowPane), typeof(EnvDTE.OutputWindowPane))
        {
            this.windows = windows;
            Name = name;
        }

        public string Name { get; }

        public string Guid { get; internal set; }

        public object DTE
        {
            get { return windows.DTE; }
        }

        public ToolWindows Collection
        {
            get { return windows; }
        }

        public void OutputString(string text)
        {
            Text.Append(text);
        }

        public void Clear()
        {
            Text.Clear();
        }

        /// <summary>
        /// Empty body: nothing is brought forward, where Visual Studio makes this pane the one
        /// shown in the Output window.
        /// </summary>
        public void Activate()
        {
        }
    }
}
