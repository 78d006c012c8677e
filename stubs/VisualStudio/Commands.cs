// Stand-in for Visual Studio's commands (EnvDTE.Commands, Command), its add-ins (EnvDTE.AddIn, AddIns) and its
// command bars (Microsoft.VisualStudio.CommandBars: CommandBars, CommandBar, CommandBarControls,
// CommandBarButton, CommandBarPopup). What an add-in makes is kept and can be listed; executing an add-in's command
// asks the add-in's IDTCommandTarget (QueryStatus, then Exec), as Visual Studio does. The IDE's own commands that
// the stand-in runs carry Visual Studio's Guid and ID (the SDK's VSConstants); others, a command set of the stand-in's.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using EnvDTE;
using Microsoft.VisualStudio;
using Microsoft.VisualStudio.CommandBars;

namespace VisualStudioStandIn
{
    public sealed class AddIn : ComObject
    {
        private readonly StandInIde ide;

        internal AddIn(StandInIde ide, string progId, object connect) : base(typeof(EnvDTE.AddIn), typeof(EnvDTE.AddIn))
        {
            this.ide = ide;
            ProgID = progId;
            Object = connect;
            Guid = System.Guid.NewGuid().ToString("B").ToUpperInvariant();
        }

        public object DTE
        {
            get { return ide.Proxy; }
        }

        public string ProgID { get; }

        public string Name
        {
            get { return ProgID; }
        }

        public string Description { get; set; } = "";

        /// <summary>The add-in's command set Guid, which its commands carry.</summary>
        public string Guid { get; }

        public object Object { get; set; }

        /// <summary>
        /// Setting Connected here only stores the flag, unlike Visual Studio, where setting it
        /// loads or unloads the add-in and calls its OnConnection or OnDisconnection.
        /// </summary>
        public bool Connected { get; set; } = true;

        public string SatelliteDllPath
        {
            get { return ""; }
        }

        public AddIns Collection
        {
            get { return ide.AddIns; }
        }
    }

    [System.Reflection.DefaultMember("Item")]
    public sealed class AddIns : ComObject
    {
        private readonly StandInIde ide;
        internal readonly List<AddIn> List = new List<AddIn>();

        internal AddIns(StandInIde ide) : base(typeof(EnvDTE.AddIns), typeof(EnvDTE.AddIns))
        {
            this.ide = ide;
        }

        public object DTE
        {
            get { return ide.Proxy; }
        }

        public int Count
        {
            get { return List.Count; }
        }

        public AddIn Item(object index)
        {
            if (index is string name)
                return List.FirstOrDefault(a => a.ProgID == name) ?? throw new ArgumentException(name);
            return List[Convert.ToInt32(index) - 1];
        }

        public IEnumerator GetEnumerator()
        {
            return List.Select(a => a.Proxy).ToList().GetEnumerator();
        }
    }

    public sealed class Command : ComObject
    {
        private readonly StandInIde ide;

        internal Command(StandInIde ide, AddIn addIn, string name, string buttonText, string tooltip, object bitmap, int id, string guid = null)
            : base(typeof(EnvDTE.Command), typeof(EnvDTE.Command))
        {
            this.ide = ide;
            AddIn = addIn;
            Name = addIn == null ? name : addIn.ProgID + "." + name;
            ButtonText = buttonText;
            Tooltip = tooltip;
            Bitmap = bitmap;
            Guid = addIn?.Guid ?? guid;
            ID = id;
        }

        internal AddIn AddIn { get; }

        public string ButtonText { get; }

        public string Tooltip { get; }

        /// <summary>The image it was made with (an image or an icon number).</summary>
        public object Bitmap { get; }

        public object DTE
        {
            get { return ide.Proxy; }
        }

        public string Name { get; }

        public string LocalizedName
        {
            get { return Name; }
        }

        public string Guid { get; }

        public int ID { get; }

        private object bindings = new object[0];

