/*
 * Turns the COM connection-point events of a CBrowser object into the two .NET events of
 * __CBrowser_Event. The constructor only stores the connection-point container; the first handler
 * added runs Init, which finds the connection point and creates the sink list. Each added handler
 * gets its own __CBrowser_SinkHelper registered through Advise, and the returned cookie stays on
 * that sink so removing the handler can Unadvise exactly it. When the last sink is removed the
 * connection point is released and both fields are nulled, so a later add looks it up again. All
 * add and remove calls lock on the instance.
 */
namespace ObvaVo;
using GridEX20;

using System;
using System.Runtime.InteropServices;
using System.Collections;
using System.Runtime.InteropServices.ComTypes;
using System.Threading;
/// <summary>
/// COM event to .NET event wrapper for LorveRa.CBrowser.
/// </summary>
 internal sealed partial class __CBrowser_EventProvider: __CBrowser_Event ,IDisposable
{
   /// <summary>
   /// One sink per added handler, shared by both events; null before the first add and again after
   /// the last remove.
   /// </summary>
   private ArrayList m_aEventSinkHelpers;

   private IConnectionPoint m_ConnectionPoint;

   private IConnectionPointContainer m_ConnectionPointContainer;

	/// <summary>
	/// Looks up the connection point for the event interface whose IID is built from the 16-byte
	/// array, then starts an empty sink list. The add methods call it only while m_ConnectionPoint
	/// is null and while holding the lock.
	/// </summary>
	private void Init()
    {
		IConnectionPoint tmpConnectionPoint = null;
		Guid tmpIID = new Guid(new byte[] { 137, 156, 196, 231, 21, 209, 223, 69, 147, 103, 109, 95, 62, 60, 35, 8 });
		m_ConnectionPointContainer.FindConnectionPoint(ref tmpIID, out tmpConnectionPoint);
		this.m_ConnectionPoint = (IConnectionPoint)tmpConnectionPoint;
		this.m_aEventSinkHelpers = new ArrayList();
	}
   public  void add_FindMenuPopupAsked(__CBrowser_FindMenuPopupAskedEventHandler handler)
   {
      __CBrowser_SinkHelper tmpSink = null;
      Monitor.Enter(this);
      try
      {
         if(this.m_ConnectionPoint == null)
         {
            Init();
         }
         tmpSink = new __CBrowser_SinkHelper();
         Int32 tmpCookie = 0;
         // Advise registers the sink before its delegate is set; an event arriving in that gap
         // reaches a null delegate and the sink skips it. If Advise throws, the sink never enters
         // the list and finally still releases the lock.
         this.m_ConnectionPoint.Advise(tmpSink, out tmpCookie);
         tmpSink.m_dwCookie = tmpCookie;
         tmpSink.m_FindMenuPopupAskedDelegate = handler;
         this.m_aEventSinkHelpers.Add(tmpSink);
      }
      finally
      {
         Monitor.Exit(this);
      }
   }

   public  void remove_FindMenuPopupAsked(__CBrowser_FindMenuPopupAskedEventHandler handler)
   {
      Monitor.Enter(this);
      try
      {
         if(this.m_aEventSinkHelpers != null)
         {
         	// Count is read before RemoveAt, so a count of 1 means the list is now empty and the
         	// teardown below runs. Only the first matching sink is removed, so a handler added
         	// twice needs two removes, and the break ends the loop before shifted indices are
         	// read.
         	Int32 tmpCount = this.m_aEventSinkHelpers.Count;
         	for (Int32 i = 0;i < tmpCount;i++)
         	{
               __CBrowser_SinkHelper tmpSink = (__CBrowser_SinkHelper)this.m_aEventSinkHelpers[i];
               if(tmpSink.m_FindMenuPopupAskedDelegate != null && tmpSink.m_FindMenuPopupAskedDelegate.Equals(handler))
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

   public  void add_SelectInCode(__CBrowser_SelectInCodeEventHandler handler)
   {
      __CBrowser_SinkHelper tmpSink = null;
      Monitor.Enter(this);
      try
      {
         if(this.m_ConnectionPoint == null)
         {
            Init();
         }
         tmpSink = new __CBrowser_SinkHelper();
         Int32 tmpCookie = 0;
         this.m_ConnectionPoint.Advise(tmpSink, out tmpCookie);
         tmpSink.m_dwCookie = tmpCookie;
         tmpSink.m_SelectInCodeDelegate = handler;
         this.m_aEventSinkHelpers.Add(tmpSink);
      }
      finally
      {
         Monitor.Exit(this);
      }
   }

   public  void remove_SelectInCode(__CBrowser_SelectInCodeEventHandler handler)
   {
      Monitor.Enter(this);
      try
      {
         if(this.m_aEventSinkHelpers != null)
         {
         	Int32 tmpCount = this.m_aEventSinkHelpers.Count;
         	for (Int32 i = 0;i < tmpCount;i++)
         	{
               __CBrowser_SinkHelper tmpSink = (__CBrowser_SinkHelper)this.m_aEventSinkHelpers[i];
               if(tmpSink.m_SelectInCodeDelegate != null && tmpSink.m_SelectInCodeDelegate.Equals(handler))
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

   public  __CBrowser_EventProvider(Object connectionPointContainer)
   {
      m_ConnectionPointContainer = (IConnectionPointContainer)connectionPointContainer;
   }

   public void Dispose()
   {
      Finalize();
      GC.SuppressFinalize(this);
   }

   event __CBrowser_FindMenuPopupAskedEventHandler __CBrowser_Event.FindMenuPopupAsked
   {
      add { add_FindMenuPopupAsked(value); }
      remove { remove_FindMenuPopupAsked(value); }
   }

   event __CBrowser_SelectInCodeEventHandler __CBrowser_Event.SelectInCode
   {
      add { add_SelectInCode(value); }
      remove { remove_SelectInCode(value); }
   }
}
