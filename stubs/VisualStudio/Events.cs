// Stand-in for Visual Studio's automation events (EnvDTE.Events and its DocumentEvents, WindowEvents,
// SolutionEvents, BuildEvents, CommandEvents, DebuggerEvents, TextEditorEvents, SelectionEvents, DTEEvents). Under
// Mono there are no COM connection points: an add-in's `+=`, AddHandler or WithEvents reaches these objects'
// add_X members through the interop's _disp..._Event interfaces, and the IDE raises them when it opens, activates,
// changes, saves or closes a document or the solution; a build or a debugger run is raised by its Raise method.
using EnvDTE;

namespace VisualStudioStandIn
{
    /// <summary>
    /// Hands out one shared object for each group of events, and raises the add-in's handlers when
    /// the IDE calls their Raise methods.
    /// </summary>
    public sealed class Events : ComObject
    {
        internal Events(StandInIde ide) : base(typeof(EnvDTE80.Events2), typeof(EnvDTE.Events), typeof(EnvDTE80.Events2))
        {
        }

        public DocumentEvents DocumentEvents { get; } = new DocumentEvents();

        public WindowEvents WindowEvents { get; } = new WindowEvents();

        public SolutionEvents SolutionEvents { get; } = new SolutionEvents();

        public BuildEvents BuildEvents { get; } = new BuildEvents();

        public DebuggerEvents DebuggerEvents { get; } = new DebuggerEvents();

        public SelectionEvents SelectionEvents { get; } = new SelectionEvents();

        public DTEEvents DTEEvents { get; } = new DTEEvents();

        public TextEditorEvents TextEditorEvents { get; } = new TextEditorEvents();

        /// <summary>One object for all commands: the handlers get the Guid and ID of each.</summary>
        public CommandEvents CommandEvents { get; } = new CommandEvents();

        // The filtered forms (a document's, a window's, a command's events) answer the events of all.
        public DocumentEvents get_DocumentEvents(object document)
        {
            return DocumentEvents;
        }

        public WindowEvents get_WindowEvents(object window)
        {
            return WindowEvents;
        }

        public TextEditorEvents get_TextEditorEvents(object textDocumentFilter)
        {
            return TextEditorEvents;
        }

        public CommandEvents get_CommandEvents(string guid, int id)
        {
            return CommandEvents;
        }

        /// <summary>The events of one command bar control: Click, raised when the control is executed.</summary>
        public CommandBarEvents get_CommandBarEvents(object commandBarControl)
        {
            return ((CommandBarControl)Of(commandBarControl)).Events;
        }
    }

    public sealed class CommandBarEvents : ComObject
    {
        internal CommandBarEvents() : base(typeof(EnvDTE.CommandBarEvents), typeof(EnvDTE.CommandBarEvents))
        {
        }

        public event _dispCommandBarControlEvents_ClickEventHandler Click;

        internal void RaiseClick(object control, ref bool cancel)
        {
            bool handled = false;
            Click?.Invoke(control, ref handled, ref cancel);
        }
    }

    public sealed class DocumentEvents : ComObject
    {
        internal DocumentEvents() : base(typeof(EnvDTE.DocumentEvents), typeof(EnvDTE.DocumentEvents))
        {
        }

        public event _dispDocumentEvents_DocumentSavedEventHandler DocumentSaved;
        public event _dispDocumentEvents_DocumentClosingEventHandler DocumentClosing;
        public event _dispDocumentEvents_DocumentOpeningEventHandler DocumentOpening;
        public event _dispDocumentEvents_DocumentOpenedEventHandler DocumentOpened;

        internal void RaiseDocumentSaved(Document document) => DocumentSaved?.Invoke((EnvDTE.Document)document.Proxy);
        internal void RaiseDocumentClosing(Document document) => DocumentClosing?.Invoke((EnvDTE.Document)document.Proxy);
        /// <summary>
        /// Always passes false for ReadOnly in this stub, where Visual Studio reports whether the
        /// document opens read-only.
        /// </summary>
        internal void RaiseDocumentOpening(string file) => DocumentOpening?.Invoke(file, false);
        internal void RaiseDocumentOpened(Document document) => DocumentOpened?.Invoke((EnvDTE.Document)document.Proxy);
    }

