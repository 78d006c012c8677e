/*
 * Listens to the IDE's running document table, the service that tracks open documents, and
 * declares BeforeShow and AfterHide events for callers and subclasses. The constructor fetches the
 * table from the given service provider. StartEngine registers this object for the table's events
 * and keeps the cookie, and disposing unregisters it. Each table callback returns S_OK; the one
 * run before a document window is shown also looks up the document's data and asks its hierarchy
 * for the item's canonical name.
 */
namespace SyvoRix.CodeSMART2008_2K5.CvaServer
{
    using System;
    using System.Runtime.InteropServices;
    using Microsoft.VisualStudio;
    using Microsoft.VisualStudio.Shell.Interop;
    using Microsoft.VisualStudio.Shell;
    using Microsoft.VisualStudio.TextManager.Interop;

    internal class RunningDocTableListener :
        IVsRunningDocTableEvents, IDisposable
    {
        public event EventHandler<EventArgs> BeforeShow;
        public event EventHandler<EventArgs> AfterHide;

        private static volatile object Mutex = new object();
        private uint eventsCookie = 0;
        private IVsRunningDocumentTable vsRDT;
        private IServiceProvider serviceProvider;
        private bool isDisposed = false;

        /// <summary>
        /// Throws InvalidOperationException when the provider has no running document table, so a
        /// built instance always holds a non-null table.
        /// </summary>
        public RunningDocTableListener(IServiceProvider serviceProvider)
        {
            this.serviceProvider = serviceProvider;
            this.vsRDT = serviceProvider.GetService(typeof(SVsRunningDocumentTable)) as IVsRunningDocumentTable;
            if (vsRDT == null)
                throw new System.InvalidOperationException();
        }

        /// <summary>
        /// 0 before StartEngine, and again after disposal has unregistered.
        /// </summary>
        protected uint EventsCookie
        {
            get { return eventsCookie; }
        }

        protected IServiceProvider ServiceProvider
        {
            get { return serviceProvider; }
        }

        public IVsRunningDocumentTable RunningDocumentTable
        {
            get { return vsRDT; }
        }

        /// <summary>
        /// Registers for all table events; unregistering happens only through IDisposable.Dispose.
        /// </summary>
        public void StartEngine()
        {
            if (vsRDT != null)
            {
                vsRDT.AdviseRunningDocTableEvents(this, out this.eventsCookie);
            }
        }

        /// <summary>
        /// Explicit implementation, so callers must go through an IDisposable reference or a using
        /// block.
        /// </summary>
        void IDisposable.Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
            if (!isDisposed)
            {
                lock (Mutex)
                {
                    // Unadvise runs only for an explicit dispose with a live cookie; the cookie is
                    // then cleared so it is not passed again.
                    if (disposing && (eventsCookie != 0) && (vsRDT != null))
                    {
                        vsRDT.UnadviseRunningDocTableEvents(eventsCookie);
                        eventsCookie = 0;
                    }
                    isDisposed = true;
                }
            }
        }

        // Implementation
        int IVsRunningDocTableEvents.OnAfterAttributeChange(uint docCookie, uint grfAttribs)
        {
            return VSConstants.S_OK;
        }

        int IVsRunningDocTableEvents.OnAfterDocumentWindowHide(uint docCookie, IVsWindowFrame pFrame)
        {
            return VSConstants.S_OK;
        }

        protected virtual void OnAfterHide(EventArgs e)
        {
            if (AfterHide != null) AfterHide(this, e);
        }

        int IVsRunningDocTableEvents.OnAfterFirstDocumentLock(uint docCookie, uint dwRDTLockType, uint dwReadLocksRemaining, uint dwEditLocksRemaining)
        {
            return VSConstants.S_OK;
        }

        int IVsRunningDocTableEvents.OnAfterSave(uint docCookie)
        {
            return VSConstants.S_OK;
        }

        int IVsRunningDocTableEvents.OnBeforeDocumentWindowShow(uint docCookie, int fFirstShow, IVsWindowFrame pFrame)
        {
            uint flags;
            uint readLocks;
            uint writeLocks;
            string moniker;
            IVsHierarchy hiearchy;
            uint itemId;
            IntPtr docData;
            // Fills in the document's flags, read and edit lock counts, moniker, owning hierarchy,
            // item id and a pointer to its document data.
            vsRDT.GetDocumentInfo(docCookie, out flags, out readLocks, out writeLocks, out moniker, out hiearchy, out itemId, out docData);
            if (docData != IntPtr.Zero)
            {
                object objectForIUnknown = Marshal.GetObjectForIUnknown(docData);
                IVsTextLines vsTextLines = objectForIUnknown as IVsTextLines;
                // GetDocumentInfo hands back docData with a reference already added, so Release
                // balances it once the managed wrapper has been obtained.
                Marshal.Release(docData);
            }
            if (hiearchy != null)
            {
                string canonicalName;
                // Asks the owning hierarchy for the canonical name of the item identified by
                // itemId.
                hiearchy.GetCanonicalName(itemId, out canonicalName);
            }


            return VSConstants.S_OK;
        }

        int IVsRunningDocTableEvents.OnBeforeLastDocumentUnlock(uint docCookie, uint dwRDTLockType, uint dwReadLocksRemaining, uint dwEditLocksRemaining)
        {
            return VSConstants.S_OK;
        }

        /// <summary>
        /// Raises BeforeShow with the given arguments when anyone is subscribed.
        /// </summary>
        protected virtual void OnBeforeShow(EventArgs e)
        {
            if (BeforeShow != null) BeforeShow(this, e);
        }
    }
}