        /// <summary>The shortcuts ("Scope::Keys"); one given as a string reads back as an array, as in Visual Studio.</summary>
        public object Bindings
        {
            get { return bindings; }
            set { bindings = value is string binding ? new object[] { binding } : value; }
        }

        public bool IsAvailable
        {
            get { return (ide.QueryStatus(this) & vsCommandStatus.vsCommandStatusEnabled) != 0; }
        }

        public Commands Collection
        {
            get { return ide.Commands; }
        }

        /// <summary>Adds a button for this command to the bar at the 1-based position.</summary>
        public CommandBarControl AddControl(object owner, int position)
        {
            CommandBarControl button = ((CommandBar)Of(owner)).Controls.Add(MsoControlType.msoControlButton, position);
            button.Command = this;
            button.Face = Bitmap;
            button.Caption = ButtonText;
            button.TooltipText = Tooltip;
            return button;
        }

        public void Delete()
        {
            ide.Commands.List.Remove(this);
            foreach (CommandBarControl control in ide.CommandBars.AllControls.Where(c => c.Command == this).ToList())
                control.Delete(false);
        }
    }

    [System.Reflection.DefaultMember("Item")]
    public sealed class Commands : ComObject
    {
        private readonly StandInIde ide;
        internal readonly List<Command> List = new List<Command>();

        internal Commands(StandInIde ide) : base(typeof(EnvDTE80.Commands2), typeof(EnvDTE.Commands), typeof(EnvDTE80.Commands2))
        {
            this.ide = ide;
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
            get { return List.Count; }
        }

        /// <summary>The IDE's own commands that add-ins look up by name (to read IsAvailable); they aren't listed with those made.</summary>
        private static readonly string[] IdeCommands = { "File.CloseSolution", "Build.RebuildSolution" };
        private readonly Dictionary<string, Command> ideCommands = new Dictionary<string, Command>();

        /// <summary>By full name, by Guid and ID, or by 1-based position; one that doesn't exist throws.</summary>
        public Command Item(object index, int id)
        {
            Command command = index is string name
                ? List.Concat(ideCommands.Values).FirstOrDefault(c => string.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase) || (c.Guid == name && c.ID == id))
                : List.ElementAtOrDefault(Convert.ToInt32(index) - 1);
            if (command == null && index is string ideName && IdeCommands.Contains(ideName))
                command = IdeCommand(ideName);
            return command ?? throw new ArgumentException("The command is not found: " + index);
        }

        /// <summary>The IDE's own commands by name, with their command set and ID in Visual Studio.</summary>
        private static readonly Dictionary<string, Tuple<System.Guid, int>> IdeCommandIds = new Dictionary<string, Tuple<System.Guid, int>>(StringComparer.OrdinalIgnoreCase)
        {
            { "File.CloseSolution", Std97(VSConstants.VSStd97CmdID.CloseSolution) },
            { "Edit.SelectAll", Std97(VSConstants.VSStd97CmdID.SelectAll) },
            { "Edit.Delete", Std97(VSConstants.VSStd97CmdID.Delete) },
            { "View.PropertiesWindow", Std97(VSConstants.VSStd97CmdID.PropertiesWindow) },
            { "Tools.Options", Std97(VSConstants.VSStd97CmdID.ToolsOptions) },
            { "Debug.Start", Std97(VSConstants.VSStd97CmdID.Start) },
            { "Build.BuildSolution", Std97(VSConstants.VSStd97CmdID.BuildSln) },
            { "Build.RebuildSolution", Std97(VSConstants.VSStd97CmdID.RebuildSln) },
            { "ClassViewContextMenus.ClassViewProject.Build", Std97(VSConstants.VSStd97CmdID.BuildCtx) },
            { "Project.ReloadProject", Std97(VSConstants.VSStd97CmdID.ReloadProject) },
            { "Project.UnloadProject", Std97(VSConstants.VSStd97CmdID.UnloadProject) },
            { "Edit.CommentSelection", Std2K(VSConstants.VSStd2KCmdID.COMMENT_BLOCK) },
            { "Edit.UncommentSelection", Std2K(VSConstants.VSStd2KCmdID.UNCOMMENT_BLOCK) },
            { "Edit.FormatDocument", Std2K(VSConstants.VSStd2KCmdID.FORMATDOCUMENT) },
            { "Edit.ToggleAllOutlining", Std2K(VSConstants.VSStd2KCmdID.OUTLN_TOGGLE_ALL) },
            { "Edit.StopOutlining", Std2K(VSConstants.VSStd2KCmdID.OUTLN_STOP_HIDING_ALL) },
            { "Edit.CollapseToDefinitions", Std2K(VSConstants.VSStd2KCmdID.OUTLN_COLLAPSE_TO_DEF) },
        };

