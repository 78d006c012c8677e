/*
 * Connects .NET delegates to COM events through COM connection points, with one sink class and one
 * provider class for each of four event source interfaces: __CRevStr, __CCommentsChecker,
 * __CBrowser and __DocCrossRefs. A provider is built over a COM object that must be a connection
 * point container. It looks up that object's connection point on the first subscription. Each
 * added delegate gets its own sink object, advised separately, so the COM source holds one
 * connection per subscriber. Removing a delegate unadvises its sink, and removing the last one
 * drops the connection point so that a later add looks it up again.
 */
using System.Runtime.InteropServices;
using EnvDTE;
using DAO360;
using GridEX20;
using System;
// **********************************************************************
//   Interop wrapper class : ASolveRenLib.CRevStr, ASolveRenLib
// **********************************************************************
namespace GarveRix {
   /// <summary>
   /// ClassInterfaceType.None means COM clients see only the interfaces this class implements, so
   /// the source calls it through __CRevStr and not through a generated class interface.
   /// </summary>
   [ClassInterface(ClassInterfaceType.None)]
   internal sealed class __CRevStr_SinkHelper : __CRevStr
      {
         /// <summary>
         /// Holds the handler for one subscription; it stays null until the provider assigns it
         /// just after Advise.
         /// </summary>
         public __CRevStr_FindMenuPopupAskedEventHandler m_FindMenuPopupAskedDelegate;
         /// <summary>
         /// Holds the cookie that Advise returned for this sink; the provider passes it to Unadvise
         /// when the matching delegate is removed.
         /// </summary>
         public int m_dwCookie;
         /// <summary>
         /// The COM source calls this method for the event; every argument is by reference, so
         /// whatever the handler writes into them flows back to the caller.
         /// </summary>
         public void FindMenuPopupAsked ( ref GridEX20.jgexHitTestConstants a, ref bool b, ref bool c, ref int d, ref bool e, ref bool f, ref string g ) {
            // A callback that arrives between Advise and the delegate assignment finds the field
            // null and is ignored.
            if ( this.m_FindMenuPopupAskedDelegate != null ) {
               this.m_FindMenuPopupAskedDelegate ( ref a, ref b, ref c, ref d, ref e, ref f, ref g );
            }
         }
         /// <summary>
         /// Starts with no cookie and no handler; the provider fills in both in its add method.
         /// </summary>
         internal __CRevStr_SinkHelper ( ) {
            this.m_dwCookie = 0;
            this.m_FindMenuPopupAskedDelegate = null;
         }
      }

   internal sealed partial class __CRevStr_EventProvider : __CRevStr_Event, System.IDisposable
      {
         /// <summary>
         /// Holds the COM object given to the constructor; it is queried only in Init, when a
         /// connection point is needed.
         /// </summary>
         private System.Runtime.InteropServices.UCOMIConnectionPointContainer m_ConnectionPointContainer;
         /// <summary>
         /// Lists every advised sink, so each one stays referenced and its cookie can be found
         /// again; it is null before the first add and after the last remove.
         /// </summary>
         private System.Collections.ArrayList m_aEventSinkHelpers;
         /// <summary>
         /// Holds the connection point for the __CRevStr events; null here is the signal for the
         /// add method to call Init.
         /// </summary>
         private System.Runtime.InteropServices.UCOMIConnectionPoint m_ConnectionPoint;
         /// <summary>
         /// Finds the connection point and starts an empty sink list; both fields are replaced
         /// together, so they are set or cleared as a pair.
         /// </summary>
         private void Init ( ) {
            System.Runtime.InteropServices.UCOMIConnectionPoint pICP = null;
            // These 16 bytes make up the interface ID that the connection point is looked up by;
            // they must match the event interface the sink implements.
            System.Guid aGUID = new System.Guid ( new byte [16] { 0xAA, 0x0D, 0x73, 0x91, 0x20, 0x71, 0x00, 0x48, 0xAD, 0x21, 0xA6, 0xC6, 0x6B, 0x2F, 0x1A, 0x21 } );
            this.m_ConnectionPointContainer.FindConnectionPoint ( ref aGUID, out pICP );
            this.m_ConnectionPoint = pICP;
            this.m_aEventSinkHelpers = new System.Collections.ArrayList ( );
         }

         // Event delegate add/remove methods

