// Stand-in for the Visual Studio IDE (EnvDTE80.DTE2), the host that loads the add-ins: a plain IDE over real
// files on disk that lets the add-ins' code run and be tried, with only the members that code calls. Open makes
// it over a folder, a solution, a project or one source file; the add-in gets Dte. The host program and the tests
// drive it as a user would (open a document, move the caret, select, run a command) and read what it shows.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.IO;
using System.Linq;
using EnvDTE;
using Microsoft.CodeAnalysis;
using Cs = Microsoft.CodeAnalysis.CSharp.Syntax;
using Vb = Microsoft.CodeAnalysis.VisualBasic.Syntax;

namespace VisualStudioStandIn
{
    public sealed class StandInIde : ComObject
    {
        private readonly List<Window> windows = new List<Window>();
        private readonly Dictionary<string, Document> otherDocuments = new Dictionary<string, Document>();
        private readonly Dictionary<string, Properties> optionsPages = new Dictionary<string, Properties>();
        private readonly List<DesignSurface> designs = new List<DesignSurface>();
        private Document activeDocument;
        private Window activeWindow;

        private StandInIde(string path) : base(typeof(EnvDTE80.DTE2), typeof(EnvDTE.DTE), typeof(EnvDTE80.DTE2), typeof(Microsoft.VisualStudio.OLE.Interop.IServiceProvider))
        {
            Documents = new Documents(this);
            Windows = new Windows(this, windows);
            MainWindow = new Window(this, null, null, "Microsoft Visual Studio") { ObjectKind = EnvDTE.Constants.vsWindowKindMainWindow };
            windows.Add(MainWindow);
            activeWindow = MainWindow;
            StatusBar = new StatusBar(this);
            ToolWindows = new ToolWindows(this);
            Output = new Window(this, null, ToolWindows, "Output") { ObjectKind = EnvDTE.Constants.vsWindowKindOutput };
            Commands = new Commands(this);
            CommandBars = new CommandBars(this, new[] { "MenuBar", "Standard", "Code Window", "Selection", "Tools", "Solution", "Solution Folder", "Project", "Item" });
            AddIns = new AddIns(this);
            Events = new Events(this);
            ItemOperations = new ItemOperations(this);
            UndoContext = new UndoContext(this);
            Solution = new Solution(this, Path.GetFullPath(path));
            // The Tools/Options values that the add-ins read, as a new installation has them.
            OptionsPage("FontsAndColors", "TextEditor")["FontFamily"] = "Consolas";
            OptionsPage("FontsAndColors", "TextEditor")["FontSize"] = (short)10;
            OptionsPage("FontsAndColors", "TextEditor")["FontCharacterSet"] = (byte)1;
            OptionsPage("FontsAndColors", "Dialogs and Tool Windows")["FontFamily"] = "Segoe UI";
            OptionsPage("FontsAndColors", "Dialogs and Tool Windows")["FontSize"] = (short)9;
            OptionsPage("FontsAndColors", "Dialogs and Tool Windows")["FontCharacterSet"] = (byte)1;
            OptionsPage("Environment", "Keyboard")["Scheme"] = "(Default)";
        }

        /// <summary>
        /// Opens the IDE over a folder, a .sln, a .csproj or .vbproj, or one .vb or .cs file, which is then the
        /// active document.
        /// </summary>
        public static StandInIde Open(string path)
        {
            var ide = new StandInIde(path);
            ide.Events.SolutionEvents.RaiseOpened();
            if (File.Exists(path) && !path.EndsWith("proj", StringComparison.OrdinalIgnoreCase) && !path.EndsWith(".sln", StringComparison.OrdinalIgnoreCase))
                ide.OpenDocument(path);
            return ide;
        }

        /// <summary>The IDE that CreateObject("VisualStudio.DTE.&lt;version&gt;") hands out (AutomationServers.cs).</summary>
        public static StandInIde Running { get; set; }

        public EnvDTE80.DTE2 Dte
        {
            get { return (EnvDTE80.DTE2)Proxy; }
        }

