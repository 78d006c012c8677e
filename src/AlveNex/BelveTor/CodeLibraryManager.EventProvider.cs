/*
 * Connects .NET handlers for the InsertIterativeCodeAsked and MenuPopupAsked events to a COM
 * connection point on the container given to the constructor. The first add runs Init to find the
 * connection point. Each add then creates a sink helper, advises it and keeps it in a list
 * together with its cookie. Each remove unadvises the first helper holding an equal delegate. When
 * that helper was the last one, it releases the connection point and nulls both fields, so the
 * next add runs Init again. Adds and removes lock on the provider instance.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

namespace BelveTor {


    [ComVisible(false), ClassInterface(ClassInterfaceType.None)]
        internal sealed partial class __CCodeLibraryManager_EventProvider : __CCodeLibraryManager_Event, IDisposable {
            /// <summary>
            /// Runs only while m_ConnectionPoint is null, so the connection point and a new empty
            /// helper list are always set up together.
            /// </summary>
            private void Init() {
                IConnectionPoint tmpConnectionPoint = null;
                Guid g = new Guid(new byte[] { 0x15, 0xfc, 0x9b, 0xda, 0x9d, 0xc, 0x89, 0x47, 0x9a, 0x9f, 0xda, 0xa2,
                    0x7f, 0xba, 0x3d, 0xf6 });
                this.m_ConnectionPointContainer.FindConnectionPoint(ref g, out tmpConnectionPoint);
                this.m_ConnectionPoint = tmpConnectionPoint;
                this.m_aEventSinkHelpers = new ArrayList();
            }

            public void add_InsertIterativeCodeAsked(__CCodeLibraryManager_InsertIterativeCodeAskedEventHandler newDelegate) {
                lock (this) {
                    if (this.m_ConnectionPoint == null) {
                        this.Init();
                    }
                    // One helper is created per subscription; it fills only the delegate for this
                    // event and its own cookie.
                    __CCodeLibraryManager_SinkHelper sinkHelper = new __CCodeLibraryManager_SinkHelper();
                    int dwCookie = 0;
                    // The returned cookie identifies this one connection and is the only way to
                    // unadvise it later; if Advise throws, the helper is never added to the list.
                    this.m_ConnectionPoint.Advise((object)sinkHelper, out dwCookie);
                    sinkHelper.m_dwCookie = dwCookie;
                    sinkHelper.m_InsertIterativeCodeAskedDelegate = newDelegate;
                    this.m_aEventSinkHelpers.Add((object)sinkHelper);

                }
            }

            public void remove_InsertIterativeCodeAsked(__CCodeLibraryManager_InsertIterativeCodeAskedEventHandler oldDelegate) {
                lock (this) {
                    // A null list means nothing is subscribed, either because no add has run or
                    // because the last removal released everything, so the call does nothing.
                    if (this.m_aEventSinkHelpers != null) {
                        int num = this.m_aEventSinkHelpers.Count;
                        for (int index = 0; index < num; ++index) {
                            __CCodeLibraryManager_SinkHelper sinkHelper = (__CCodeLibraryManager_SinkHelper)this.m_aEventSinkHelpers[index];
                            // Helpers created for the other event have this delegate null and are
                            // skipped; Delegate.Equals matches the same target and method, and
                            // only the first match is removed.
                            if (sinkHelper.m_InsertIterativeCodeAskedDelegate != null && ((Delegate)sinkHelper.m_InsertIterativeCodeAskedDelegate).Equals((object)oldDelegate)) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                // num was read before RemoveAt, so num <= 1 means the list has
                                // just become empty; e.g. with one helper num is 1, the helper is
                                // unadvised, and the connection point is released.
                                if (num <= 1) {
                                    Marshal.ReleaseComObject((object)this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = (IConnectionPoint)null;
                                    this.m_aEventSinkHelpers = (ArrayList)null;
                                }
                                // Stops after one removal, since the list has shrunk and the loop
                                // bound num no longer matches it.
                                break;
                            }
                        }

                    }

                }
            }

            public void add_MenuPopupAsked(__CCodeLibraryManager_MenuPopupAskedEventHandler newDelegate) {
                lock (this) {
                    if (this.m_ConnectionPoint == null) {
                        this.Init();
                    }
                    __CCodeLibraryManager_SinkHelper sinkHelper = new __CCodeLibraryManager_SinkHelper();
                    int dwCookie = 0;
                    this.m_ConnectionPoint.Advise((object)sinkHelper, out dwCookie);
                    sinkHelper.m_dwCookie = dwCookie;
                    // Both events share one connection point and one helper list; only the
                    // delegate slot differs.
                    sinkHelper.m_MenuPopupAskedDelegate = newDelegate;
                    this.m_aEventSinkHelpers.Add((object)sinkHelper);

                }
            }

            public void remove_MenuPopupAsked(__CCodeLibraryManager_MenuPopupAskedEventHandler oldDelegate) {
                lock (this) {
                    if (this.m_aEventSinkHelpers != null) {
                        int num = this.m_aEventSinkHelpers.Count;
                        for (int index = 0; index < num; ++index) {
                            __CCodeLibraryManager_SinkHelper sinkHelper = (__CCodeLibraryManager_SinkHelper)this.m_aEventSinkHelpers[index];
                            // Skips helpers that belong to InsertIterativeCodeAsked, whose
                            // MenuPopupAsked delegate is null.
                            if (sinkHelper.m_MenuPopupAskedDelegate != null && ((Delegate)sinkHelper.m_MenuPopupAskedDelegate).Equals((object)oldDelegate)) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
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
            /// Only casts and stores the container, throwing InvalidCastException if it lacks
            /// IConnectionPointContainer; no COM call happens before the first add.
            /// </summary>
            public __CCodeLibraryManager_EventProvider(object container) {
                m_ConnectionPointContainer = (IConnectionPointContainer)container;
            }

            private IConnectionPointContainer m_ConnectionPointContainer;
            private ArrayList m_aEventSinkHelpers;
            /// <summary>
            /// Null before the first add and after the last removal; add methods use this as the
            /// signal to run Init.
            /// </summary>
            private IConnectionPoint m_ConnectionPoint;

            /// <summary>
            /// Runs the finalizer logic directly, then tells the GC not to run it again.
            /// </summary>
            public void Dispose() {
                Finalize();
                GC.SuppressFinalize(this);
            }
        }

}