         public void add_FindMenuPopupAsked ( __CRevStr_FindMenuPopupAskedEventHandler Delegate ) {
            // Locking on the provider keeps Init, Advise and the list update from interleaving
            // when two threads subscribe or unsubscribe at once.
            lock ( this ) {
               // Lazy setup: no connection point is looked up until someone subscribes, and the
               // lookup is repeated after the last subscriber has left.
               if ( this.m_ConnectionPoint == null ) {
                  this.Init ( );
               }
               // Each call makes a new sink, even for a delegate that is already subscribed, so
               // adding the same delegate twice gives two connections and two calls per event.
               __CRevStr_SinkHelper aSh = new __CRevStr_SinkHelper ( );
               int dwCookie = 0;
               // Advise registers the sink with the COM source and returns a cookie that
               // identifies this one connection.
               m_ConnectionPoint.Advise ( aSh, out dwCookie );
               aSh.m_dwCookie = dwCookie;
               aSh.m_FindMenuPopupAskedDelegate = Delegate;
               // Keeping the sink in the list holds a managed reference to it and makes its cookie
               // available to the remove method.
               this.m_aEventSinkHelpers.Add ( aSh );
            }
         }
         public void remove_FindMenuPopupAsked ( __CRevStr_FindMenuPopupAskedEventHandler Delegate ) {
            lock ( this ) {
               // With no list yet (nothing added, or everything removed), the count is zero and
               // the loop is skipped, so removing an unknown delegate does nothing.
               int cEventSinkHelpers = ( this.m_aEventSinkHelpers == null ) ? 0 : this.m_aEventSinkHelpers.Count;
               for ( int i = 0; i < cEventSinkHelpers; i ++ ) {
                  __CRevStr_SinkHelper aSh = ( __CRevStr_SinkHelper ) this.m_aEventSinkHelpers [ i ];
                  // Only a sink whose stored delegate equals the one passed in matches; for
                  // delegates, Equals compares target and method, so a new delegate made from the
                  // same method and object also matches.
                  if ( aSh.m_FindMenuPopupAskedDelegate != null &&
                        aSh.m_FindMenuPopupAskedDelegate.Equals ( Delegate ) ) {
                     // The entry leaves the list before Unadvise, using the index the loop just
                     // found.
                     this.m_aEventSinkHelpers.RemoveAt ( i );
                     this.m_ConnectionPoint.Unadvise ( aSh.m_dwCookie );
                     // The count was taken before RemoveAt, so a value of 1 means the list is now
                     // empty; with subscribers A and B the count is 2 when A is removed and the
                     // connection stays, then 1 when B is removed and both fields are cleared.
                     if ( cEventSinkHelpers <= 1 ) {
                        this.m_ConnectionPoint = null;
                        this.m_aEventSinkHelpers = null;
                     }
                     // Stops after the first match, so a delegate added twice must be removed
                     // twice.
                     break;
                  }
               }
            }
         }

         /// <summary>
         /// The cast needs pUnk to implement the connection point container interface; a COM object
         /// that does not support it makes the cast throw InvalidCastException. No connection is
         /// made here.
         /// </summary>
         public __CRevStr_EventProvider ( object pUnk ) : base ( ) {
            this.m_ConnectionPointContainer = ( UCOMIConnectionPointContainer )pUnk;
         }

         // IDisposable.Dispose()
         // Basically redirects to Object.Finalize()
         public void Dispose ( ) {
            // Runs the finalization cleanup right away.
            Finalize();
            // Once that cleanup has run, the garbage collector is told not to run the finalizer
            // again for this object.
            System.GC.SuppressFinalize ( this );
         }

      }
}


namespace GarveRix {
   /// <summary>
   /// The __CCommentsChecker sink follows the same pattern as the __CRevStr one: COM sees only the
   /// implemented source interface, and each instance serves one subscription.
   /// </summary>
   [ClassInterface(ClassInterfaceType.None)]
   internal sealed class __CCommentsChecker_SinkHelper : __CCommentsChecker
      {
         /// <summary>
         /// The handler for this subscription; it is null until the provider sets it after Advise.
         /// </summary>
         public __CCommentsChecker_FindMenuPopupAskedEventHandler m_FindMenuPopupAskedDelegate;
         /// <summary>
         /// The Advise cookie, which the provider uses to unadvise this sink.
         /// </summary>
         public int m_dwCookie;
         /// <summary>
         /// Forwards the event with all seven arguments by reference, so changes the handler makes
         /// reach the COM caller.
         /// </summary>
         public void FindMenuPopupAsked ( ref GridEX20.jgexHitTestConstants a, ref bool b, ref bool c, ref int d, ref bool e, ref bool f, ref string g ) {
            // When no handler is set yet, the call is dropped without error.
            if ( this.m_FindMenuPopupAskedDelegate != null ) {
               this.m_FindMenuPopupAskedDelegate ( ref a, ref b, ref c, ref d, ref e, ref f, ref g );
            }
         }
         internal __CCommentsChecker_SinkHelper ( ) {
            this.m_dwCookie = 0;
            this.m_FindMenuPopupAskedDelegate = null;
         }
      }
}


namespace GarveRix {
   internal sealed partial class __CCommentsChecker_EventProvider : __CCommentsChecker_Event, System.IDisposable
      {
         /// <summary>
         /// The COM object passed to the constructor, used to find the connection point in Init.
         /// </summary>
         private System.Runtime.InteropServices.UCOMIConnectionPointContainer m_ConnectionPointContainer;
         /// <summary>
         /// Advised sinks, in subscription order; it is null when there are no subscribers.
         /// </summary>
         private System.Collections.ArrayList m_aEventSinkHelpers;
         /// <summary>
         /// The connection point for the __CCommentsChecker events; a null value makes the next add
         /// call Init.
         /// </summary>
         private System.Runtime.InteropServices.UCOMIConnectionPoint m_ConnectionPoint;
         private void Init ( ) {
            System.Runtime.InteropServices.UCOMIConnectionPoint pICP = null;
            // The interface ID bytes used to look up the connection point; it has to match the
            // sink's event interface.
            System.Guid aGUID = new System.Guid ( new byte [16] { 0x32, 0x6B, 0x2E, 0x17, 0x1A, 0x0B, 0x00, 0x48, 0xA3, 0x02, 0x1B, 0x64, 0x07, 0x33, 0x7A, 0x8C } );
            this.m_ConnectionPointContainer.FindConnectionPoint ( ref aGUID, out pICP );
            this.m_ConnectionPoint = pICP;
            this.m_aEventSinkHelpers = new System.Collections.ArrayList ( );
         }