        /// <summary>Opens the file (if it isn't open) and activates it, raising the events.</summary>
        public EnvDTE.Document OpenDocument(string file)
        {
            return (EnvDTE.Document)Open(DocumentOf(file), true).Proxy;
        }

        /// <summary>Makes a designer window over a designer host (a System.ComponentModel.Design.DesignSurface's), which
        /// is the window's Object, as a form designer's is; the host gets the designer's name service if it has none.
        /// With a file, the window is that file's document's designer view, and the name service knows its language.</summary>
        public EnvDTE.Window OpenDesigner(IDesignerHost designerHost, string caption, string file = null)
        {
            var services = (IServiceContainer)designerHost.GetService(typeof(IServiceContainer));
            if (designerHost.GetService(typeof(INameCreationService)) == null)
                services.AddService(typeof(INameCreationService), new NameCreationService(designerHost.Container, file == null ? null : DocumentOf(file).Language));
            var window = new Window(this, file == null ? null : DocumentOf(file), null, caption) { Object = designerHost, ObjectKind = EnvDTE.Constants.vsViewKindDesigner };
            windows.Add(window);
            return (EnvDTE.Window)window.Proxy;
        }

        /// <summary>Puts the caret (1-based line and column) into the active document.</summary>
        public void MoveTo(int line, int column)
        {
            activeDocument.Selection.MoveToLineAndOffset(line, column, false);
        }

        public void Select(int startLine, int startColumn, int endLine, int endColumn)
        {
            activeDocument.Selection.MoveToLineAndOffset(startLine, startColumn, false);
            activeDocument.Selection.MoveToLineAndOffset(endLine, endColumn, true);
        }

        /// <summary>Types the text at the caret, over the selection, as the keyboard would.</summary>
        public void Type(string text)
        {
            activeDocument.Selection.Insert(text, (int)vsInsertFlags.vsInsertFlagsCollapseToEnd);
        }

        /// <summary>The active document's current text.</summary>
        public string ActiveText
        {
            get { return activeDocument?.TextDocument.Buffer.Text; }
        }

        /// <summary>The text of each collapsed outlining section of the active document.</summary>
        public IEnumerable<string> CollapsedText
        {
            get { return activeDocument.TextDocument.Collapsed.Select(c => activeDocument.TextDocument.Buffer.Get(c.Item1.Index, c.Item2.Index)); }
        }

        /// <summary>Makes an add-in known to the IDE, one a ProgID as Visual Studio keeps it (a later load takes the
        /// one listed, with the new connect object); its commands, those made at an earlier load too, run through the
        /// connect object's IDTCommandTarget.</summary>
        public EnvDTE.AddIn AddAddIn(string progId, object connect)
        {
            AddIn addIn = AddIns.List.FirstOrDefault(a => a.ProgID == progId);
            if (addIn == null)
                AddIns.List.Add(addIn = new AddIn(this, progId, connect));
            addIn.Object = connect;
            addIn.Connected = true;
            return (EnvDTE.AddIn)addIn.Proxy;
        }

        /// <summary>The tool windows that CreateToolWindow2 made: Caption, Object (the hosted control), Form.</summary>
        public IEnumerable<Window> ToolWindowsMade
        {
            get { return windows.Where(w => w.Form != null); }
        }

        /// <summary>The full names of the commands made.</summary>
        public IEnumerable<string> CommandNames
        {
            get { return Commands.List.Select(c => c.Name); }
        }

        /// <summary>The names of all command bars, the popups' bars included.</summary>
        public IEnumerable<string> CommandBarNames
        {
            get { return CommandBars.List.Select(b => b.Name).Concat(CommandBars.AllControls.Where(c => c.CommandBar != null).Select(c => c.CommandBar.Name)); }
        }

        /// <summary>The controls of a bar (by name), in their order.</summary>
        public IEnumerable<CommandBarControl> Controls(string commandBar)
        {
            return CommandBars.Item(commandBar).Controls.List;
        }

        /// <summary>The text written to an output window pane.</summary>
        public string OutputText(string pane)
        {
            return ToolWindows.Item(pane).Text.ToString();
        }