        /// <summary>The command set of the IDE's commands that the stand-in doesn't know by their Visual Studio ID.</summary>
        private const string StandInCommandSet = "{7D0F3B52-9C1A-4E6B-8A27-5F4C2D81E930}";

        private static Tuple<System.Guid, int> Std97(VSConstants.VSStd97CmdID id)
        {
            return Tuple.Create(VSConstants.GUID_VSStandardCommandSet97, (int)id);
        }

        private static Tuple<System.Guid, int> Std2K(VSConstants.VSStd2KCmdID id)
        {
            return Tuple.Create(VSConstants.VSStd2K, (int)id);
        }

        /// <summary>The IDE's own command of that name: with its Guid and ID in Visual Studio where the stand-in knows
        /// them, else with an ID of its own in the stand-in's command set.</summary>
        internal Command IdeCommand(string name)
        {
            if (!ideCommands.TryGetValue(name, out Command command))
                ideCommands[name] = command = IdeCommandIds.TryGetValue(name, out Tuple<System.Guid, int> id)
                    ? new Command(ide, null, name, name, "", null, id.Item2, id.Item1.ToString("B").ToUpperInvariant())
                    : new Command(ide, null, name, name, "", null, ideCommands.Count + 1, StandInCommandSet);
            return command;
        }

        public IEnumerator GetEnumerator()
        {
            return List.Select(c => c.Proxy).ToList().GetEnumerator();
        }

        private Command Add(object addInInstance, string name, string buttonText, string tooltip, object bitmap)
        {
            var addIn = (AddIn)Of(addInInstance);
            if (List.Any(c => c.Name == addIn.ProgID + "." + name))
                throw new ArgumentException("The command exists already: " + name);
            var command = new Command(ide, addIn, name, buttonText, tooltip, bitmap, List.Count + 1);
            List.Add(command);
            return command;
        }

        /// <summary>
        /// The msoButton flag, the context Guids and the disabled flags are ignored here, unlike
        /// Visual Studio, where they set where the bitmap comes from and the command's default
        /// availability and status.
        /// </summary>
        public Command AddNamedCommand(object addInInstance, string name, string buttonText, string tooltip, bool msoButton, int bitmap, ref object[] contextUIGUIDs, int vsCommandDisabledFlagsValue)
        {
            return Add(addInInstance, name, buttonText, tooltip, bitmap);
        }

        /// <summary>
        /// As with AddNamedCommand, msoButton, the context Guids, the status value, the style flags
        /// and the control type are ignored here; Visual Studio uses them for the command's bitmap
        /// source, default status and how its controls look.
        /// </summary>
        public Command AddNamedCommand2(object addInInstance, string name, string buttonText, string tooltip, bool msoButton, object bitmap, ref object[] contextUIGUIDs, int vsCommandStatusValue, int commandStyleFlags, EnvDTE80.vsCommandControlType controlType)
        {
            return Add(addInInstance, name, buttonText, tooltip, bitmap);
        }

        /// <summary>The Guid and ID of a control's command; empty and 0 for a control without one.</summary>
        public void CommandInfo(object commandBarControl, ref string guid, ref int id)
        {
            Command command = ((CommandBarControl)Of(commandBarControl)).Command;
            guid = command?.Guid ?? "";
            id = command?.ID ?? 0;
        }

