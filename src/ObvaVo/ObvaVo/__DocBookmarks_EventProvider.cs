/*
 * Turns the COM connection-point events of a DocBookmarks object into the nine .NET events of
 * __DocBookmarks_Event, using one pattern for every event. Each added handler gets its own
 * __DocBookmarks_SinkHelper with only that event's delegate set, registered through Advise on a
 * single connection point shared by all events, and the cookie is stored on the sink. Removing a
 * handler finds its sink by delegate equality, unadvises it, and after the last sink of any event
 * releases the connection point, so the next add looks it up again through Init. Every add and
 * remove runs under a lock on the instance.
 */
namespace ObvaVo;
using GridEX20;

using System;
using System.Runtime.InteropServices;
using System.Collections;
using System.Runtime.InteropServices.ComTypes;
using System.Threading;
/// <summary>
/// COM event to .NET event wrapper for LorveRa.DocBookmarks.
/// </summary>
 internal sealed partial class __DocBookmarks_EventProvider: __DocBookmarks_Event ,IDisposable
{
   /// <summary>
   /// Holds the sinks of all nine events in one list, so its Count decides when teardown happens;
   /// null before the first add and after the last remove.
   /// </summary>
   private ArrayList m_aEventSinkHelpers;

   /// <summary>
   /// Shared by all events; null means not yet looked up or already released.
   /// </summary>
   private IConnectionPoint m_ConnectionPoint;

   /// <summary>
   /// Set once by the constructor and never cleared, so Init can find the connection point again
   /// after a teardown.
   /// </summary>
   private IConnectionPointContainer m_ConnectionPointContainer;

	/// <summary>
	/// Finds the connection point for the event interface whose IID is built from the 16-byte
	/// array, and replaces the sink list with an empty one. The add methods call it only while
	/// m_ConnectionPoint is null and while holding the lock.
	/// </summary>
	private void Init()
    {
		IConnectionPoint tmpConnectionPoint = null;
		Guid tmpIID = new Guid(new byte[] { 232, 152, 202, 4, 122, 40, 167, 73, 175, 50, 110, 35, 130, 193, 190, 204 });
		// If FindConnectionPoint throws, neither field changes and the exception leaves the
		// calling add method after its finally releases the lock.
		m_ConnectionPointContainer.FindConnectionPoint(ref tmpIID, out tmpConnectionPoint);
		this.m_ConnectionPoint = (IConnectionPoint)tmpConnectionPoint;
		this.m_aEventSinkHelpers = new ArrayList();
	}
   public  void add_FindMenuPopupAsked(__DocBookmarks_FindMenuPopupAskedEventHandler handler)
   {
      __DocBookmarks_SinkHelper tmpSink = null;
      // Locks on this instance, so adds and removes for every event on one provider run one at a
      // time; any other code that locks the same object also waits here.
      Monitor.Enter(this);
      try
      {
         // Setup is lazy: there is no connection point until the first handler of any event is
         // added, and none again after the last one is removed.
         if(this.m_ConnectionPoint == null)
         {
            Init();
         }
         tmpSink = new __DocBookmarks_SinkHelper();
         Int32 tmpCookie = 0;
         // Each handler gets a new sink and a new Advise call, so adding the same handler twice
         // creates two separate subscriptions with separate cookies.
         this.m_ConnectionPoint.Advise(tmpSink, out tmpCookie);
         // The cookie stays on the sink because Unadvise needs it to cancel exactly this
         // subscription.
         tmpSink.m_dwCookie = tmpCookie;
         tmpSink.m_FindMenuPopupAskedDelegate = handler;
         this.m_aEventSinkHelpers.Add(tmpSink);
      }
      finally
      {
         Monitor.Exit(this);
      }
   }