         // Event delegate add/remove methods

         public void add_FindMenuPopupAsked ( __CCommentsChecker_FindMenuPopupAskedEventHandler Delegate ) {
            // The lock serializes subscriptions with removals, so the list and connection point
            // change together.
            lock ( this ) {
               if ( this.m_ConnectionPoint == null ) {
                  this.Init ( );
               }
               __CCommentsChecker_SinkHelper aSh = new __CCommentsChecker_SinkHelper ( );
               int dwCookie = 0;
               // Each subscription gets its own Advise and cookie, even when the delegate is
               // already subscribed.
               m_ConnectionPoint.Advise ( aSh, out dwCookie );
               aSh.m_dwCookie = dwCookie;
               aSh.m_FindMenuPopupAskedDelegate = Delegate;
               this.m_aEventSinkHelpers.Add ( aSh );
            }
         }
         public void remove_FindMenuPopupAsked ( __CCommentsChecker_FindMenuPopupAskedEventHandler Delegate ) {
            lock ( this ) {
               // A null list counts as empty, so removal before any add has no effect.
               int cEventSinkHelpers = ( this.m_aEventSinkHelpers == null ) ? 0 : this.m_aEventSinkHelpers.Count;
               for ( int i = 0; i < cEventSinkHelpers; i ++ ) {
                  __CCommentsChecker_SinkHelper aSh = ( __CCommentsChecker_SinkHelper ) this.m_aEventSinkHelpers [ i ];
                  if ( aSh.m_FindMenuPopupAskedDelegate != null &&
                        aSh.m_FindMenuPopupAskedDelegate.Equals ( Delegate ) ) {
                     this.m_aEventSinkHelpers.RemoveAt ( i );
                     this.m_ConnectionPoint.Unadvise ( aSh.m_dwCookie );
                     // The count was taken before removal, so a value of one means the last sink
                     // has just left; the provider then forgets the connection point and list
                     // until the next add.
                     if ( cEventSinkHelpers <= 1 ) {
                        this.m_ConnectionPoint = null;
                        this.m_aEventSinkHelpers = null;
                     }
                     // Only the first matching sink is removed on each call.
                     break;
                  }
               }
            }
         }

         /// <summary>
         /// pUnk has to support the connection point container interface or the cast throws;
         /// connecting waits until the first add.
         /// </summary>
         public __CCommentsChecker_EventProvider ( object pUnk ) : base ( ) {
            this.m_ConnectionPointContainer = ( UCOMIConnectionPointContainer )pUnk;
         }

         // IDisposable.Dispose()
         // Basically redirects to Object.Finalize()
         public void Dispose ( ) {
            Finalize();
            // Keeps the finalizer from running a second time after Dispose has already run the
            // cleanup.
            System.GC.SuppressFinalize ( this );
         }

      }
}


namespace GarveRix {
   /// <summary>
   /// The __CBrowser sink has the same shape as the other sinks, with a single event and a cookie
   /// for its connection.
   /// </summary>
   [ClassInterface(ClassInterfaceType.None)]
   internal sealed class __CBrowser_SinkHelper : __CBrowser
      {
         /// <summary>
         /// Assigned by the provider after Advise; null until then.
         /// </summary>
         public __CBrowser_FindMenuPopupAskedEventHandler m_FindMenuPopupAskedDelegate;
         public int m_dwCookie;
         /// <summary>
         /// Passes the seven by-reference arguments to the handler and back to the COM source.
         /// </summary>
         public void FindMenuPopupAsked ( ref GridEX20.jgexHitTestConstants a, ref bool b, ref bool c, ref int d, ref bool e, ref bool f, ref string g ) {
            if ( this.m_FindMenuPopupAskedDelegate != null ) {
               this.m_FindMenuPopupAskedDelegate ( ref a, ref b, ref c, ref d, ref e, ref f, ref g );
            }
         }
         internal __CBrowser_SinkHelper ( ) {
            this.m_dwCookie = 0;
            this.m_FindMenuPopupAskedDelegate = null;
         }
      }
}


namespace GarveRix {
   internal sealed partial class __CBrowser_EventProvider : __CBrowser_Event, System.IDisposable
      {
         /// <summary>
         /// The container given to the constructor; Init queries it for the __CBrowser connection
         /// point.
         /// </summary>
         private System.Runtime.InteropServices.UCOMIConnectionPointContainer m_ConnectionPointContainer;
         /// <summary>
         /// Advised sinks; it is null outside of an active subscription period.
         /// </summary>
         private System.Collections.ArrayList m_aEventSinkHelpers;
         private System.Runtime.InteropServices.UCOMIConnectionPoint m_ConnectionPoint;
         private void Init ( ) {
            System.Runtime.InteropServices.UCOMIConnectionPoint pICP = null;
            // The interface ID bytes for the __CBrowser event connection point.
            System.Guid aGUID = new System.Guid ( new byte [16] { 0x8B, 0xFD, 0x58, 0x91, 0xAE, 0x86, 0xFE, 0x41, 0x9F, 0x0B, 0x48, 0xE4, 0xFA, 0x69, 0x9C, 0xFB } );
            this.m_ConnectionPointContainer.FindConnectionPoint ( ref aGUID, out pICP );
            this.m_ConnectionPoint = pICP;
            this.m_aEventSinkHelpers = new System.Collections.ArrayList ( );
         }