        /// <summary>An add-in's command by its Guid and ID; the IDE's own command of that Guid and ID runs as ExecuteCommand runs it.</summary>
        public void Raise(string guid, int id, ref object customIn, ref object customOut)
        {
            string ideName = System.Guid.TryParse(guid, out System.Guid set) ? IdeCommandIds.FirstOrDefault(c => c.Value.Item1 == set && c.Value.Item2 == id).Key : null;
            if (ideName != null)
                ide.ExecuteCommand(ideName, customIn as string);
            else if (List.Any(c => c.Guid == guid && c.ID == id))
                ide.Execute(Item(guid, id), customIn);
            else if (!ide.Events.CommandEvents.RaiseBeforeExecute(guid, id, customIn))
                // Another command of the IDE's (a language service's, say), which the stand-in doesn't do: only its events.
                ide.Events.CommandEvents.RaiseAfterExecute(guid, id, customIn);
        }

        /// <summary>A popup or menu bar in the parent bar (a popup control there), else a new toolbar or menu.</summary>
        public object AddCommandBar(string name, vsCommandBarType type, object commandBarParent, int position)
        {
            var parent = (CommandBar)Of(commandBarParent);
            if (type != vsCommandBarType.vsCommandBarTypeToolbar && parent != null)
            {
                CommandBarControl popup = parent.Controls.Add(MsoControlType.msoControlPopup, position);
                popup.Caption = name;
                popup.CommandBar.Name = name;
                return popup.CommandBar;
            }
            return ide.CommandBars.Add(name);
        }

        public void RemoveCommandBar(object commandBar)
        {
            ((CommandBar)Of(commandBar)).Delete();
        }