   public  void remove_FindMenuPopupAsked(__DocBookmarks_FindMenuPopupAskedEventHandler handler)
   {
      Monitor.Enter(this);
      try
      {
         // Nothing happens if no handler has been added yet, if the last one was already removed,
         // or if no sink matches.
         if(this.m_aEventSinkHelpers != null)
         {
         	// Count is read once before any removal. Example: with sinks [A, B], removing A
         	// matches at i = 0 with tmpCount 2, so only A's cookie is unadvised and the connection
         	// point stays open for B.
         	Int32 tmpCount = this.m_aEventSinkHelpers.Count;
         	for (Int32 i = 0;i < tmpCount;i++)
         	{
               __DocBookmarks_SinkHelper tmpSink = (__DocBookmarks_SinkHelper)this.m_aEventSinkHelpers[i];
               // Delegate Equals compares target and method, so a new delegate for the same method
               // on the same object still matches. The null test skips sinks made for other
               // events, whose field for this event stays null.
               if(tmpSink.m_FindMenuPopupAskedDelegate != null && tmpSink.m_FindMenuPopupAskedDelegate.Equals(handler))
               {
                  this.m_aEventSinkHelpers.RemoveAt(i);
                  this.m_ConnectionPoint.Unadvise(tmpSink.m_dwCookie);
                  if(tmpCount <= 1)
                  {
                     // Releasing the wrapper and nulling both fields puts the provider back in its
                     // unsubscribed state; only m_ConnectionPointContainer is kept for the next
                     // Init.
                     Marshal.ReleaseComObject(this.m_ConnectionPoint);
                     this.m_ConnectionPoint = null;
                     this.m_aEventSinkHelpers = null;
                  }
                  // Stops after one match, so later duplicates of the handler stay subscribed, and
                  // the loop never reads an index that RemoveAt has shifted.
                  break;
               }
         	}
         }
      }
      finally
      {
         Monitor.Exit(this);
      }
   }

   public  void add_FindNewAsked(__DocBookmarks_FindNewAskedEventHandler handler)
   {
      __DocBookmarks_SinkHelper tmpSink = null;
      Monitor.Enter(this);
      try
      {
         if(this.m_ConnectionPoint == null)
         {
            Init();
         }
         // Only m_FindNewAskedDelegate is set on this sink, so it forwards FindNewAsked calls and
         // ignores the other eight events.
         tmpSink = new __DocBookmarks_SinkHelper();
         Int32 tmpCookie = 0;
         this.m_ConnectionPoint.Advise(tmpSink, out tmpCookie);
         tmpSink.m_dwCookie = tmpCookie;
         tmpSink.m_FindNewAskedDelegate = handler;
         this.m_aEventSinkHelpers.Add(tmpSink);
      }
      finally
      {
         Monitor.Exit(this);
      }
   }

   public  void remove_FindNewAsked(__DocBookmarks_FindNewAskedEventHandler handler)
   {
      Monitor.Enter(this);
      try
      {
         if(this.m_aEventSinkHelpers != null)
         {
         	Int32 tmpCount = this.m_aEventSinkHelpers.Count;
         	for (Int32 i = 0;i < tmpCount;i++)
         	{
               __DocBookmarks_SinkHelper tmpSink = (__DocBookmarks_SinkHelper)this.m_aEventSinkHelpers[i];
               if(tmpSink.m_FindNewAskedDelegate != null && tmpSink.m_FindNewAskedDelegate.Equals(handler))
               {
                  this.m_aEventSinkHelpers.RemoveAt(i);
                  this.m_ConnectionPoint.Unadvise(tmpSink.m_dwCookie);
                  // Example: after one FindMenuPopupAsked handler and one FindNewAsked handler are
                  // added the list holds two sinks; removing the FindNewAsked handler reads
                  // tmpCount 2, so the connection point stays for the other sink.
                  if(tmpCount <= 1)
                  {
                     Marshal.ReleaseComObject(this.m_ConnectionPoint);
                     this.m_ConnectionPoint = null;
                     this.m_aEventSinkHelpers = null;
                  }
                  break;
               }
         	}
         }
      }
      finally
      {
         Monitor.Exit(this);
      }
   }