         // Event delegate add/remove methods

         public void add_FindMenuPopupAsked ( __CBrowser_FindMenuPopupAskedEventHandler Delegate ) {
            // The lock keeps the lazy Init and the list update atomic with respect to removals.
            lock ( this ) {
               if ( this.m_ConnectionPoint == null ) {
                  this.Init ( );
               }
               __CBrowser_SinkHelper aSh = new __CBrowser_SinkHelper ( );
               int dwCookie = 0;
               // Advise connects this new sink and returns a cookie that is unique to the
               // connection.
               m_ConnectionPoint.Advise ( aSh, out dwCookie );
               aSh.m_dwCookie = dwCookie;
               aSh.m_FindMenuPopupAskedDelegate = Delegate;
               this.m_aEventSinkHelpers.Add ( aSh );
            }
         }
         public void remove_FindMenuPopupAsked ( __CBrowser_FindMenuPopupAskedEventHandler Delegate ) {
            lock ( this ) {
               // Zero when the list is null, which makes removal a no-op.
               int cEventSinkHelpers = ( this.m_aEventSinkHelpers == null ) ? 0 : this.m_aEventSinkHelpers.Count;
               for ( int i = 0; i < cEventSinkHelpers; i ++ ) {
                  __CBrowser_SinkHelper aSh = ( __CBrowser_SinkHelper ) this.m_aEventSinkHelpers [ i ];
                  if ( aSh.m_FindMenuPopupAskedDelegate != null &&
                        aSh.m_FindMenuPopupAskedDelegate.Equals ( Delegate ) ) {
                     this.m_aEventSinkHelpers.RemoveAt ( i );
                     this.m_ConnectionPoint.Unadvise ( aSh.m_dwCookie );
                     // Compares the count taken before removal, so it clears the fields only when
                     // the list has just become empty.
                     if ( cEventSinkHelpers <= 1 ) {
                        this.m_ConnectionPoint = null;
                        this.m_aEventSinkHelpers = null;
                     }
                     break;
                  }
               }
            }
         }

         /// <summary>
         /// The cast to the container interface throws when pUnk does not support it; nothing is
         /// advised yet.
         /// </summary>
         public __CBrowser_EventProvider ( object pUnk ) : base ( ) {
            this.m_ConnectionPointContainer = ( UCOMIConnectionPointContainer )pUnk;
         }

         // IDisposable.Dispose()
         // Basically redirects to Object.Finalize()
         public void Dispose ( ) {
            Finalize();
            // Stops the garbage collector from finalizing the object again.
            System.GC.SuppressFinalize ( this );
         }

      }
}