        /// <summary>The button image that a command bar control's CopyFace put on the clipboard.</summary>
        internal object CopiedFace { get; set; }

        /// <summary>The names of the IDE's own commands that were executed (the stand-in runs Edit.CommentSelection,
        /// Edit.UncommentSelection and Edit.CollapseToDefinitions).</summary>
        public List<string> ExecutedCommands { get; } = new List<string>();

        /// <summary>A Tools/Options page, as get_Properties reads it; its values can be set here.</summary>
        public Dictionary<string, object> OptionsPage(string category, string page)
        {
            string key = category + "\\" + page;
            if (!optionsPages.ContainsKey(key))
                optionsPages[key] = new Properties(this, Proxy, new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase));
            return optionsPages[key].Values;
        }

        // DTE

        // As the DTE property (a method, since Dte stands beside it and VB doesn't tell the two apart).
        public object get_DTE()
        {
            return Proxy;
        }

        public object Application
        {
            get { return Proxy; }
        }

        public string Name
        {
            get { return "Microsoft Visual Studio"; }
        }

        public string FullName
        {
            get { return Path.Combine(Path.GetDirectoryName(typeof(StandInIde).Assembly.Location), "devenv.exe"); }
        }

        public string Version { get; set; } = "10.0";

        /// <summary>The IDE's VSIP services (IServiceProvider): its packages, editor and fonts aren't here, so none is
        /// found (E_NOINTERFACE).</summary>
        public int QueryService(ref Guid guidService, ref Guid riid, out IntPtr ppvObject)
        {
            ppvObject = IntPtr.Zero;
            return unchecked((int)0x80004002);
        }

        /// <summary>The IDE's command line after devenv.exe (empty: an IDE started by a user).</summary>
        public string CommandLineArguments { get; set; } = "";

        public string RegistryRoot { get; set; } = @"Software\Microsoft\VisualStudio\10.0";

        public string Edition
        {
            get { return "Professional"; }
        }

        public int LocaleID
        {
            get { return 1033; }
        }

        public vsIDEMode Mode
        {
            get { return vsIDEMode.vsIDEModeDesign; }
        }

        public bool SuppressUI { get; set; }

        public bool UserControl { get; set; } = true;

        public Solution Solution { get; }

        public Documents Documents { get; }

        public Windows Windows { get; }

        public Window MainWindow { get; }

        public StatusBar StatusBar { get; }

        public ToolWindows ToolWindows { get; }

        /// <summary>The Output window, which Windows.Item finds by its kind (not listed among the windows): its Object is the OutputWindow.</summary>
        internal Window Output { get; }

        public Commands Commands { get; }

        public CommandBars CommandBars { get; }

        public AddIns AddIns { get; }

        public Events Events { get; }

        public ItemOperations ItemOperations { get; }

        public Document ActiveDocument
        {
            get { return activeDocument; }
        }

        public Window ActiveWindow
        {
            get { return activeWindow; }
        }

        public UndoContext UndoContext { get; }

        public SourceControl SourceControl
        {
            get { return new SourceControl(this); }
        }

        /// <summary>The active document's project, else the first one, as Solution Explorer would select it.</summary>
        public object ActiveSolutionProjects
        {
            get
            {
                Project project = activeDocument?.ProjectItem?.ContainingProject ?? Solution.List.FirstOrDefault();
                return project == null ? new object[0] : new[] { project.Proxy };
            }
        }

        public Properties Properties(string category, string page)
        {
            OptionsPage(category, page);
            return optionsPages[category + "\\" + page];
        }