   public  void add_FindSelectInCode(__DocBookmarks_FindSelectInCodeEventHandler handler)
   {
      __DocBookmarks_SinkHelper tmpSink = null;
      Monitor.Enter(this);
      try
      {
         if(this.m_ConnectionPoint == null)
         {
            Init();
         }
         tmpSink = new __DocBookmarks_SinkHelper();
         Int32 tmpCookie = 0;
         this.m_ConnectionPoint.Advise(tmpSink, out tmpCookie);
         tmpSink.m_dwCookie = tmpCookie;
         tmpSink.m_FindSelectInCodeDelegate = handler;
         this.m_aEventSinkHelpers.Add(tmpSink);
      }
      finally
      {
         Monitor.Exit(this);
      }
   }

   public  void remove_FindSelectInCode(__DocBookmarks_FindSelectInCodeEventHandler handler)
   {
      Monitor.Enter(this);
      try
      {
         if(this.m_aEventSinkHelpers != null)
         {
         	Int32 tmpCount = this.m_aEventSinkHelpers.Count;
         	for (Int32 i = 0;i < tmpCount;i++)
         	{
               __DocBookmarks_SinkHelper tmpSink = (__DocBookmarks_SinkHelper)this.m_aEventSinkHelpers[i];
               if(tmpSink.m_FindSelectInCodeDelegate != null && tmpSink.m_FindSelectInCodeDelegate.Equals(handler))
               {
                  this.m_aEventSinkHelpers.RemoveAt(i);
                  this.m_ConnectionPoint.Unadvise(tmpSink.m_dwCookie);
                  // Teardown depends on the total number of sinks across all events, not on how
                  // many FindSelectInCode handlers remain.
                  if(tmpCount <= 1)
                  {
                     Marshal.ReleaseComObject(this.m_ConnectionPoint);
                     this.m_ConnectionPoint = null;
                     this.m_aEventSinkHelpers = null;
                  }
                  break;
               }
         	}
         }
      }
      finally
      {
         Monitor.Exit(this);
      }
   }

   public  void add_NewFindBmk(__DocBookmarks_NewFindBmkEventHandler handler)
   {
      __DocBookmarks_SinkHelper tmpSink = null;
      Monitor.Enter(this);
      try
      {
         if(this.m_ConnectionPoint == null)
         {
            Init();
         }
         tmpSink = new __DocBookmarks_SinkHelper();
         Int32 tmpCookie = 0;
         // Advise runs before the delegate is assigned; an event raised in between reaches a sink
         // whose delegate is still null, and the sink ignores it.
         this.m_ConnectionPoint.Advise(tmpSink, out tmpCookie);
         tmpSink.m_dwCookie = tmpCookie;
         tmpSink.m_NewFindBmkDelegate = handler;
         // The sink joins the list only after Advise succeeds, so a failed Advise leaves no entry
         // that a later remove would try to unadvise.
         this.m_aEventSinkHelpers.Add(tmpSink);
      }
      finally
      {
         Monitor.Exit(this);
      }
   }

   public  void remove_NewFindBmk(__DocBookmarks_NewFindBmkEventHandler handler)
   {
      Monitor.Enter(this);
      try
      {
         if(this.m_aEventSinkHelpers != null)
         {
         	Int32 tmpCount = this.m_aEventSinkHelpers.Count;
         	for (Int32 i = 0;i < tmpCount;i++)
         	{
               __DocBookmarks_SinkHelper tmpSink = (__DocBookmarks_SinkHelper)this.m_aEventSinkHelpers[i];
               if(tmpSink.m_NewFindBmkDelegate != null && tmpSink.m_NewFindBmkDelegate.Equals(handler))
               {
                  this.m_aEventSinkHelpers.RemoveAt(i);
                  this.m_ConnectionPoint.Unadvise(tmpSink.m_dwCookie);
                  if(tmpCount <= 1)
                  {
                     Marshal.ReleaseComObject(this.m_ConnectionPoint);
                     this.m_ConnectionPoint = null;
                     this.m_aEventSinkHelpers = null;
                  }
                  break;
               }
         	}
         }
      }
      finally
      {
         Monitor.Exit(this);
      }
   }

