/*
 * Does for the DocCodeLibrary source interface what the CodeLibraryManager provider does for its
 * own. It exposes add and remove methods for InsertIterativeCodeAsked and MenuPopupAsked. These
 * subscribe by advising one new sink helper per handler on a connection point that is looked up
 * lazily. A remove unadvises the first helper whose delegate equals the one passed. The connection
 * point is released only when the removed helper was the last in the list. Every add and remove
 * holds a lock on the provider instance.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

namespace BelveTor
{


    [ComVisible(false), ClassInterface(ClassInterfaceType.None)]
        internal sealed partial class __DocCodeLibrary_EventProvider : __DocCodeLibrary_Event, IDisposable {
            /// <summary>
            /// Called by the add methods only while m_ConnectionPoint is null; afterwards the
            /// connection point and the sink helper list are both non-null.
            /// </summary>
            private void Init() {
                IConnectionPoint tmpConnectionPoint = null;
                Guid g = new Guid(new byte[] { 0x83, 0xf7, 0x4a, 0x2f, 0xe3, 0x11, 0xa8, 0x42, 0xad, 0xfa, 0xa9, 0xa7,
                    0x47, 0xfe, 0x99, 0x02 });
                // The interface to connect to is the one given by g; an exception here leaves
                // m_ConnectionPoint null, so a later add retries.
                this.m_ConnectionPointContainer.FindConnectionPoint(ref g, out tmpConnectionPoint);
                this.m_ConnectionPoint = tmpConnectionPoint;
                this.m_aEventSinkHelpers = new ArrayList();
            }

            public void add_InsertIterativeCodeAsked(__DocCodeLibrary_InsertIterativeCodeAskedEventHandler newDelegate) {
                // Locking on the instance keeps Init, Advise and list changes from interleaving
                // with a concurrent add or remove.
                lock (this) {
                    if (this.m_ConnectionPoint == null) {
                        this.Init();
                    }
                    __DocCodeLibrary_SinkHelper sinkHelper = new __DocCodeLibrary_SinkHelper();
                    int dwCookie = 0;
                    // The cookie from Advise is stored on the helper because Unadvise needs it
                    // when this handler is removed.
                    this.m_ConnectionPoint.Advise((object)sinkHelper, out dwCookie);
                    sinkHelper.m_dwCookie = dwCookie;
                    sinkHelper.m_InsertIterativeCodeAskedDelegate = newDelegate;
                    this.m_aEventSinkHelpers.Add((object)sinkHelper);
                }
            }

            public void remove_InsertIterativeCodeAsked(__DocCodeLibrary_InsertIterativeCodeAskedEventHandler oldDelegate) {
                lock (this) {
                    // The list is null if nothing was ever added or all handlers were removed;
                    // removing then has no effect.
                    if (this.m_aEventSinkHelpers != null) {
                        int num = this.m_aEventSinkHelpers.Count;
                        for (int index = 0; index < num; ++index) {
                            __DocCodeLibrary_SinkHelper sinkHelper = (__DocCodeLibrary_SinkHelper)this.m_aEventSinkHelpers[index];
                            // Matches only helpers created by add_InsertIterativeCodeAsked, since
                            // other helpers leave this delegate null.
                            if (sinkHelper.m_InsertIterativeCodeAskedDelegate != null && ((Delegate)sinkHelper.m_InsertIterativeCodeAskedDelegate).Equals((object)oldDelegate)) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                // Because num is the count before removal, the release happens
                                // exactly when the last helper is removed; e.g. two helpers give
                                // num 2, so the connection point is kept.
                                if (num <= 1) {
                                    Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = (IConnectionPoint)null;
                                    this.m_aEventSinkHelpers = (ArrayList)null;
                                }
                                // Leaving the loop is needed because RemoveAt shifted later
                                // entries and num is now one too large.
                                break;
                            }
                        }
                    }
                }
            }

            public void add_MenuPopupAsked(__DocCodeLibrary_MenuPopupAskedEventHandler newDelegate) {
                lock (this) {
                    if (this.m_ConnectionPoint == null) {
                        this.Init();
                    }
                    __DocCodeLibrary_SinkHelper sinkHelper = new __DocCodeLibrary_SinkHelper();
                    int dwCookie = 0;
                    this.m_ConnectionPoint.Advise((object)sinkHelper, out dwCookie);
                    sinkHelper.m_dwCookie = dwCookie;
                    // Only the MenuPopupAsked slot is set, so the removal for the other event
                    // cannot match this helper.
                    sinkHelper.m_MenuPopupAskedDelegate = newDelegate;
                    this.m_aEventSinkHelpers.Add((object)sinkHelper);
                }
            }

            public void remove_MenuPopupAsked(__DocCodeLibrary_MenuPopupAskedEventHandler oldDelegate) {
                lock (this) {
                    if (this.m_aEventSinkHelpers != null) {
                        int num = this.m_aEventSinkHelpers.Count;
                        for (int index = 0; index < num; ++index) {
                            __DocCodeLibrary_SinkHelper sinkHelper = (__DocCodeLibrary_SinkHelper)this.m_aEventSinkHelpers[index];
                            if (sinkHelper.m_MenuPopupAskedDelegate != null && ((Delegate)sinkHelper.m_MenuPopupAskedDelegate).Equals((object)oldDelegate)) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                // Same last-helper check as for InsertIterativeCodeAsked; after
                                // it, the next add of either event re-runs Init.
                                if (num <= 1) {
                                    Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = (IConnectionPoint)null;
                                    this.m_aEventSinkHelpers = (ArrayList)null;
                                }
                                break;
                            }
                        }

                    }

                }
            }

            /// <summary>
            /// Stores the container after a cast that throws if it is not an
            /// IConnectionPointContainer; COM work is deferred to the first add.
            /// </summary>
            public __DocCodeLibrary_EventProvider(object container) {
                m_ConnectionPointContainer = (IConnectionPointContainer)container;
            }

            private IConnectionPointContainer m_ConnectionPointContainer;
            private ArrayList m_aEventSinkHelpers;
            /// <summary>
            /// Doubles as the initialization flag checked by both add methods.
            /// </summary>
            private IConnectionPoint m_ConnectionPoint;

            /// <summary>
            /// Calls the finalizer logic itself and then suppresses finalization so it does not run
            /// a second time.
            /// </summary>
            public void Dispose() {
                Finalize();
                GC.SuppressFinalize(this);
            }
        }
}
