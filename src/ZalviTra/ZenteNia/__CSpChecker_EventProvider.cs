/*
 * Connects .NET event handlers to a COM object's outgoing event interface through the COM
 * connection-point protocol. The constructor keeps only a weak reference to the object that
 * exposes the connection points. The first add_ call looks up the connection point in Init. Each
 * add_ call then advises one new sink helper per delegate and records it in a single list shared
 * by all events. A remove_ call unadvises the first helper holding an equal delegate, and releases
 * the connection point when that helper was the last one, so the next add_ runs Init again.
 * Dispose and the finalizer both end in Cleanup.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Collections;

namespace ZenteNia
{
  /// <summary>
  /// Supplies events support to a .NET client application for ActiveX controls that support connection points.
  /// </summary>
  [ClassInterface(ClassInterfaceType.None)]
  internal sealed partial class __CSpChecker_EventProvider : __CSpChecker_Event, System.IDisposable
  {
    /// <summary>
    /// Held weakly, with trackResurrection false, so this provider does not keep the COM container
    /// alive; Init reads Target every time it has to find the connection point again.
    /// </summary>
    private System.WeakReference m_wkConnectionPointContainer;
    /// <summary>
    /// One sink helper per successful add_ call, for every event together; null until Init runs,
    /// and null again after the last helper is removed or Cleanup runs.
    /// </summary>
    private System.Collections.ArrayList m_aEventSinkHelpers;
    /// <summary>
    /// Set by Init and nulled when the last helper is removed or Cleanup releases it; the add_
    /// methods test it for null to decide whether Init must run.
    /// </summary>
    private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

    #region IDisposable member
    /// <summary>
    /// Unadvises and releases everything now, then suppresses finalization so the finalizer does
    /// not repeat the work; calling Cleanup twice does nothing the second time because it nulls the
    /// connection point.
    /// </summary>
    public void Dispose()
    {
      Cleanup();
      System.GC.SuppressFinalize(this);
    }
    #endregion

    #region constructor
    /// <summary>
    /// aContainer must implement IConnectionPointContainer, otherwise the cast throws
    /// InvalidCastException here rather than at the first subscription.
    /// </summary>
    public __CSpChecker_EventProvider(object aContainer)
    {
      this.m_wkConnectionPointContainer = new System.WeakReference((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)aContainer,false);
    }
    #endregion

    #region destructor
    /// <summary>
    /// Runs only when Dispose was never called, since Dispose suppresses finalization.
    /// </summary>
    ~__CSpChecker_EventProvider()
    {
      try
      {
        Cleanup();
      }
      catch (System.Exception)
      {
        // The finalizer thread has no caller to report to.
      }
    }

    private void Cleanup()
    {
      __CSpChecker_SinkHelper lEventSinkHelper;
      int lIdx;
      int lCount;
      // A null connection point means nothing is advised, so there is nothing to undo.
      if (m_ConnectionPoint != null)
      {
        if (m_aEventSinkHelpers != null)
        {
          lCount = m_aEventSinkHelpers.Count;

          // Each helper's cookie identifies its own connection, so each one needs its own Unadvise
          // call.
          for (lIdx = 0; lIdx < lCount; lIdx++)
          {
            lEventSinkHelper = (__CSpChecker_SinkHelper)m_aEventSinkHelpers[lIdx];
            m_ConnectionPoint.Unadvise(lEventSinkHelper.m_dwCookie);
          }

          m_aEventSinkHelpers = null;
        }

        // Drops this wrapper's reference to the COM connection point without waiting for garbage
        // collection; nulling the field afterwards lets a later add_ call run Init again.
        Marshal.ReleaseComObject(m_ConnectionPoint);
        m_ConnectionPoint = null;
      }
    }
    #endregion

    #region Add/Remove Event Handler

    #region Add/Remove Event Handler for the event CorrectionEnded
    /// <summary>
    /// Asks the container for the connection point of the outgoing interface identified below and
    /// starts an empty helper list; the add_ methods call it under the lock and only while
    /// m_ConnectionPoint is null.
    /// </summary>
    private void Init()
    {
      System.Runtime.InteropServices.ComTypes.IConnectionPoint pPoint = null;
      // Interface ID passed to FindConnectionPoint; it must match the event interface the sink
      // helper implements.
      System.Guid sidInterface = new System.Guid(0x0B59EFE1, 0x9D52, 0x49E2, 0xBE, 0x7F, 0xB9, 0x5D, 0x85, 0x9B, 0xEB, 0x4B);
      ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)this.m_wkConnectionPointContainer.Target).FindConnectionPoint(ref sidInterface, out pPoint);
      m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)pPoint;
      m_aEventSinkHelpers = new System.Collections.ArrayList();		
    }

    /// <summary>
    /// Each subscription gets its own sink helper and cookie, so adding the same delegate twice
    /// creates two separate connections.
    /// </summary>
    public void add_CorrectionEnded(__CSpChecker_CorrectionEndedEventHandler CorrectionEndedDelegate)
    {
      lock(this)
      {
        // Runs on first use, and again after the last handler of any event was removed.
        if (m_ConnectionPoint == null)
          Init();
        
        __CSpChecker_SinkHelper lNewSinkHelper = new __CSpChecker_SinkHelper();
        int lCookie = 0;
        // Advise hands the helper to the COM object and returns the cookie needed to unadvise it
        // later; if Advise throws, nothing is added to the list.
        m_ConnectionPoint.Advise(lNewSinkHelper, out lCookie);
        lNewSinkHelper.m_dwCookie = lCookie;
        // Only this event's field is set, so remove_CorrectionEnded is the only remove method that
        // can match this helper.
        lNewSinkHelper.m_CorrectionEndedDelegate = CorrectionEndedDelegate;
        m_aEventSinkHelpers.Add(lNewSinkHelper);
      }
    }

    /// <summary>
    /// Removes at most one subscription: the first helper, in add order, whose CorrectionEnded
    /// delegate equals the argument under Delegate.Equals, which compares method and target. A
    /// delegate that is not found is ignored.
    /// </summary>
    public void remove_CorrectionEnded(__CSpChecker_CorrectionEndedEventHandler CorrectionEndedDelegate)
    {
      lock(this)
      {
        if (m_aEventSinkHelpers != null)
        {
          int iMax = m_aEventSinkHelpers.Count;

          for (int i=0;i < iMax;i++)
          {
            __CSpChecker_SinkHelper lEventSinkHelper = (__CSpChecker_SinkHelper)m_aEventSinkHelpers[i];
            // Helpers created for other events have this field null and are skipped.
            if (lEventSinkHelper.m_CorrectionEndedDelegate != null)
            {
              if ((lEventSinkHelper.m_CorrectionEndedDelegate.Equals(CorrectionEndedDelegate)) == true)
              {	
                m_aEventSinkHelpers.RemoveAt(i);
				m_ConnectionPoint.Unadvise(lEventSinkHelper.m_dwCookie);

                // iMax is the count before removal, so 1 means the shared list is now empty.
                // Example: helpers for SpellAction and CorrectionEnded give iMax 2, so removing
                // the CorrectionEnded one keeps the connection point open for SpellAction.
                if (iMax == 1)
                {			
                  Marshal.ReleaseComObject(m_ConnectionPoint);
                  m_ConnectionPoint = null;
                  m_aEventSinkHelpers = null;
                }
                // Stops at the first match; iMax still holds the count from before RemoveAt, so
                // continuing the loop would index past the end.
                break;
              }
            }
          }
        }
      }
    }
    #endregion

    #region Add/Remove Event Handler for the event SpellAction
    /// <summary>
    /// Same steps as add_CorrectionEnded, storing the delegate in the helper's SpellAction field.
    /// </summary>
    public void add_SpellAction(__CSpChecker_SpellActionEventHandler SpellActionDelegate)
    {
      lock(this)
      {
        if (m_ConnectionPoint == null)
          Init();
        
        __CSpChecker_SinkHelper lNewSinkHelper = new __CSpChecker_SinkHelper();
        int lCookie = 0;
        m_ConnectionPoint.Advise(lNewSinkHelper, out lCookie);
        lNewSinkHelper.m_dwCookie = lCookie;
        lNewSinkHelper.m_SpellActionDelegate = SpellActionDelegate;
        m_aEventSinkHelpers.Add(lNewSinkHelper);
      }
    }

    /// <summary>
    /// Same matching as remove_CorrectionEnded, on the SpellAction field; the connection point is
    /// released only when this helper was the last in the list, whatever its event.
    /// </summary>
    public void remove_SpellAction(__CSpChecker_SpellActionEventHandler SpellActionDelegate)
    {
      lock(this)
      {
        if (m_aEventSinkHelpers != null)
        {
          int iMax = m_aEventSinkHelpers.Count;

          for (int i=0;i < iMax;i++)
          {
            __CSpChecker_SinkHelper lEventSinkHelper = (__CSpChecker_SinkHelper)m_aEventSinkHelpers[i];
            if (lEventSinkHelper.m_SpellActionDelegate != null)
            {
              if ((lEventSinkHelper.m_SpellActionDelegate.Equals(SpellActionDelegate)) == true)
              {	
                m_aEventSinkHelpers.RemoveAt(i);
				m_ConnectionPoint.Unadvise(lEventSinkHelper.m_dwCookie);

                if (iMax == 1)
                {			
                  Marshal.ReleaseComObject(m_ConnectionPoint);
                  m_ConnectionPoint = null;
                  m_aEventSinkHelpers = null;
                }
                break;
              }
            }
          }
        }
      }
    }
    #endregion

    #region Add/Remove Event Handler for the event SpellMenuPopupAsked
    /// <summary>
    /// Same steps as add_CorrectionEnded, storing the delegate in the helper's SpellMenuPopupAsked
    /// field.
    /// </summary>
    public void add_SpellMenuPopupAsked(__CSpChecker_SpellMenuPopupAskedEventHandler SpellMenuPopupAskedDelegate)
    {
      lock(this)
      {
        if (m_ConnectionPoint == null)
          Init();
        
        __CSpChecker_SinkHelper lNewSinkHelper = new __CSpChecker_SinkHelper();
        int lCookie = 0;
        m_ConnectionPoint.Advise(lNewSinkHelper, out lCookie);
        lNewSinkHelper.m_dwCookie = lCookie;
        lNewSinkHelper.m_SpellMenuPopupAskedDelegate = SpellMenuPopupAskedDelegate;
        m_aEventSinkHelpers.Add(lNewSinkHelper);
      }
    }

    /// <summary>
    /// Removes the first helper with an equal SpellMenuPopupAsked delegate; the release on iMax 1
    /// follows the same rule as remove_CorrectionEnded.
    /// </summary>
    public void remove_SpellMenuPopupAsked(__CSpChecker_SpellMenuPopupAskedEventHandler SpellMenuPopupAskedDelegate)
    {
      lock(this)
      {
        if (m_aEventSinkHelpers != null)
        {
          int iMax = m_aEventSinkHelpers.Count;

          for (int i=0;i < iMax;i++)
          {
            __CSpChecker_SinkHelper lEventSinkHelper = (__CSpChecker_SinkHelper)m_aEventSinkHelpers[i];
            if (lEventSinkHelper.m_SpellMenuPopupAskedDelegate != null)
            {
              if ((lEventSinkHelper.m_SpellMenuPopupAskedDelegate.Equals(SpellMenuPopupAskedDelegate)) == true)
              {	
                m_aEventSinkHelpers.RemoveAt(i);
				m_ConnectionPoint.Unadvise(lEventSinkHelper.m_dwCookie);

                if (iMax == 1)
                {			
                  Marshal.ReleaseComObject(m_ConnectionPoint);
                  m_ConnectionPoint = null;
                  m_aEventSinkHelpers = null;
                }
                break;
              }
            }
          }
        }
      }
    }
    #endregion

    #region Add/Remove Event Handler for the event SelectInCode
    /// <summary>
    /// Same steps as add_CorrectionEnded, storing the delegate in the helper's SelectInCode field.
    /// </summary>
    public void add_SelectInCode(__CSpChecker_SelectInCodeEventHandler SelectInCodeDelegate)
    {
      lock(this)
      {
        if (m_ConnectionPoint == null)
          Init();
        
        __CSpChecker_SinkHelper lNewSinkHelper = new __CSpChecker_SinkHelper();
        int lCookie = 0;
        m_ConnectionPoint.Advise(lNewSinkHelper, out lCookie);
        lNewSinkHelper.m_dwCookie = lCookie;
        lNewSinkHelper.m_SelectInCodeDelegate = SelectInCodeDelegate;
        m_aEventSinkHelpers.Add(lNewSinkHelper);
      }
    }

    /// <summary>
    /// Removes the first helper with an equal SelectInCode delegate; helpers for other events still
    /// keep the connection point open.
    /// </summary>
    public void remove_SelectInCode(__CSpChecker_SelectInCodeEventHandler SelectInCodeDelegate)
    {
      lock(this)
      {
        if (m_aEventSinkHelpers != null)
        {
          int iMax = m_aEventSinkHelpers.Count;

          for (int i=0;i < iMax;i++)
          {
            __CSpChecker_SinkHelper lEventSinkHelper = (__CSpChecker_SinkHelper)m_aEventSinkHelpers[i];
            if (lEventSinkHelper.m_SelectInCodeDelegate != null)
            {
              if ((lEventSinkHelper.m_SelectInCodeDelegate.Equals(SelectInCodeDelegate)) == true)
              {	
                m_aEventSinkHelpers.RemoveAt(i);
				m_ConnectionPoint.Unadvise(lEventSinkHelper.m_dwCookie);

                if (iMax == 1)
                {			
                  Marshal.ReleaseComObject(m_ConnectionPoint);
                  m_ConnectionPoint = null;
                  m_aEventSinkHelpers = null;
                }
                break;
              }
            }
          }
        }
      }
    }
    #endregion

    #endregion
  }
}