   public  void add_Refresh(__DocBookmarks_RefreshEventHandler handler)
   {
      __DocBookmarks_SinkHelper tmpSink = null;
      Monitor.Enter(this);
      try
      {
         if(this.m_ConnectionPoint == null)
         {
            Init();
         }
         tmpSink = new __DocBookmarks_SinkHelper();
         Int32 tmpCookie = 0;
         this.m_ConnectionPoint.Advise(tmpSink, out tmpCookie);
         tmpSink.m_dwCookie = tmpCookie;
         tmpSink.m_RefreshDelegate = handler;
         this.m_aEventSinkHelpers.Add(tmpSink);
      }
      finally
      {
         Monitor.Exit(this);
      }
   }

   public  void remove_Refresh(__DocBookmarks_RefreshEventHandler handler)
   {
      Monitor.Enter(this);
      try
      {
         if(this.m_aEventSinkHelpers != null)
         {
         	Int32 tmpCount = this.m_aEventSinkHelpers.Count;
         	for (Int32 i = 0;i < tmpCount;i++)
         	{
               __DocBookmarks_SinkHelper tmpSink = (__DocBookmarks_SinkHelper)this.m_aEventSinkHelpers[i];
               if(tmpSink.m_RefreshDelegate != null && tmpSink.m_RefreshDelegate.Equals(handler))
               {
                  this.m_aEventSinkHelpers.RemoveAt(i);
                  this.m_ConnectionPoint.Unadvise(tmpSink.m_dwCookie);
                  // Example: with a single Refresh sink and nothing else subscribed, tmpCount is
                  // 1, so this remove also releases the connection point and clears the list; the
                  // next add of any event runs Init again.
                  if(tmpCount <= 1)
                  {
                     Marshal.ReleaseComObject(this.m_ConnectionPoint);
                     this.m_ConnectionPoint = null;
                     this.m_aEventSinkHelpers = null;
                  }
                  break;
               }
         	}
         }
      }
      finally
      {
         Monitor.Exit(this);
      }
   }

   public  void add_CollapseAll(__DocBookmarks_CollapseAllEventHandler handler)
   {
      __DocBookmarks_SinkHelper tmpSink = null;
      Monitor.Enter(this);
      try
      {
         // Only m_ConnectionPoint is tested here, but Init also creates m_aEventSinkHelpers, which
         // the Add call below needs.
         if(this.m_ConnectionPoint == null)
         {
            Init();
         }
         tmpSink = new __DocBookmarks_SinkHelper();
         Int32 tmpCookie = 0;
         this.m_ConnectionPoint.Advise(tmpSink, out tmpCookie);
         tmpSink.m_dwCookie = tmpCookie;
         tmpSink.m_CollapseAllDelegate = handler;
         this.m_aEventSinkHelpers.Add(tmpSink);
      }
      finally
      {
         Monitor.Exit(this);
      }
   }

   public  void remove_CollapseAll(__DocBookmarks_CollapseAllEventHandler handler)
   {
      Monitor.Enter(this);
      try
      {
         if(this.m_aEventSinkHelpers != null)
         {
         	Int32 tmpCount = this.m_aEventSinkHelpers.Count;
         	for (Int32 i = 0;i < tmpCount;i++)
         	{
               __DocBookmarks_SinkHelper tmpSink = (__DocBookmarks_SinkHelper)this.m_aEventSinkHelpers[i];
               // Only the first sink whose CollapseAll delegate equals the handler is removed; a
               // handler added twice keeps its second subscription.
               if(tmpSink.m_CollapseAllDelegate != null && tmpSink.m_CollapseAllDelegate.Equals(handler))
               {
                  this.m_aEventSinkHelpers.RemoveAt(i);
                  this.m_ConnectionPoint.Unadvise(tmpSink.m_dwCookie);
                  if(tmpCount <= 1)
                  {
                     Marshal.ReleaseComObject(this.m_ConnectionPoint);
                     this.m_ConnectionPoint = null;
                     this.m_aEventSinkHelpers = null;
                  }
                  break;
               }
         	}
         }
      }
      finally
      {
         Monitor.Exit(this);
      }
   }