namespace GarveRix {
   /// <summary>
   /// One sink class covers all nine __DocCrossRefs events, but each instance serves one
   /// subscription, so only one of its delegate fields is set and the rest stay null.
   /// </summary>
   [ClassInterface(ClassInterfaceType.None)]
   internal sealed class __DocCrossRefs_SinkHelper : __DocCrossRefs
      {
         public __DocCrossRefs_HistorySearchEventHandler m_HistorySearchDelegate;
         public __DocCrossRefs_ClearAllEventHandler m_ClearAllDelegate;
         public __DocCrossRefs_ExpandAllEventHandler m_ExpandAllDelegate;
         public __DocCrossRefs_CollapseAllEventHandler m_CollapseAllDelegate;
         public __DocCrossRefs_RefreshEventHandler m_RefreshDelegate;
         public __DocCrossRefs_NewFindEventHandler m_NewFindDelegate;
         public __DocCrossRefs_FindSelectInCodeEventHandler m_FindSelectInCodeDelegate;
         public __DocCrossRefs_FindNewAskedEventHandler m_FindNewAskedDelegate;
         public __DocCrossRefs_FindMenuPopupAskedEventHandler m_FindMenuPopupAskedDelegate;
         /// <summary>
         /// A single cookie is enough because each sink is advised once, for the one event it was
         /// created for.
         /// </summary>
         public int m_dwCookie;
         /// <summary>
         /// Each forwarding method below checks its own delegate; events for which this sink has no
         /// handler are ignored, even though the sink receives every event of the interface.
         /// </summary>
         public void HistorySearch ( int a ) {
            if ( this.m_HistorySearchDelegate != null ) {
               this.m_HistorySearchDelegate ( a );
            }
         }
         public void ClearAll ( ) {
            if ( this.m_ClearAllDelegate != null ) {
               this.m_ClearAllDelegate ( );
            }
         }
         /// <summary>
         /// The string is passed by reference, so a handler can replace it and the COM caller sees
         /// the new value; the CollapseAll, Refresh and NewFind methods below work the same way.
         /// </summary>
         public void ExpandAll ( ref string a ) {
            if ( this.m_ExpandAllDelegate != null ) {
               this.m_ExpandAllDelegate ( ref a );
            }
         }
         public void CollapseAll ( ref string a ) {
            if ( this.m_CollapseAllDelegate != null ) {
               this.m_CollapseAllDelegate ( ref a );
            }
         }
         public void Refresh ( ref string a ) {
            if ( this.m_RefreshDelegate != null ) {
               this.m_RefreshDelegate ( ref a );
            }
         }
         public void NewFind ( ref string a ) {
            if ( this.m_NewFindDelegate != null ) {
               this.m_NewFindDelegate ( ref a );
            }
         }
         /// <summary>
         /// Passes an object by reference in both directions.
         /// </summary>
         public void FindSelectInCode ( ref object a ) {
            if ( this.m_FindSelectInCodeDelegate != null ) {
               this.m_FindSelectInCodeDelegate ( ref a );
            }
         }
         public void FindNewAsked ( ) {
            if ( this.m_FindNewAskedDelegate != null ) {
               this.m_FindNewAskedDelegate ( );
            }
         }
         /// <summary>
         /// This FindMenuPopupAsked has five arguments, not the seven used by the other three sink
         /// classes, so its handler type differs from theirs.
         /// </summary>
         public void FindMenuPopupAsked ( ref GridEX20.jgexHitTestConstants a, ref bool b, ref int c, ref bool d, ref string e ) {
            if ( this.m_FindMenuPopupAskedDelegate != null ) {
               this.m_FindMenuPopupAskedDelegate ( ref a, ref b, ref c, ref d, ref e );
            }
         }
         /// <summary>
         /// Clears the cookie and all nine delegate fields; the provider then sets exactly one of
         /// them.
         /// </summary>
         internal __DocCrossRefs_SinkHelper ( ) {
            this.m_dwCookie = 0;
            this.m_HistorySearchDelegate = null;
            this.m_ClearAllDelegate = null;
            this.m_ExpandAllDelegate = null;
            this.m_CollapseAllDelegate = null;
            this.m_RefreshDelegate = null;
            this.m_NewFindDelegate = null;
            this.m_FindSelectInCodeDelegate = null;
            this.m_FindNewAskedDelegate = null;
            this.m_FindMenuPopupAskedDelegate = null;
         }
      }
}


namespace GarveRix {
   internal sealed partial class __DocCrossRefs_EventProvider : __DocCrossRefs_Event, System.IDisposable
      {
         private System.Runtime.InteropServices.UCOMIConnectionPointContainer m_ConnectionPointContainer;
         /// <summary>
         /// One list holds the sinks for all nine events, so the connection point is released only
         /// when the last sink for any of them has been removed.
         /// </summary>
         private System.Collections.ArrayList m_aEventSinkHelpers;
         private System.Runtime.InteropServices.UCOMIConnectionPoint m_ConnectionPoint;
         private void Init ( ) {
            System.Runtime.InteropServices.UCOMIConnectionPoint pICP = null;
            // The interface ID bytes that select the __DocCrossRefs event connection point.
            System.Guid aGUID = new System.Guid ( new byte [16] { 0xE0, 0x17, 0x26, 0x6C, 0x77, 0x3E, 0x52, 0x49, 0x80, 0x30, 0x0F, 0xEF, 0x26, 0xC7, 0x76, 0x06 } );
            this.m_ConnectionPointContainer.FindConnectionPoint ( ref aGUID, out pICP );
            this.m_ConnectionPoint = pICP;
            this.m_aEventSinkHelpers = new System.Collections.ArrayList ( );
         }

         // Event delegate add/remove methods