    public sealed class WindowEvents : ComObject
    {
        internal WindowEvents() : base(typeof(EnvDTE.WindowEvents), typeof(EnvDTE.WindowEvents))
        {
        }

        public event _dispWindowEvents_WindowActivatedEventHandler WindowActivated;
        public event _dispWindowEvents_WindowClosingEventHandler WindowClosing;
        public event _dispWindowEvents_WindowCreatedEventHandler WindowCreated;
        /// <summary>
        /// Never raised in this stub, since no member here invokes it, where Visual Studio raises
        /// it when a window is moved or resized.
        /// </summary>
        public event _dispWindowEvents_WindowMovedEventHandler WindowMoved;

        internal void RaiseWindowActivated(Window gotFocus, Window lostFocus) => WindowActivated?.Invoke((EnvDTE.Window)gotFocus?.Proxy, (EnvDTE.Window)lostFocus?.Proxy);
        internal void RaiseWindowClosing(Window window) => WindowClosing?.Invoke((EnvDTE.Window)window.Proxy);
        internal void RaiseWindowCreated(Window window) => WindowCreated?.Invoke((EnvDTE.Window)window.Proxy);
    }

    public sealed class SolutionEvents : ComObject
    {
        internal SolutionEvents() : base(typeof(EnvDTE.SolutionEvents), typeof(EnvDTE.SolutionEvents))
        {
        }

        public event _dispSolutionEvents_OpenedEventHandler Opened;
        public event _dispSolutionEvents_BeforeClosingEventHandler BeforeClosing;
        public event _dispSolutionEvents_AfterClosingEventHandler AfterClosing;
        /// <summary>
        /// QueryCloseSolution, the Project events and Renamed are never raised in this stub, unlike
        /// Visual Studio.
        /// </summary>
        public event _dispSolutionEvents_QueryCloseSolutionEventHandler QueryCloseSolution;
        public event _dispSolutionEvents_ProjectAddedEventHandler ProjectAdded;
        public event _dispSolutionEvents_ProjectRemovedEventHandler ProjectRemoved;
        public event _dispSolutionEvents_ProjectRenamedEventHandler ProjectRenamed;
        public event _dispSolutionEvents_RenamedEventHandler Renamed;

        internal void RaiseOpened() => Opened?.Invoke();
        internal void RaiseBeforeClosing() => BeforeClosing?.Invoke();
        internal void RaiseAfterClosing() => AfterClosing?.Invoke();
    }

    public sealed class BuildEvents : ComObject
    {
        internal BuildEvents() : base(typeof(EnvDTE.BuildEvents), typeof(EnvDTE.BuildEvents))
        {
        }

        public event _dispBuildEvents_OnBuildBeginEventHandler OnBuildBegin;
        public event _dispBuildEvents_OnBuildDoneEventHandler OnBuildDone;
        public event _dispBuildEvents_OnBuildProjConfigBeginEventHandler OnBuildProjConfigBegin;
        public event _dispBuildEvents_OnBuildProjConfigDoneEventHandler OnBuildProjConfigDone;

        /// <summary>Raises a build as Visual Studio reports it: its begin, each project's result, its end.</summary>
        public void Raise(vsBuildScope scope, vsBuildAction action, params (string Project, bool Success)[] projects)
        {
            OnBuildBegin?.Invoke(scope, action);
            foreach (var project in projects)
            {
                // Every project reports the fixed Debug configuration on Any CPU in this stub,
                // where Visual Studio gives each project's own configuration and platform.
                OnBuildProjConfigBegin?.Invoke(project.Project, "Debug", "Any CPU", "Debug");
                OnBuildProjConfigDone?.Invoke(project.Project, "Debug", "Any CPU", "Debug", project.Success);
            }
            OnBuildDone?.Invoke(scope, action);
        }
    }

    public sealed class CommandEvents : ComObject
    {
        internal CommandEvents() : base(typeof(EnvDTE.CommandEvents), typeof(EnvDTE.CommandEvents))
        {
        }