        /// <summary>Runs an add-in's command by its full name; the IDE's own commands are recorded, and of them
        /// Edit.CommentSelection, Edit.UncommentSelection, Edit.CollapseToDefinitions and Edit.Delete (on a form designer) run.</summary>
        public void ExecuteCommand(string commandName, string commandArgs)
        {
            Command command = Commands.List.FirstOrDefault(c => string.Equals(c.Name, commandName, StringComparison.OrdinalIgnoreCase));
            if (command != null)
            {
                Execute(command, commandArgs);
                return;
            }
            Command ideCommand = Commands.IdeCommand(commandName);
            if (!Events.CommandEvents.RaiseBeforeExecute(ideCommand.Guid, ideCommand.ID, commandArgs))
            {
                ExecutedCommands.Add(commandName);
                if (string.Equals(commandName, "Edit.CommentSelection", StringComparison.OrdinalIgnoreCase))
                    CommentSelection();
                else if (string.Equals(commandName, "Edit.UncommentSelection", StringComparison.OrdinalIgnoreCase))
                    UncommentSelection();
                else if (string.Equals(commandName, "Edit.CollapseToDefinitions", StringComparison.OrdinalIgnoreCase))
                    CollapseToDefinitions();
                else if (string.Equals(commandName, "Edit.Delete", StringComparison.OrdinalIgnoreCase) && activeWindow.Object is IDesignerHost host)
                    DeleteSelectedComponents(host);
            }
            Events.CommandEvents.RaiseAfterExecute(ideCommand.Guid, ideCommand.ID, commandArgs);
        }

        /// <summary>Edit.Delete on a form designer: the components selected in it are destroyed by its designer host; the form
        /// itself stays, as Visual Studio's designer keeps it.</summary>
        private static void DeleteSelectedComponents(IDesignerHost host)
        {
            var selection = (ISelectionService)host.GetService(typeof(ISelectionService));
            foreach (IComponent component in selection.GetSelectedComponents().OfType<IComponent>().Where(c => c != host.RootComponent).ToList())
                host.DestroyComponent(component);
        }

        // The active document's line comment: ' in VB, // in C#; null for other text.
        private string LineComment
        {
            get { return activeDocument?.Language == "Basic" ? "'" : activeDocument?.Language == "CSharp" ? "//" : null; }
        }

        // The lines that the selection covers (a selection that ends at a line's start leaves that line out), or the
        // caret's line where nothing is selected: the first and the count.
        private Tuple<int, int> SelectedLines()
        {
            TextBuffer buffer = activeDocument.TextDocument.Buffer;
            TextSelection selection = activeDocument.Selection;
            int bottom = selection.BottomLine;
            if (!selection.IsEmpty && selection.BottomPoint.Index == buffer.LineStart(bottom))
                bottom--;
            return Tuple.Create(selection.TopLine, Math.Max(1, bottom - selection.TopLine + 1));
        }

        /// <summary>Edit.CommentSelection: the language's line comment before each non-blank line of the selection (the
        /// caret's line where nothing is selected), at the lines' least indentation.</summary>
        private void CommentSelection()
        {
            string token = LineComment;
            if (token == null)
                return;
            TextBuffer buffer = activeDocument.TextDocument.Buffer;
            Tuple<int, int> range = SelectedLines();
            int top = range.Item1;
            var lines = Enumerable.Range(top, range.Item2).Select(line => buffer.Get(buffer.LineStart(line), buffer.LineEnd(line))).ToList();
            var indents = lines.Where(text => text.Trim().Length > 0).Select(text => text.Length - text.TrimStart().Length).ToList();
            if (indents.Count == 0)
                return;
            for (int i = 0; i < lines.Count; i++)
                if (lines[i].Trim().Length > 0)
                    buffer.Replace(buffer.LineStart(top + i) + indents.Min(), buffer.LineStart(top + i) + indents.Min(), token);
        }

        /// <summary>Edit.UncommentSelection, the reverse of Edit.CommentSelection: one leading line comment of the
        /// language (after the line's indentation) taken off each line of the selection, or of the caret's line; the
        /// other lines stay as they are.</summary>
        private void UncommentSelection()
        {
            string token = LineComment;
            if (token == null)
                return;
            TextBuffer buffer = activeDocument.TextDocument.Buffer;
            Tuple<int, int> range = SelectedLines();
            for (int line = range.Item1; line < range.Item1 + range.Item2; line++)
            {
                string text = buffer.Get(buffer.LineStart(line), buffer.LineEnd(line));
                int indent = text.Length - text.TrimStart().Length;
                if (string.CompareOrdinal(text, indent, token, 0, token.Length) == 0)
                    buffer.Replace(buffer.LineStart(line) + indent, buffer.LineStart(line) + indent + token.Length, "");
            }
        }