   public  void add_ExpandAll(__DocBookmarks_ExpandAllEventHandler handler)
   {
      __DocBookmarks_SinkHelper tmpSink = null;
      Monitor.Enter(this);
      try
      {
         if(this.m_ConnectionPoint == null)
         {
            Init();
         }
         tmpSink = new __DocBookmarks_SinkHelper();
         Int32 tmpCookie = 0;
         this.m_ConnectionPoint.Advise(tmpSink, out tmpCookie);
         tmpSink.m_dwCookie = tmpCookie;
         tmpSink.m_ExpandAllDelegate = handler;
         this.m_aEventSinkHelpers.Add(tmpSink);
      }
      finally
      {
         Monitor.Exit(this);
      }
   }

   public  void remove_ExpandAll(__DocBookmarks_ExpandAllEventHandler handler)
   {
      Monitor.Enter(this);
      try
      {
         if(this.m_aEventSinkHelpers != null)
         {
         	Int32 tmpCount = this.m_aEventSinkHelpers.Count;
         	for (Int32 i = 0;i < tmpCount;i++)
         	{
               __DocBookmarks_SinkHelper tmpSink = (__DocBookmarks_SinkHelper)this.m_aEventSinkHelpers[i];
               // A handler added only to another event never matches here, because this test reads
               // the ExpandAll field alone.
               if(tmpSink.m_ExpandAllDelegate != null && tmpSink.m_ExpandAllDelegate.Equals(handler))
               {
                  this.m_aEventSinkHelpers.RemoveAt(i);
                  this.m_ConnectionPoint.Unadvise(tmpSink.m_dwCookie);
                  if(tmpCount <= 1)
                  {
                     Marshal.ReleaseComObject(this.m_ConnectionPoint);
                     this.m_ConnectionPoint = null;
                     this.m_aEventSinkHelpers = null;
                  }
                  break;
               }
         	}
         }
      }
      finally
      {
         Monitor.Exit(this);
      }
   }

   public  void add_Highlight(__DocBookmarks_HighlightEventHandler handler)
   {
      __DocBookmarks_SinkHelper tmpSink = null;
      Monitor.Enter(this);
      try
      {
         if(this.m_ConnectionPoint == null)
         {
            Init();
         }
         tmpSink = new __DocBookmarks_SinkHelper();
         Int32 tmpCookie = 0;
         this.m_ConnectionPoint.Advise(tmpSink, out tmpCookie);
         tmpSink.m_dwCookie = tmpCookie;
         tmpSink.m_HighlightDelegate = handler;
         this.m_aEventSinkHelpers.Add(tmpSink);
      }
      finally
      {
         Monitor.Exit(this);
      }
   }

   public  void remove_Highlight(__DocBookmarks_HighlightEventHandler handler)
   {
      Monitor.Enter(this);
      try
      {
         if(this.m_aEventSinkHelpers != null)
         {
         	Int32 tmpCount = this.m_aEventSinkHelpers.Count;
         	for (Int32 i = 0;i < tmpCount;i++)
         	{
               __DocBookmarks_SinkHelper tmpSink = (__DocBookmarks_SinkHelper)this.m_aEventSinkHelpers[i];
               // Removing a Highlight handler that was never added leaves the list and connection
               // point unchanged.
               if(tmpSink.m_HighlightDelegate != null && tmpSink.m_HighlightDelegate.Equals(handler))
               {
                  this.m_aEventSinkHelpers.RemoveAt(i);
                  this.m_ConnectionPoint.Unadvise(tmpSink.m_dwCookie);
                  if(tmpCount <= 1)
                  {
                     Marshal.ReleaseComObject(this.m_ConnectionPoint);
                     this.m_ConnectionPoint = null;
                     this.m_aEventSinkHelpers = null;
                  }
                  break;
               }
         	}
         }
      }
      finally
      {
         Monitor.Exit(this);
      }
   }

   public  void add_ClearAll(__DocBookmarks_ClearAllEventHandler handler)
   {
      __DocBookmarks_SinkHelper tmpSink = null;
      Monitor.Enter(this);
      try
      {
         if(this.m_ConnectionPoint == null)
         {
            Init();
         }
         tmpSink = new __DocBookmarks_SinkHelper();
         Int32 tmpCookie = 0;
         this.m_ConnectionPoint.Advise(tmpSink, out tmpCookie);
         tmpSink.m_dwCookie = tmpCookie;
         tmpSink.m_ClearAllDelegate = handler;
         this.m_aEventSinkHelpers.Add(tmpSink);
      }
      finally
      {
         Monitor.Exit(this);
      }
   }

