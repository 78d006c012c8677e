// Stand-in for Visual Studio's undo context (EnvDTE.UndoContext): an add-in opens it around the edits that one
// Undo should take back, and closes it. The stand-in keeps whether one is open and its name; it has no undo.
using System;

namespace VisualStudioStandIn
{
    public sealed class UndoContext : ComObject
    {
        private readonly StandInIde ide;

        internal UndoContext(StandInIde ide) : base(typeof(EnvDTE.UndoContext), typeof(EnvDTE.UndoContext))
        {
            this.ide = ide;
        }

        public object DTE
        {
            get { return ide.Proxy; }
        }

        public bool IsOpen { get; private set; }

        /// <summary>The name of the last context opened.</summary>
        public string Name { get; private set; }

        public void Open(string name, bool strict)
        {
            if (IsOpen)
                throw new InvalidOperationException("An undo context is already open.");
            Name = name;
            IsOpen = true;
        }

        public void Close()
        {
            if (!IsOpen)
                throw new InvalidOperationException("No undo context is open.");
            IsOpen = false;
        }
    }
}