        /// <summary>Edit.CollapseToDefinitions: the body of each member that has one (a method, constructor, operator,
        /// property or event with accessors, of every type of the document) folded as an outlining section, from the
        /// end of its declaration's line to its end (the closing brace, or End Sub ...), as the document keeps the
        /// sections of EditPoint.OutlineSection. Types stay open; a member on one line has nothing to fold.</summary>
        private void CollapseToDefinitions()
        {
            CodeModel model = activeDocument?.CodeModel;
            if (model == null)
                return;
            TextDocument document = activeDocument.TextDocument;
            TextBuffer buffer = document.Buffer;
            foreach (SyntaxNode member in model.Root.DescendantNodes())
            {
                SyntaxNode header;
                switch (member)
                {
                    case Cs.BaseMethodDeclarationSyntax method when method.Body != null:
                        header = method.Body;
                        break;
                    case Cs.BasePropertyDeclarationSyntax property when property.AccessorList != null:
                        header = property.AccessorList;
                        break;
                    case Vb.MethodBlockBaseSyntax method when !(method is Vb.AccessorBlockSyntax):
                        header = method.BlockStatement;
                        break;
                    case Vb.PropertyBlockSyntax property:
                        header = property.PropertyStatement;
                        break;
                    case Vb.EventBlockSyntax @event:
                        header = @event.EventStatement;
                        break;
                    default:
                        continue;
                }
                // A C# member's declaration ends before its body's brace: the fold starts at the end of the line of the
                // declaration's last token; a VB one's at the end of its declaration statement's line.
                int declarationEnd = model.IsBasic ? header.Span.End : header.GetFirstToken().GetPreviousToken().Span.End;
                int start = buffer.LineEnd(buffer.LineOf(declarationEnd)), end = member.Span.End;
                if (start >= end || document.Collapsed.Any(c => c.Item1.Index == start && c.Item2.Index == end))
                    continue;
                document.Collapsed.Add(Tuple.Create(new EditPoint(document, start), new EditPoint(document, end)));
            }
        }

        public Document OpenFile(string viewKind, string fileName)
        {
            return Open(DocumentOf(fileName), true);
        }

        public bool IsOpenFile(string viewKind, string fileName)
        {
            return Documents.List.Any(d => d.FullName == Path.GetFullPath(fileName));
        }

        /// <summary>Raises the shutdown, then lets go on this thread of what the IDE holds: the forms' designs (their windows
        /// open or closed) and its windows' forms with the forms they own, which Mono's finalizers would lay out after
        /// its graphics library is gone.</summary>
        public void Quit()
        {
            Events.DTEEvents.RaiseOnBeginShutdown();
            designs.ForEach(d => d.Dispose());
            designs.Clear();
            windows.ForEach(w => w.DisposeForms());
        }

        // The work behind the objects.

        internal vsCommandStatus QueryStatus(Command command)
        {
            var target = command.AddIn?.Object as IDTCommandTarget;
            if (target == null)
                return vsCommandStatus.vsCommandStatusSupported | vsCommandStatus.vsCommandStatusEnabled;
            vsCommandStatus status = vsCommandStatus.vsCommandStatusUnsupported;
            object text = null;
            target.QueryStatus(command.Name, vsCommandStatusTextWanted.vsCommandStatusTextWantedNone, ref status, ref text);
            return status;
        }

        /// <summary>Runs a command through its add-in (QueryStatus, then Exec); false where it didn't run.</summary>
        internal bool Execute(Command command, object customIn)
        {
            if (Events.CommandEvents.RaiseBeforeExecute(command.Guid, command.ID, customIn))
                return false;
            bool handled = false;
            var target = command.AddIn?.Object as IDTCommandTarget;
            if (target != null && (QueryStatus(command) & vsCommandStatus.vsCommandStatusEnabled) != 0)
            {
                object variantOut = null;
                target.Exec(command.Name, vsCommandExecOption.vsCommandExecOptionDoDefault, ref customIn, ref variantOut, ref handled);
            }
            Events.CommandEvents.RaiseAfterExecute(command.Guid, command.ID, customIn);
            return handled;
        }