   public  void remove_ClearAll(__DocBookmarks_ClearAllEventHandler handler)
   {
      Monitor.Enter(this);
      try
      {
         if(this.m_aEventSinkHelpers != null)
         {
         	Int32 tmpCount = this.m_aEventSinkHelpers.Count;
         	for (Int32 i = 0;i < tmpCount;i++)
         	{
               __DocBookmarks_SinkHelper tmpSink = (__DocBookmarks_SinkHelper)this.m_aEventSinkHelpers[i];
               // Once this match runs, its cookie is unadvised, so the COM source stops calling
               // this sink's ClearAll.
               if(tmpSink.m_ClearAllDelegate != null && tmpSink.m_ClearAllDelegate.Equals(handler))
               {
                  this.m_aEventSinkHelpers.RemoveAt(i);
                  this.m_ConnectionPoint.Unadvise(tmpSink.m_dwCookie);
                  if(tmpCount <= 1)
                  {
                     Marshal.ReleaseComObject(this.m_ConnectionPoint);
                     this.m_ConnectionPoint = null;
                     this.m_aEventSinkHelpers = null;
                  }
                  break;
               }
         	}
         }
      }
      finally
      {
         Monitor.Exit(this);
      }
   }

   /// <summary>
   /// Only casts and stores the container; no connection point is requested until a handler is
   /// added. The cast throws InvalidCastException if the object does not implement
   /// IConnectionPointContainer.
   /// </summary>
   public  __DocBookmarks_EventProvider(Object connectionPointContainer)
   {
      m_ConnectionPointContainer = (IConnectionPointContainer)connectionPointContainer;
   }

   public void Dispose()
   {
      // Calls Finalize directly, then GC.SuppressFinalize stops the garbage collector from running
      // the finalizer again for this object.
      Finalize();
      GC.SuppressFinalize(this);
   }

   /// <summary>
   /// These explicit interface events send += and -= on a __DocBookmarks_Event reference through
   /// the add_ and remove_ methods, so those subscriptions also take the lock and get their own
   /// sinks.
   /// </summary>
   event __DocBookmarks_FindMenuPopupAskedEventHandler __DocBookmarks_Event.FindMenuPopupAsked
   {
      add { add_FindMenuPopupAsked(value); }
      remove { remove_FindMenuPopupAsked(value); }
   }

   event __DocBookmarks_FindNewAskedEventHandler __DocBookmarks_Event.FindNewAsked
   {
      add { add_FindNewAsked(value); }
      remove { remove_FindNewAsked(value); }
   }

   event __DocBookmarks_FindSelectInCodeEventHandler __DocBookmarks_Event.FindSelectInCode
   {
      add { add_FindSelectInCode(value); }
      remove { remove_FindSelectInCode(value); }
   }

   event __DocBookmarks_NewFindBmkEventHandler __DocBookmarks_Event.NewFindBmk
   {
      add { add_NewFindBmk(value); }
      remove { remove_NewFindBmk(value); }
   }

   event __DocBookmarks_RefreshEventHandler __DocBookmarks_Event.Refresh
   {
      add { add_Refresh(value); }
      remove { remove_Refresh(value); }
   }

   event __DocBookmarks_CollapseAllEventHandler __DocBookmarks_Event.CollapseAll
   {
      add { add_CollapseAll(value); }
      remove { remove_CollapseAll(value); }
   }

   event __DocBookmarks_ExpandAllEventHandler __DocBookmarks_Event.ExpandAll
   {
      add { add_ExpandAll(value); }
      remove { remove_ExpandAll(value); }
   }

   event __DocBookmarks_HighlightEventHandler __DocBookmarks_Event.Highlight
   {
      add { add_Highlight(value); }
      remove { remove_Highlight(value); }
   }

   event __DocBookmarks_ClearAllEventHandler __DocBookmarks_Event.ClearAll
   {
      add { add_ClearAll(value); }
      remove { remove_ClearAll(value); }
   }
}
