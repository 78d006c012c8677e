// Stand-in for the VS 2003 edition's command spy COM component (CyreDex.CCommandsSpyClass, declared in 065), which
// can't be had; ComStandIns (stubs/ole32) creates it for `New CCommandsSpy` in 016's StartEngine. Init subscribes to
// the IDE's command events (DTE.Events.CommandEvents) and watches every command, as SpyCommand's default (the all-zero
// GUID) does; SpyCommand names a command (its GUID and ID) to watch; BeforeExecute and AfterExecute are raised for the
// watched commands, and the users filter them; Shutdown unsubscribes.
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using CyreDex;
using EnvDTE;

namespace CmdSpyStandIn
{
    [Guid("626390AD-8E1B-4E55-BEF0-D18B579F6317"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CCommandsSpy2K3 : _CCommandsSpy, __CCommandsSpy_Event
    {
        private const string AllCommands = "{00000000-0000-0000-0000-000000000000}";

        private readonly HashSet<string> watched = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
        private CommandEvents commandEvents;

        public event __CCommandsSpy_BeforeExecuteEventHandler BeforeExecute;
        public event __CCommandsSpy_AfterExecuteEventHandler AfterExecute;

        public void Init(ref DTE DTEObject, ref AddIn AddInObject, ref SolvaRen.CAppSettings AppSettingsObject_HKCU, ref SolvaRen.CAppSettings AppSettingsObject_HKLM)
        {
            Shutdown();
            // The IDE raises its events only while the events object is held.
            commandEvents = DTEObject.Events.get_CommandEvents(AllCommands, 0);
            commandEvents.BeforeExecute += OnBeforeExecute;
            commandEvents.AfterExecute += OnAfterExecute;
            watched.Add(Key(AllCommands, 0));
        }

        public void SpyCommand(ref string Guid, ref int ID)
        {
            watched.Add(Key(Guid, ID));
        }

        public void Shutdown()
        {
            if (commandEvents == null)
                return;
            commandEvents.BeforeExecute -= OnBeforeExecute;
            commandEvents.AfterExecute -= OnAfterExecute;
            commandEvents = null;
            watched.Clear();
        }

        private bool Watched(string guid, int id)
        {
            return watched.Contains(Key(AllCommands, 0)) || watched.Contains(Key(guid, id));
        }

        private static string Key(string guid, int id)
        {
            return guid + ":" + (guid == AllCommands ? 0 : id);
        }

        private void OnBeforeExecute(string Guid, int ID, object CustomIn, object CustomOut, ref bool CancelDefault)
        {
            if (Watched(Guid, ID))
                BeforeExecute?.Invoke(Guid, ID, CustomIn, CustomOut, ref CancelDefault);
        }

        private void OnAfterExecute(string Guid, int ID, object CustomIn, object CustomOut)
        {
            if (Watched(Guid, ID))
                AfterExecute?.Invoke(Guid, ID, CustomIn, CustomOut);
        }
    }
}