        public event _dispCommandEvents_BeforeExecuteEventHandler BeforeExecute;
        public event _dispCommandEvents_AfterExecuteEventHandler AfterExecute;

        /// <summary>Raises BeforeExecute; true where a handler cancels the command.</summary>
        internal bool RaiseBeforeExecute(string guid, int id, object customIn)
        {
            bool cancel = false;
            BeforeExecute?.Invoke(guid, id, customIn, null, ref cancel);
            return cancel;
        }

        internal void RaiseAfterExecute(string guid, int id, object customIn) => AfterExecute?.Invoke(guid, id, customIn, null);
    }

    public sealed class DebuggerEvents : ComObject
    {
        internal DebuggerEvents() : base(typeof(EnvDTE.DebuggerEvents), typeof(EnvDTE.DebuggerEvents))
        {
        }

        public event _dispDebuggerEvents_OnEnterRunModeEventHandler OnEnterRunMode;
        public event _dispDebuggerEvents_OnEnterDesignModeEventHandler OnEnterDesignMode;
        /// <summary>
        /// Break mode, context changes and the exception events are never raised in this stub,
        /// whose Raise goes straight from run mode to design mode.
        /// </summary>
        public event _dispDebuggerEvents_OnEnterBreakModeEventHandler OnEnterBreakMode;
        public event _dispDebuggerEvents_OnContextChangedEventHandler OnContextChanged;
        public event _dispDebuggerEvents_OnExceptionThrownEventHandler OnExceptionThrown;
        public event _dispDebuggerEvents_OnExceptionNotHandledEventHandler OnExceptionNotHandled;

        /// <summary>Raises a debugger run: run mode, then design mode when it ends.</summary>
        public void Raise()
        {
            OnEnterRunMode?.Invoke(dbgEventReason.dbgEventReasonLaunchProgram);
            OnEnterDesignMode?.Invoke(dbgEventReason.dbgEventReasonEndProgram);
        }
    }

    public sealed class SelectionEvents : ComObject
    {
        internal SelectionEvents() : base(typeof(EnvDTE.SelectionEvents), typeof(EnvDTE.SelectionEvents))
        {
        }

        public event _dispSelectionEvents_OnChangeEventHandler OnChange;

        internal void RaiseOnChange() => OnChange?.Invoke();
    }

    public sealed class DTEEvents : ComObject
    {
        internal DTEEvents() : base(typeof(EnvDTE.DTEEvents), typeof(EnvDTE.DTEEvents))
        {
        }

        public event _dispDTEEvents_OnStartupCompleteEventHandler OnStartupComplete;
        public event _dispDTEEvents_OnBeginShutdownEventHandler OnBeginShutdown;
        /// <summary>
        /// ModeChanged and OnMacrosRuntimeReset are never raised in this stub.
        /// </summary>
        public event _dispDTEEvents_ModeChangedEventHandler ModeChanged;
        public event _dispDTEEvents_OnMacrosRuntimeResetEventHandler OnMacrosRuntimeReset;

        public void RaiseOnStartupComplete() => OnStartupComplete?.Invoke();
        public void RaiseOnBeginShutdown() => OnBeginShutdown?.Invoke();
    }

    public sealed class TextEditorEvents : ComObject
    {
        internal TextEditorEvents() : base(typeof(EnvDTE.TextEditorEvents), typeof(EnvDTE.TextEditorEvents))
        {
        }

        public event _dispTextEditorEvents_LineChangedEventHandler LineChanged;

        internal void RaiseLineChanged(Document document, int first, int last)
        {
            if (LineChanged == null)
                return;
            var start = new EditPoint(document.TextDocument, document.TextDocument.Buffer.LineStart(first), typeof(TextPoint));
            var end = new EditPoint(document.TextDocument, document.TextDocument.Buffer.LineEnd(last), typeof(TextPoint));
            // Always hints vsTextChangedMultiLine in this stub, where Visual Studio passes flags
            // that describe the change.
            LineChanged((TextPoint)start.Proxy, (TextPoint)end.Proxy, (int)vsTextChanged.vsTextChangedMultiLine);
        }
    }
}