        /// <summary>The document of a file: its project item's, or one outside the solution.</summary>
        internal Document DocumentOf(string file)
        {
            file = Path.GetFullPath(file);
            ProjectItem item = Solution.AllItems.FirstOrDefault(i => i.File == file);
            if (item != null)
                return item.TextDocument;
            if (!otherDocuments.ContainsKey(file))
                otherDocuments[file] = new Document(this, file, null);
            return otherDocuments[file];
        }

        internal Document Open(Document document, bool activate)
        {
            if (!Documents.List.Contains(document))
            {
                Events.DocumentEvents.RaiseDocumentOpening(document.FullName);
                Documents.List.Add(document);
                windows.Add(document.Window);
                Events.WindowEvents.RaiseWindowCreated(document.Window);
                Events.DocumentEvents.RaiseDocumentOpened(document);
            }
            if (activate)
                Activate(document);
            return document;
        }

        /// <summary>Makes the document active, with the given window of it (its designer) or else its code window.</summary>
        internal void Activate(Document document, Window window = null)
        {
            Open(document, false);
            activeDocument = document;
            ActivateWindow(window ?? document.Window);
        }

        internal void ActivateWindow(Window window)
        {
            if (window.Form != null)
                window.Form.Show();
            if (window.Document != null)
                window.Document.LastActiveWindow = window;
            if (window == activeWindow)
                return;
            Window lost = activeWindow;
            activeWindow = window;
            Events.WindowEvents.RaiseWindowActivated(window, lost);
        }

        /// <summary>Opens a document's form designer: a window whose Object is the IDesignerHost of a design surface loaded from
        /// the form's designer file (FormDesignerLoader), with the designer's name service.</summary>
        internal Window OpenDesigner(Document document)
        {
            if (document.DesignerWindow == null)
            {
                if (document.DesignerHost == null)
                {
                    var surface = new DesignSurface();
                    designs.Add(surface);
                    surface.BeginLoad(new FormDesignerLoader(document));
                    var host = (IDesignerHost)surface.GetService(typeof(IDesignerHost));
                    ((IServiceContainer)host.GetService(typeof(IServiceContainer))).AddService(typeof(INameCreationService), new NameCreationService(host.Container, document.Language));
                    document.DesignerHost = host;
                }
                document.DesignerWindow = new Window(this, document, document.DesignerHost, document.Name + " [Design]") { ObjectKind = EnvDTE.Constants.vsViewKindDesigner };
                windows.Add(document.DesignerWindow);
                Events.WindowEvents.RaiseWindowCreated(document.DesignerWindow);
            }
            activeDocument = document;
            ActivateWindow(document.DesignerWindow);
            return document.DesignerWindow;
        }

        internal void CloseDesigner(Document document)
        {
            Window designer = document.DesignerWindow;
            Events.WindowEvents.RaiseWindowClosing(designer);
            windows.Remove(designer);
            document.DesignerWindow = null;
            if (activeWindow == designer)
                ActivateWindow(activeDocument?.Window ?? MainWindow);
        }

        internal void Close(Document document)
        {
            Events.DocumentEvents.RaiseDocumentClosing(document);
            Events.WindowEvents.RaiseWindowClosing(document.Window);
            Documents.List.Remove(document);
            windows.Remove(document.Window);
            if (activeDocument == document)
            {
                activeDocument = null;
                if (Documents.List.Count > 0)
                    Activate(Documents.List.Last());
                else
                    ActivateWindow(MainWindow);
            }
        }

        internal void RaiseSelectionChange()
        {
            Events.SelectionEvents.RaiseOnChange();
        }