         public void add_HistorySearch ( __DocCrossRefs_HistorySearchEventHandler Delegate ) {
            // All add and remove methods lock the same object, because they share the list and the
            // connection point.
            lock ( this ) {
               if ( this.m_ConnectionPoint == null ) {
                  this.Init ( );
               }
               __DocCrossRefs_SinkHelper aSh = new __DocCrossRefs_SinkHelper ( );
               int dwCookie = 0;
               // Every subscription to any of the nine events makes its own connection with its
               // own cookie.
               m_ConnectionPoint.Advise ( aSh, out dwCookie );
               aSh.m_dwCookie = dwCookie;
               aSh.m_HistorySearchDelegate = Delegate;
               this.m_aEventSinkHelpers.Add ( aSh );
            }
         }
         public void remove_HistorySearch ( __DocCrossRefs_HistorySearchEventHandler Delegate ) {
            lock ( this ) {
               // The count covers sinks for every event, not only HistorySearch ones.
               int cEventSinkHelpers = ( this.m_aEventSinkHelpers == null ) ? 0 : this.m_aEventSinkHelpers.Count;
               for ( int i = 0; i < cEventSinkHelpers; i ++ ) {
                  __DocCrossRefs_SinkHelper aSh = ( __DocCrossRefs_SinkHelper ) this.m_aEventSinkHelpers [ i ];
                  // Sinks made for other events have a null HistorySearch field and are skipped
                  // here.
                  if ( aSh.m_HistorySearchDelegate != null &&
                        aSh.m_HistorySearchDelegate.Equals ( Delegate ) ) {
                     this.m_aEventSinkHelpers.RemoveAt ( i );
                     this.m_ConnectionPoint.Unadvise ( aSh.m_dwCookie );
                     // With one HistorySearch sink and one ClearAll sink, the count is 2 when
                     // HistorySearch is removed, so the connection stays open for ClearAll.
                     if ( cEventSinkHelpers <= 1 ) {
                        this.m_ConnectionPoint = null;
                        this.m_aEventSinkHelpers = null;
                     }
                     break;
                  }
               }
            }
         }
         /// <summary>
         /// The same pattern as add_HistorySearch, storing the handler in the ClearAll field.
         /// </summary>
         public void add_ClearAll ( __DocCrossRefs_ClearAllEventHandler Delegate ) {
            lock ( this ) {
               if ( this.m_ConnectionPoint == null ) {
                  this.Init ( );
               }
               __DocCrossRefs_SinkHelper aSh = new __DocCrossRefs_SinkHelper ( );
               int dwCookie = 0;
               m_ConnectionPoint.Advise ( aSh, out dwCookie );
               aSh.m_dwCookie = dwCookie;
               aSh.m_ClearAllDelegate = Delegate;
               this.m_aEventSinkHelpers.Add ( aSh );
            }
         }
         public void remove_ClearAll ( __DocCrossRefs_ClearAllEventHandler Delegate ) {
            lock ( this ) {
               int cEventSinkHelpers = ( this.m_aEventSinkHelpers == null ) ? 0 : this.m_aEventSinkHelpers.Count;
               for ( int i = 0; i < cEventSinkHelpers; i ++ ) {
                  __DocCrossRefs_SinkHelper aSh = ( __DocCrossRefs_SinkHelper ) this.m_aEventSinkHelpers [ i ];
                  // Matches only sinks whose ClearAll handler equals the argument.
                  if ( aSh.m_ClearAllDelegate != null &&
                        aSh.m_ClearAllDelegate.Equals ( Delegate ) ) {
                     this.m_aEventSinkHelpers.RemoveAt ( i );
                     this.m_ConnectionPoint.Unadvise ( aSh.m_dwCookie );
                     // The connection point is dropped only if this was the last sink of any
                     // event.
                     if ( cEventSinkHelpers <= 1 ) {
                        this.m_ConnectionPoint = null;
                        this.m_aEventSinkHelpers = null;
                     }
                     break;
                  }
               }
            }
         }
         /// <summary>
         /// A new connection for an ExpandAll subscriber.
         /// </summary>
         public void add_ExpandAll ( __DocCrossRefs_ExpandAllEventHandler Delegate ) {
            lock ( this ) {
               if ( this.m_ConnectionPoint == null ) {
                  this.Init ( );
               }
               __DocCrossRefs_SinkHelper aSh = new __DocCrossRefs_SinkHelper ( );
               int dwCookie = 0;
               m_ConnectionPoint.Advise ( aSh, out dwCookie );
               aSh.m_dwCookie = dwCookie;
               aSh.m_ExpandAllDelegate = Delegate;
               this.m_aEventSinkHelpers.Add ( aSh );
            }
         }
         public void remove_ExpandAll ( __DocCrossRefs_ExpandAllEventHandler Delegate ) {
            lock ( this ) {
               int cEventSinkHelpers = ( this.m_aEventSinkHelpers == null ) ? 0 : this.m_aEventSinkHelpers.Count;
               for ( int i = 0; i < cEventSinkHelpers; i ++ ) {
                  __DocCrossRefs_SinkHelper aSh = ( __DocCrossRefs_SinkHelper ) this.m_aEventSinkHelpers [ i ];
                  // Sinks that belong to other events fail this test because their ExpandAll field
                  // is null.
                  if ( aSh.m_ExpandAllDelegate != null &&
                        aSh.m_ExpandAllDelegate.Equals ( Delegate ) ) {
                     this.m_aEventSinkHelpers.RemoveAt ( i );
                     this.m_ConnectionPoint.Unadvise ( aSh.m_dwCookie );
                     if ( cEventSinkHelpers <= 1 ) {
                        this.m_ConnectionPoint = null;
                        this.m_aEventSinkHelpers = null;
                     }
                     break;
                  }
               }
            }
         }
         /// <summary>
         /// A new connection for a CollapseAll subscriber.
         /// </summary>
         public void add_CollapseAll ( __DocCrossRefs_CollapseAllEventHandler Delegate ) {
            lock ( this ) {
               if ( this.m_ConnectionPoint == null ) {
                  this.Init ( );
               }
               __DocCrossRefs_SinkHelper aSh = new __DocCrossRefs_SinkHelper ( );
               int dwCookie = 0;
               m_ConnectionPoint.Advise ( aSh, out dwCookie );
               aSh.m_dwCookie = dwCookie;
               aSh.m_CollapseAllDelegate = Delegate;
               this.m_aEventSinkHelpers.Add ( aSh );
            }
         }
         public void remove_CollapseAll ( __DocCrossRefs_CollapseAllEventHandler Delegate ) {
            lock ( this ) {
               int cEventSinkHelpers = ( this.m_aEventSinkHelpers == null ) ? 0 : this.m_aEventSinkHelpers.Count;
               for ( int i = 0; i < cEventSinkHelpers; i ++ ) {
                  __DocCrossRefs_SinkHelper aSh = ( __DocCrossRefs_SinkHelper ) this.m_aEventSinkHelpers [ i ];
                  if ( aSh.m_CollapseAllDelegate != null &&
                        aSh.m_CollapseAllDelegate.Equals ( Delegate ) ) {
                     this.m_aEventSinkHelpers.RemoveAt ( i );
                     this.m_ConnectionPoint.Unadvise ( aSh.m_dwCookie );
                     // Since the count was taken before removal, one means the shared list is now
                     // empty.
                     if ( cEventSinkHelpers <= 1 ) {
                        this.m_ConnectionPoint = null;
                        this.m_aEventSinkHelpers = null;
                     }
                     break;
                  }
               }
            }
         }
         /// <summary>
         /// A new connection for a Refresh subscriber.
         /// </summary>
         public void add_Refresh ( __DocCrossRefs_RefreshEventHandler Delegate ) {
            lock ( this ) {
               if ( this.m_ConnectionPoint == null ) {
                  this.Init ( );
               }
               __DocCrossRefs_SinkHelper aSh = new __DocCrossRefs_SinkHelper ( );
               int dwCookie = 0;
               m_ConnectionPoint.Advise ( aSh, out dwCookie );
               aSh.m_dwCookie = dwCookie;
               aSh.m_RefreshDelegate = Delegate;
               this.m_aEventSinkHelpers.Add ( aSh );
            }
         }
         public void remove_Refresh ( __DocCrossRefs_RefreshEventHandler Delegate ) {
            lock ( this ) {
               int cEventSinkHelpers = ( this.m_aEventSinkHelpers == null ) ? 0 : this.m_aEventSinkHelpers.Count;
               for ( int i = 0; i < cEventSinkHelpers; i ++ ) {
                  __DocCrossRefs_SinkHelper aSh = ( __DocCrossRefs_SinkHelper ) this.m_aEventSinkHelpers [ i ];
                  if ( aSh.m_RefreshDelegate != null &&
                        aSh.m_RefreshDelegate.Equals ( Delegate ) ) {
                     // The sink is removed from the list and then unadvised with its own cookie.
                     this.m_aEventSinkHelpers.RemoveAt ( i );
                     this.m_ConnectionPoint.Unadvise ( aSh.m_dwCookie );
                     if ( cEventSinkHelpers <= 1 ) {
                        this.m_ConnectionPoint = null;
                        this.m_aEventSinkHelpers = null;
                     }
                     break;
                  }
               }
            }
         }
         /// <summary>
         /// A new connection for a NewFind subscriber.
         /// </summary>
         public void add_NewFind ( __DocCrossRefs_NewFindEventHandler Delegate ) {
            lock ( this ) {
               if ( this.m_ConnectionPoint == null ) {
                  this.Init ( );
               }
               __DocCrossRefs_SinkHelper aSh = new __DocCrossRefs_SinkHelper ( );
               int dwCookie = 0;
               m_ConnectionPoint.Advise ( aSh, out dwCookie );
               aSh.m_dwCookie = dwCookie;
               aSh.m_NewFindDelegate = Delegate;
               this.m_aEventSinkHelpers.Add ( aSh );
            }
         }
         public void remove_NewFind ( __DocCrossRefs_NewFindEventHandler Delegate ) {
            lock ( this ) {
               int cEventSinkHelpers = ( this.m_aEventSinkHelpers == null ) ? 0 : this.m_aEventSinkHelpers.Count;
               for ( int i = 0; i < cEventSinkHelpers; i ++ ) {
                  __DocCrossRefs_SinkHelper aSh = ( __DocCrossRefs_SinkHelper ) this.m_aEventSinkHelpers [ i ];
                  if ( aSh.m_NewFindDelegate != null &&
                        aSh.m_NewFindDelegate.Equals ( Delegate ) ) {
                     this.m_aEventSinkHelpers.RemoveAt ( i );
                     this.m_ConnectionPoint.Unadvise ( aSh.m_dwCookie );
                     if ( cEventSinkHelpers <= 1 ) {
                        this.m_ConnectionPoint = null;
                        this.m_aEventSinkHelpers = null;
                     }
                     // Only one matching NewFind sink is removed per call.
                     break;
                  }
               }
            }
         }
         /// <summary>
         /// A new connection for a FindSelectInCode subscriber.
         /// </summary>
         public void add_FindSelectInCode ( __DocCrossRefs_FindSelectInCodeEventHandler Delegate ) {
            lock ( this ) {
               if ( this.m_ConnectionPoint == null ) {
                  this.Init ( );
               }
               __DocCrossRefs_SinkHelper aSh = new __DocCrossRefs_SinkHelper ( );
               int dwCookie = 0;
               m_ConnectionPoint.Advise ( aSh, out dwCookie );
               aSh.m_dwCookie = dwCookie;
               aSh.m_FindSelectInCodeDelegate = Delegate;
               this.m_aEventSinkHelpers.Add ( aSh );
            }
         }
         public void remove_FindSelectInCode ( __DocCrossRefs_FindSelectInCodeEventHandler Delegate ) {
            lock ( this ) {
               int cEventSinkHelpers = ( this.m_aEventSinkHelpers == null ) ? 0 : this.m_aEventSinkHelpers.Count;
               for ( int i = 0; i < cEventSinkHelpers; i ++ ) {
                  __DocCrossRefs_SinkHelper aSh = ( __DocCrossRefs_SinkHelper ) this.m_aEventSinkHelpers [ i ];
                  if ( aSh.m_FindSelectInCodeDelegate != null &&
                        aSh.m_FindSelectInCodeDelegate.Equals ( Delegate ) ) {
                     this.m_aEventSinkHelpers.RemoveAt ( i );
                     this.m_ConnectionPoint.Unadvise ( aSh.m_dwCookie );
                     // Clears both fields only when no sinks of any event remain, so the next add
                     // calls Init again.
                     if ( cEventSinkHelpers <= 1 ) {
                        this.m_ConnectionPoint = null;
                        this.m_aEventSinkHelpers = null;
                     }
                     break;
                  }
               }
            }
         }
         /// <summary>
         /// A new connection for a FindNewAsked subscriber.
         /// </summary>
         public void add_FindNewAsked ( __DocCrossRefs_FindNewAskedEventHandler Delegate ) {
            lock ( this ) {
               if ( this.m_ConnectionPoint == null ) {
                  this.Init ( );
               }
               __DocCrossRefs_SinkHelper aSh = new __DocCrossRefs_SinkHelper ( );
               int dwCookie = 0;
               m_ConnectionPoint.Advise ( aSh, out dwCookie );
               aSh.m_dwCookie = dwCookie;
               aSh.m_FindNewAskedDelegate = Delegate;
               this.m_aEventSinkHelpers.Add ( aSh );
            }
         }
         public void remove_FindNewAsked ( __DocCrossRefs_FindNewAskedEventHandler Delegate ) {
            lock ( this ) {
               int cEventSinkHelpers = ( this.m_aEventSinkHelpers == null ) ? 0 : this.m_aEventSinkHelpers.Count;
               for ( int i = 0; i < cEventSinkHelpers; i ++ ) {
                  __DocCrossRefs_SinkHelper aSh = ( __DocCrossRefs_SinkHelper ) this.m_aEventSinkHelpers [ i ];
                  // Skips sinks created for other events, whose FindNewAsked field is null.
                  if ( aSh.m_FindNewAskedDelegate != null &&
                        aSh.m_FindNewAskedDelegate.Equals ( Delegate ) ) {
                     this.m_aEventSinkHelpers.RemoveAt ( i );
                     this.m_ConnectionPoint.Unadvise ( aSh.m_dwCookie );
                     if ( cEventSinkHelpers <= 1 ) {
                        this.m_ConnectionPoint = null;
                        this.m_aEventSinkHelpers = null;
                     }
                     break;
                  }
               }
            }
         }
         /// <summary>
         /// A new connection for a FindMenuPopupAsked subscriber, using the five-argument handler
         /// type.
         /// </summary>
         public void add_FindMenuPopupAsked ( __DocCrossRefs_FindMenuPopupAskedEventHandler Delegate ) {
            lock ( this ) {
               if ( this.m_ConnectionPoint == null ) {
                  this.Init ( );
               }
               __DocCrossRefs_SinkHelper aSh = new __DocCrossRefs_SinkHelper ( );
               int dwCookie = 0;
               m_ConnectionPoint.Advise ( aSh, out dwCookie );
               aSh.m_dwCookie = dwCookie;
               aSh.m_FindMenuPopupAskedDelegate = Delegate;
               this.m_aEventSinkHelpers.Add ( aSh );
            }
         }
         public void remove_FindMenuPopupAsked ( __DocCrossRefs_FindMenuPopupAskedEventHandler Delegate ) {
            lock ( this ) {
               int cEventSinkHelpers = ( this.m_aEventSinkHelpers == null ) ? 0 : this.m_aEventSinkHelpers.Count;
               for ( int i = 0; i < cEventSinkHelpers; i ++ ) {
                  __DocCrossRefs_SinkHelper aSh = ( __DocCrossRefs_SinkHelper ) this.m_aEventSinkHelpers [ i ];
                  if ( aSh.m_FindMenuPopupAskedDelegate != null &&
                        aSh.m_FindMenuPopupAskedDelegate.Equals ( Delegate ) ) {
                     this.m_aEventSinkHelpers.RemoveAt ( i );
                     // The cookie stored at add time identifies which connection to release.
                     this.m_ConnectionPoint.Unadvise ( aSh.m_dwCookie );
                     if ( cEventSinkHelpers <= 1 ) {
                        this.m_ConnectionPoint = null;
                        this.m_aEventSinkHelpers = null;
                     }
                     break;
                  }
               }
            }
         }

         /// <summary>
         /// Connects no event here; the first add of any of the nine events looks up the connection
         /// point.
         /// </summary>
         public __DocCrossRefs_EventProvider ( object pUnk ) : base ( ) {
            this.m_ConnectionPointContainer = ( UCOMIConnectionPointContainer )pUnk;
         }

         // IDisposable.Dispose()
         // Basically redirects to Object.Finalize()
         public void Dispose ( ) {
            Finalize();
            // Prevents a second finalization once Dispose has run the cleanup.
            System.GC.SuppressFinalize ( this );
         }

      }
}