        public void UpdateCommandUI(bool performImmediately)
        {
        }
    }

    [System.Reflection.DefaultMember("Item")]
    public sealed class CommandBars : ComObject
    {
        private readonly StandInIde ide;
        internal readonly List<CommandBar> List = new List<CommandBar>();

        internal CommandBars(StandInIde ide, IEnumerable<string> builtIn)
            : base(typeof(Microsoft.VisualStudio.CommandBars.CommandBars), typeof(Microsoft.VisualStudio.CommandBars.CommandBars))
        {
            this.ide = ide;
            foreach (string name in builtIn)
                Add(name);
        }

        internal StandInIde Ide
        {
            get { return ide; }
        }

        public object Application
        {
            get { return ide.Proxy; }
        }

        public object Parent
        {
            get { return ide.Proxy; }
        }

        public int Count
        {
            get { return List.Count; }
        }

        public CommandBar ActiveMenuBar
        {
            get { return List[0]; }
        }

        /// <summary>Every control of every bar, those of popups included.</summary>
        internal IEnumerable<CommandBarControl> AllControls
        {
            get { return List.SelectMany(b => b.Controls.All); }
        }

        public CommandBar Item(object index)
        {
            if (index is string name)
                return List.FirstOrDefault(b => b.Name == name) ?? AllControls.Select(c => c.CommandBar).FirstOrDefault(b => b?.Name == name)
                    ?? throw new ArgumentException("The command bar is not found: " + name);
            return List[Convert.ToInt32(index) - 1];
        }

        /// <summary>
        /// Position, menuBar and temporary are ignored, so the bar is always a lasting toolbar at
        /// the end of the list; in Office and Visual Studio they set where the bar docks, whether
        /// it becomes the menu bar and whether it outlives the session.
        /// </summary>
        public CommandBar Add(object name, object position, object menuBar, object temporary)
        {
            return Add(name as string ?? "");
        }

        internal CommandBar Add(string name)
        {
            var bar = new CommandBar(this, null, name);
            List.Add(bar);
            return bar;
        }

        public IEnumerator GetEnumerator()
        {
            return List.Select(b => b.Proxy).ToList().GetEnumerator();
        }
    }

    public sealed class CommandBar : ComObject
    {
        private readonly CommandBars bars;

        internal CommandBar(CommandBars bars, CommandBarControl popup, string name)
            : base(typeof(Microsoft.VisualStudio.CommandBars.CommandBar), typeof(Microsoft.VisualStudio.CommandBars.CommandBar))
        {
            this.bars = bars;
            Popup = popup;
            Name = name;
            Controls = new CommandBarControls(bars, this);
        }

        /// <summary>The popup control that opens this bar; null for a toolbar or menu.</summary>
        internal CommandBarControl Popup { get; }

        public string Name { get; set; }

        public string NameLocal
        {
            get { return Name; }
        }

        public CommandBarControls Controls { get; }

        public bool Visible { get; set; } = true;

        public bool Enabled { get; set; } = true;

        public MsoBarPosition Position { get; set; } = MsoBarPosition.msoBarTop;

        public int RowIndex { get; set; }

        public int Left { get; set; }

        public int Top { get; set; }

        public int Width { get; set; }

        public int Height { get; set; }

        public MsoBarProtection Protection { get; set; }

        public MsoBarType Type
        {
            get { return Popup != null ? MsoBarType.msoBarTypePopup : MsoBarType.msoBarTypeNormal; }
        }

        public object Parent
        {
            get { return Popup != null ? Popup.Parent : bars.Ide.Proxy; }
        }

        public object Application
        {
            get { return bars.Ide.Proxy; }
        }

        /// <summary>How often the bar was shown as a context menu.</summary>
        public int PopupsShown { get; private set; }

        public void ShowPopup(object x, object y)
        {
            // Only counts the call; the coordinates are ignored and no menu is shown, whereas
            // Visual Studio displays the bar as a context menu at that point.
            PopupsShown++;
        }

        public CommandBarControl FindControl(object type, object id, object tag, object visible, object recursive)
        {
            // Type, visible and recursive are ignored and the search always goes through nested
            // popups, unlike Office's FindControl, which also matches the type and searches nested
            // bars only when recursive is true.
            return Controls.All.FirstOrDefault(c => (tag is string t ? c.Tag == t : true) && (id is int i ? c.Id == i : true));
        }

        public void Delete()
        {
            if (Popup != null)
                Popup.Delete(false);
            else
                bars.List.Remove(this);
        }
    }

    [System.Reflection.DefaultMember("Item")]
    public sealed class CommandBarControls : ComObject
    {
        private readonly CommandBars bars;
        private readonly CommandBar bar;
        internal readonly List<CommandBarControl> List = new List<CommandBarControl>();

        internal CommandBarControls(CommandBars bars, CommandBar bar)
            : base(typeof(Microsoft.VisualStudio.CommandBars.CommandBarControls), typeof(Microsoft.VisualStudio.CommandBars.CommandBarControls))
        {
            this.bars = bars;
            this.bar = bar;
        }

        public CommandBar Parent
        {
            get { return bar; }
        }

        public int Count
        {
            get { return List.Count; }
        }

        internal IEnumerable<CommandBarControl> All
        {
            get { return List.SelectMany(c => new[] { c }.Concat(c.CommandBar?.Controls.All ?? Enumerable.Empty<CommandBarControl>())); }
        }

        /// <summary>By 1-based position or by caption; one that doesn't exist throws.</summary>
        public CommandBarControl Item(object index)
        {
            if (index is string caption)
                return List.FirstOrDefault(c => c.Caption == caption || c.Caption.Replace("&", "") == caption.Replace("&", ""))
                    ?? throw new ArgumentException("The control is not found: " + caption);
            return List[Convert.ToInt32(index) - 1];
        }

        /// <summary>Adds a button or a popup before the 1-based position (at the end when it is missing).</summary>
        public CommandBarControl Add(object type, object id, object parameter, object before, object temporary)
        {
            // Id, parameter and temporary are ignored, so no built-in control is copied and every
            // control is lasting; a type other than a popup yields a button, where Office makes a
            // control of that type.
            return Add(type is MsoControlType t ? t : type is int i ? (MsoControlType)i : MsoControlType.msoControlButton, before is int b ? b : 0);
        }

        internal CommandBarControl Add(MsoControlType type, int before)
        {
            var control = new CommandBarControl(bars, bar, type);
            List.Insert(before >= 1 && before <= List.Count ? before - 1 : List.Count, control);
            return control;
        }

        public IEnumerator GetEnumerator()
        {
            return List.Select(c => c.Proxy).ToList().GetEnumerator();
        }
    }

    public sealed class CommandBarControl : ComObject
    {
        private readonly CommandBars bars;

        internal CommandBarControl(CommandBars bars, CommandBar parent, MsoControlType type)
            : base(type == MsoControlType.msoControlPopup ? typeof(CommandBarPopup) : typeof(CommandBarButton),
                   type == MsoControlType.msoControlPopup ? typeof(CommandBarPopup) : typeof(CommandBarButton))
        {
            this.bars = bars;
            Parent = parent;
            Type = type;
            if (type == MsoControlType.msoControlPopup)
                CommandBar = new CommandBar(bars, this, "");
        }

        /// <summary>The command that the control runs, if any.</summary>
        internal Command Command { get; set; }

        public CommandBar Parent { get; }

        public MsoControlType Type { get; }

        /// <summary>A popup's own bar.</summary>
        public CommandBar CommandBar { get; }

        public CommandBarControls Controls
        {
            get { return CommandBar?.Controls; }
        }

        public string Caption { get; set; } = "";

        public string TooltipText { get; set; } = "";

        public string DescriptionText { get; set; } = "";

        public string Tag { get; set; } = "";

        public string OnAction { get; set; } = "";

        public string ShortcutText { get; set; } = "";

        public bool Visible { get; set; } = true;

        public bool Enabled { get; set; } = true;

        public bool BeginGroup { get; set; }

        public MsoButtonStyle Style { get; set; } = MsoButtonStyle.msoButtonAutomatic;

        public MsoButtonState State { get; set; } = MsoButtonState.msoButtonUp;

        public int FaceId { get; set; }

        /// <summary>The button's image: its command's bitmap, or the face that PasteFace put on it.</summary>
        public object Face { get; internal set; }

        /// <summary>The events object that get_CommandBarEvents hands out for this control.</summary>
        internal CommandBarEvents Events { get; } = new CommandBarEvents();

        /// <summary>The accessible name: the caption without its accelerator marks.</summary>
        public string accName(object varChild)
        {
            return Caption.Replace("&", "");
        }

        /// <summary>Copies the button's image to the IDE's clipboard; a control without one throws.</summary>
        public void CopyFace()
        {
            bars.Ide.CopiedFace = Face ?? throw new InvalidOperationException("The control has no face to copy.");
        }

        public void PasteFace()
        {
            Face = bars.Ide.CopiedFace ?? throw new InvalidOperationException("No face was copied.");
        }

        public object Picture { get; set; }

        public object Mask { get; set; }

        public int Priority { get; set; }

        public int Width { get; set; }

        public int Id
        {
            get { return Command?.ID ?? 1; }
        }

        public int Index
        {
            get { return Parent.Controls.List.IndexOf(this) + 1; }
        }

        public event _CommandBarButtonEvents_ClickEventHandler Click;

        /// <summary>As a click: the Click handlers, then the control's command.</summary>
        public void Execute()
        {
            bool cancel = false;
            Click?.Invoke((CommandBarButton)Proxy, ref cancel);
            Events.RaiseClick(Proxy, ref cancel);
            if (!cancel && Command != null)
                bars.Ide.Execute(Command, null);
        }

        public void Delete(object temporary)
        {
            // The temporary argument is ignored and the control is removed outright.
            Parent.Controls.List.Remove(this);
        }

        /// <summary>
        /// Does nothing here, whereas Office moves the keyboard focus to the control.
        /// </summary>
        public void SetFocus()
        {
        }
    }
}