        internal void RaiseLineChanged(Document document, int first, int last)
        {
            Events.TextEditorEvents.RaiseLineChanged(document, first, last);
        }
    }

    public sealed class ItemOperations : ComObject
    {
        private readonly StandInIde ide;

        internal ItemOperations(StandInIde ide) : base(typeof(EnvDTE.ItemOperations), typeof(EnvDTE.ItemOperations))
        {
            this.ide = ide;
        }

        public object DTE
        {
            get { return ide.Proxy; }
        }

        public Window OpenFile(string fileName, string viewKind)
        {
            return ide.Open(ide.DocumentOf(fileName), true).Window;
        }

        public bool IsFileOpen(string fileName, string viewKind)
        {
            return ide.IsOpenFile(viewKind, fileName);
        }
    }

    /// <summary>
    /// The designer's name service: a name is valid when it is an identifier, not a keyword of the form's language
    /// ("Basic" or "CSharp"; none known without a file), that no other component of the designer has; a new one is the
    /// type's name followed by the first free number.
    /// </summary>
    internal sealed class NameCreationService : INameCreationService
    {
        private readonly IContainer container;
        private readonly string language;

        internal NameCreationService(IContainer container, string language)
        {
            this.container = container;
            this.language = language;
        }

        public bool IsValidName(string name)
        {
            return !string.IsNullOrEmpty(name) && (char.IsLetter(name[0]) || name[0] == '_') && name.All(c => char.IsLetterOrDigit(c) || c == '_')
                && !(language == "CSharp" && Microsoft.CodeAnalysis.CSharp.SyntaxFacts.IsReservedKeyword(Microsoft.CodeAnalysis.CSharp.SyntaxFacts.GetKeywordKind(name)))
                && !(language == "Basic" && Microsoft.CodeAnalysis.VisualBasic.SyntaxFacts.IsReservedKeyword(Microsoft.CodeAnalysis.VisualBasic.SyntaxFacts.GetKeywordKind(name)))
                && container.Components[name] == null;
        }

        public void ValidateName(string name)
        {
            if (!IsValidName(name))
                throw new ArgumentException("'" + name + "' is not a valid name here.");
        }

        public string CreateName(IContainer container, Type dataType)
        {
            string prefix = char.ToLowerInvariant(dataType.Name[0]) + dataType.Name.Substring(1);
            int number = 1;
            while (!IsValidName(prefix + number))
                number++;
            return prefix + number;
        }
    }

    /// <summary>
    /// Stand-in for EnvDTE.UndoContext: the edits made while it is open are one step; SetAborted undoes them
    /// (the open documents get back the text they had when it was opened).
    /// </summary>
    public sealed class UndoContext : ComObject
    {
        private readonly StandInIde ide;
        private Dictionary<Document, string> texts;

        internal UndoContext(StandInIde ide) : base(typeof(EnvDTE.UndoContext), typeof(EnvDTE.UndoContext))
        {
            this.ide = ide;
        }

        public object DTE
        {
            get { return ide.Proxy; }
        }

        public bool IsOpen
        {
            get { return texts != null; }
        }

        public bool IsStrict { get; private set; }

        public bool IsAborted { get; private set; }

        /// <summary>The name of the last context opened.</summary>
        public string Name { get; private set; }

        public void Open(string name, bool strict)
        {
            if (IsOpen)
                throw new InvalidOperationException("An undo context is open already.");
            Name = name;
            texts = ide.Documents.List.ToDictionary(d => d, d => d.TextDocument.Buffer.Text);
            IsStrict = strict;
            IsAborted = false;
        }

        public void Close()
        {
            texts = null;
        }

        public void SetAborted()
        {
            foreach (var text in texts ?? new Dictionary<Document, string>())
                text.Key.TextDocument.Buffer.Replace(0, text.Key.TextDocument.Buffer.Text.Length, text.Value);
            IsAborted = true;
            texts = null;
        }
    }

    /// <summary>
    /// Stand-in for EnvDTE.SourceControl: the stand-in IDE has no source control provider, so no item is under it.
    /// </summary>
    public sealed class SourceControl : ComObject
    {
        private readonly StandInIde ide;

        internal SourceControl(StandInIde ide) : base(typeof(EnvDTE.SourceControl), typeof(EnvDTE.SourceControl))
        {
            this.ide = ide;
        }

        public object DTE
        {
            get { return ide.Proxy; }
        }

        public bool IsItemUnderSCC(string itemName)
        {
            return false;
        }
    }
}
