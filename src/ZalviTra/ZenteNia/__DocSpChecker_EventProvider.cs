/*
 * Routes .NET handlers for a COM object's outgoing events through a single connection point, found
 * lazily by interface ID. Only a weak reference to the connection-point container is kept. Each
 * add_ call advises a new sink helper, stores its cookie and that event's delegate, and appends it
 * to one list shared by all events. Each remove_ call unadvises the first helper with an equal
 * delegate for that event, and releases the connection point once the list held only that helper.
 * Cleanup, reached from Dispose or the finalizer, unadvises whatever remains and swallows
 * exceptions from each COM call.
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
  internal sealed class __DocSpChecker_EventProvider : __DocSpChecker_Event, System.IDisposable
  {
    /// <summary>
    /// Weak, with trackResurrection false, so the provider does not keep the container alive; only
    /// Init dereferences it, each time the connection point has to be found again.
    /// </summary>
    private System.WeakReference m_wkConnectionPointContainer;
    /// <summary>
    /// One helper per advised subscription across every event, in add order; null before Init and
    /// after the last helper is removed or Cleanup runs.
    /// </summary>
    private System.Collections.ArrayList m_aEventSinkHelpers;
    /// <summary>
    /// Set by Init and nulled by Cleanup or by a removal that empties the list; a null value is how
    /// the add_ methods know Init must run.
    /// </summary>
    private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

    #region IDisposable member
    /// <summary>
    /// Releases the connections now and suppresses finalization so Cleanup is not run again from
    /// the finalizer thread.
    /// </summary>
    public void Dispose()
    {
      Cleanup();
      System.GC.SuppressFinalize(this);
    }
    #endregion

    #region constructor
    /// <summary>
    /// The argument must implement IConnectionPointContainer, or the cast throws
    /// InvalidCastException right here.
    /// </summary>
    public __DocSpChecker_EventProvider(object aContainer)
    {
      this.m_wkConnectionPointContainer = new System.WeakReference((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)aContainer,false);
    }
    #endregion

    #region destructor
    /// <summary>
    /// Runs only when Dispose was not called; Cleanup swallows exceptions from its COM calls, so
    /// none reach the finalizer thread from there.
    /// </summary>
    ~__DocSpChecker_EventProvider()
    {
      Cleanup();
    }

    private void Cleanup()
    {
      __DocSpChecker_SinkHelper lEventSinkHelper;
      int lIdx;
      int lCount;
      // With no connection point nothing was advised, and a second Cleanup call returns here.
      if (m_ConnectionPoint != null)
      {
        if (m_aEventSinkHelpers != null)
        {
          lCount = m_aEventSinkHelpers.Count;

          // Every helper is unadvised by its own cookie, whichever event it was created for.
          for (lIdx = 0; lIdx < lCount; lIdx++)
          {
            lEventSinkHelper = (__DocSpChecker_SinkHelper)m_aEventSinkHelpers[lIdx];
            // An exception from one cookie is swallowed so the remaining helpers are still
            // unadvised and the connection point is still released.
            try
            {
              m_ConnectionPoint.Unadvise(lEventSinkHelper.m_dwCookie);
            }
            catch (System.Exception)
            {
            }
          }

          // Nulled even if some Unadvise calls failed; those cookies are not kept for a retry.
          m_aEventSinkHelpers = null;
        }

        // Swallowed like the Unadvise failures, so the field below is cleared whatever the release
        // does.
        try
        {
          Marshal.ReleaseComObject(m_ConnectionPoint);
        }
        catch (System.Exception)
        {
        }
        // Clearing the field lets a later add_ call run Init and connect again.
        m_ConnectionPoint = null;
      }
    }
    #endregion

    #region Add/Remove Event Handler

    #region Add/Remove Event Handler for the event SpellMenuPopupAsked
    /// <summary>
    /// Calls FindConnectionPoint on the container for the interface ID below and starts an empty
    /// helper list; the add_ methods call it under the lock only while the connection point is
    /// null, so the two fields are set together.
    /// </summary>
    private void Init()
    {
      System.Runtime.InteropServices.ComTypes.IConnectionPoint pPoint = null;
      // Outgoing interface ID passed to FindConnectionPoint; the sink helper must implement that
      // same interface for Advise to accept it.
      System.Guid sidInterface = new System.Guid(0x69D679E3, 0x8C43, 0x4C0E, 0x9F, 0x22, 0x4F, 0x4D, 0xE7, 0xA7, 0xA4, 0xCC);
      ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)this.m_wkConnectionPointContainer.Target).FindConnectionPoint(ref sidInterface, out pPoint);
      m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)pPoint;
      m_aEventSinkHelpers = new System.Collections.ArrayList();		
    }

    /// <summary>
    /// Gives every subscription its own sink helper and cookie, so the same delegate added twice is
    /// advised twice and needs two removes.
    /// </summary>
    public void add_SpellMenuPopupAsked(__DocSpChecker_SpellMenuPopupAskedEventHandler SpellMenuPopupAskedDelegate)
    {
      lock(this)
      {
        // Lazy first connection, and reconnection after the last handler of any event was removed.
        if (m_ConnectionPoint == null)
          Init();
        
        __DocSpChecker_SinkHelper lNewSinkHelper = new __DocSpChecker_SinkHelper();
        int lCookie = 0;
        // Advise registers the helper with the COM object and returns the cookie that Unadvise
        // needs; if it throws, the helper never enters the list.
        m_ConnectionPoint.Advise(lNewSinkHelper, out lCookie);
        lNewSinkHelper.m_dwCookie = lCookie;
        // Only this event's delegate field is filled, which is what lets
        // remove_SpellMenuPopupAsked find this helper and the other remove methods skip it.
        lNewSinkHelper.m_SpellMenuPopupAskedDelegate = SpellMenuPopupAskedDelegate;
        m_aEventSinkHelpers.Add(lNewSinkHelper);
      }
    }

    /// <summary>
    /// Takes out one subscription: the first helper, in add order, whose SpellMenuPopupAsked
    /// delegate is equal under Delegate.Equals (same method and target). An unknown or already
    /// removed delegate changes nothing.
    /// </summary>
    public void remove_SpellMenuPopupAsked(__DocSpChecker_SpellMenuPopupAskedEventHandler SpellMenuPopupAskedDelegate)
    {
      lock(this)
      {
        if (m_aEventSinkHelpers != null)
        {
          int iMax = m_aEventSinkHelpers.Count;

          for (int i=0;i < iMax;i++)
          {
            __DocSpChecker_SinkHelper lEventSinkHelper = (__DocSpChecker_SinkHelper)m_aEventSinkHelpers[i];
            // Helpers advised for other events leave this field null.
            if (lEventSinkHelper.m_SpellMenuPopupAskedDelegate != null)
            {
              if ((lEventSinkHelper.m_SpellMenuPopupAskedDelegate.Equals(SpellMenuPopupAskedDelegate)) == true)
              {	
                // The helper leaves the list before Unadvise; the remove methods do not catch
                // exceptions from these COM calls.
                m_aEventSinkHelpers.RemoveAt(i);
				m_ConnectionPoint.Unadvise(lEventSinkHelper.m_dwCookie);

                // iMax is the count before RemoveAt, so 1 means the shared list is now empty.
                // Example: one SpellNewAsked and one Refresh helper give iMax 2, so removing
                // either keeps the connection point for the other.
                if (iMax == 1)
                {			
                  Marshal.ReleaseComObject(m_ConnectionPoint);
                  m_ConnectionPoint = null;
                  m_aEventSinkHelpers = null;
                }
                // Only the first match is removed, and iMax is stale after RemoveAt, so the loop
                // must stop here.
                break;
              }
            }
          }
        }
      }
    }
    #endregion

    #region Add/Remove Event Handler for the event SpellNewAsked
    /// <summary>
    /// Same steps as add_SpellMenuPopupAsked, filling the helper's SpellNewAsked field.
    /// </summary>
    public void add_SpellNewAsked(__DocSpChecker_SpellNewAskedEventHandler SpellNewAskedDelegate)
    {
      lock(this)
      {
        if (m_ConnectionPoint == null)
          Init();
        
        __DocSpChecker_SinkHelper lNewSinkHelper = new __DocSpChecker_SinkHelper();
        int lCookie = 0;
        m_ConnectionPoint.Advise(lNewSinkHelper, out lCookie);
        lNewSinkHelper.m_dwCookie = lCookie;
        lNewSinkHelper.m_SpellNewAskedDelegate = SpellNewAskedDelegate;
        m_aEventSinkHelpers.Add(lNewSinkHelper);
      }
    }

    /// <summary>
    /// Removes the first helper with an equal SpellNewAsked delegate; the connection point goes
    /// only when that helper was the sole entry in the shared list.
    /// </summary>
    public void remove_SpellNewAsked(__DocSpChecker_SpellNewAskedEventHandler SpellNewAskedDelegate)
    {
      lock(this)
      {
        if (m_aEventSinkHelpers != null)
        {
          int iMax = m_aEventSinkHelpers.Count;

          for (int i=0;i < iMax;i++)
          {
            __DocSpChecker_SinkHelper lEventSinkHelper = (__DocSpChecker_SinkHelper)m_aEventSinkHelpers[i];
            if (lEventSinkHelper.m_SpellNewAskedDelegate != null)
            {
              if ((lEventSinkHelper.m_SpellNewAskedDelegate.Equals(SpellNewAskedDelegate)) == true)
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

    #region Add/Remove Event Handler for the event NewFindSpell
    /// <summary>
    /// Same steps as add_SpellMenuPopupAsked, filling the helper's NewFindSpell field.
    /// </summary>
    public void add_NewFindSpell(__DocSpChecker_NewFindSpellEventHandler NewFindSpellDelegate)
    {
      lock(this)
      {
        if (m_ConnectionPoint == null)
          Init();
        
        __DocSpChecker_SinkHelper lNewSinkHelper = new __DocSpChecker_SinkHelper();
        int lCookie = 0;
        m_ConnectionPoint.Advise(lNewSinkHelper, out lCookie);
        lNewSinkHelper.m_dwCookie = lCookie;
        lNewSinkHelper.m_NewFindSpellDelegate = NewFindSpellDelegate;
        m_aEventSinkHelpers.Add(lNewSinkHelper);
      }
    }

    /// <summary>
    /// Removes the first helper with an equal NewFindSpell delegate, skipping helpers whose
    /// NewFindSpell field is null.
    /// </summary>
    public void remove_NewFindSpell(__DocSpChecker_NewFindSpellEventHandler NewFindSpellDelegate)
    {
      lock(this)
      {
        if (m_aEventSinkHelpers != null)
        {
          int iMax = m_aEventSinkHelpers.Count;

          for (int i=0;i < iMax;i++)
          {
            __DocSpChecker_SinkHelper lEventSinkHelper = (__DocSpChecker_SinkHelper)m_aEventSinkHelpers[i];
            if (lEventSinkHelper.m_NewFindSpellDelegate != null)
            {
              if ((lEventSinkHelper.m_NewFindSpellDelegate.Equals(NewFindSpellDelegate)) == true)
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

    #region Add/Remove Event Handler for the event Refresh
    /// <summary>
    /// Same steps as add_SpellMenuPopupAsked, filling the helper's Refresh field.
    /// </summary>
    public void add_Refresh(__DocSpChecker_RefreshEventHandler RefreshDelegate)
    {
      lock(this)
      {
        if (m_ConnectionPoint == null)
          Init();
        
        __DocSpChecker_SinkHelper lNewSinkHelper = new __DocSpChecker_SinkHelper();
        int lCookie = 0;
        m_ConnectionPoint.Advise(lNewSinkHelper, out lCookie);
        lNewSinkHelper.m_dwCookie = lCookie;
        lNewSinkHelper.m_RefreshDelegate = RefreshDelegate;
        m_aEventSinkHelpers.Add(lNewSinkHelper);
      }
    }

    /// <summary>
    /// Removes the first helper with an equal Refresh delegate; a duplicate subscription of the
    /// same delegate stays advised until a second call.
    /// </summary>
    public void remove_Refresh(__DocSpChecker_RefreshEventHandler RefreshDelegate)
    {
      lock(this)
      {
        if (m_aEventSinkHelpers != null)
        {
          int iMax = m_aEventSinkHelpers.Count;

          for (int i=0;i < iMax;i++)
          {
            __DocSpChecker_SinkHelper lEventSinkHelper = (__DocSpChecker_SinkHelper)m_aEventSinkHelpers[i];
            if (lEventSinkHelper.m_RefreshDelegate != null)
            {
              if ((lEventSinkHelper.m_RefreshDelegate.Equals(RefreshDelegate)) == true)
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

    #region Add/Remove Event Handler for the event CollapseAll
    /// <summary>
    /// Same steps as add_SpellMenuPopupAsked, filling the helper's CollapseAll field.
    /// </summary>
    public void add_CollapseAll(__DocSpChecker_CollapseAllEventHandler CollapseAllDelegate)
    {
      lock(this)
      {
        if (m_ConnectionPoint == null)
          Init();
        
        __DocSpChecker_SinkHelper lNewSinkHelper = new __DocSpChecker_SinkHelper();
        int lCookie = 0;
        m_ConnectionPoint.Advise(lNewSinkHelper, out lCookie);
        lNewSinkHelper.m_dwCookie = lCookie;
        lNewSinkHelper.m_CollapseAllDelegate = CollapseAllDelegate;
        m_aEventSinkHelpers.Add(lNewSinkHelper);
      }
    }

    /// <summary>
    /// Removes the first helper with an equal CollapseAll delegate; release on iMax 1 follows the
    /// rule in remove_SpellMenuPopupAsked.
    /// </summary>
    public void remove_CollapseAll(__DocSpChecker_CollapseAllEventHandler CollapseAllDelegate)
    {
      lock(this)
      {
        if (m_aEventSinkHelpers != null)
        {
          int iMax = m_aEventSinkHelpers.Count;

          for (int i=0;i < iMax;i++)
          {
            __DocSpChecker_SinkHelper lEventSinkHelper = (__DocSpChecker_SinkHelper)m_aEventSinkHelpers[i];
            if (lEventSinkHelper.m_CollapseAllDelegate != null)
            {
              if ((lEventSinkHelper.m_CollapseAllDelegate.Equals(CollapseAllDelegate)) == true)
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

    #region Add/Remove Event Handler for the event ExpandAll
    /// <summary>
    /// Same steps as add_SpellMenuPopupAsked, filling the helper's ExpandAll field.
    /// </summary>
    public void add_ExpandAll(__DocSpChecker_ExpandAllEventHandler ExpandAllDelegate)
    {
      lock(this)
      {
        if (m_ConnectionPoint == null)
          Init();
        
        __DocSpChecker_SinkHelper lNewSinkHelper = new __DocSpChecker_SinkHelper();
        int lCookie = 0;
        m_ConnectionPoint.Advise(lNewSinkHelper, out lCookie);
        lNewSinkHelper.m_dwCookie = lCookie;
        lNewSinkHelper.m_ExpandAllDelegate = ExpandAllDelegate;
        m_aEventSinkHelpers.Add(lNewSinkHelper);
      }
    }

    /// <summary>
    /// Removes the first helper with an equal ExpandAll delegate; helpers for other events keep the
    /// connection point open.
    /// </summary>
    public void remove_ExpandAll(__DocSpChecker_ExpandAllEventHandler ExpandAllDelegate)
    {
      lock(this)
      {
        if (m_aEventSinkHelpers != null)
        {
          int iMax = m_aEventSinkHelpers.Count;

          for (int i=0;i < iMax;i++)
          {
            __DocSpChecker_SinkHelper lEventSinkHelper = (__DocSpChecker_SinkHelper)m_aEventSinkHelpers[i];
            if (lEventSinkHelper.m_ExpandAllDelegate != null)
            {
              if ((lEventSinkHelper.m_ExpandAllDelegate.Equals(ExpandAllDelegate)) == true)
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

    #region Add/Remove Event Handler for the event Highlight
    /// <summary>
    /// Same steps as add_SpellMenuPopupAsked, filling the helper's Highlight field.
    /// </summary>
    public void add_Highlight(__DocSpChecker_HighlightEventHandler HighlightDelegate)
    {
      lock(this)
      {
        if (m_ConnectionPoint == null)
          Init();
        
        __DocSpChecker_SinkHelper lNewSinkHelper = new __DocSpChecker_SinkHelper();
        int lCookie = 0;
        m_ConnectionPoint.Advise(lNewSinkHelper, out lCookie);
        lNewSinkHelper.m_dwCookie = lCookie;
        lNewSinkHelper.m_HighlightDelegate = HighlightDelegate;
        m_aEventSinkHelpers.Add(lNewSinkHelper);
      }
    }

    /// <summary>
    /// Removes the first helper with an equal Highlight delegate; with the list already null after
    /// a full removal or Cleanup, the call does nothing.
    /// </summary>
    public void remove_Highlight(__DocSpChecker_HighlightEventHandler HighlightDelegate)
    {
      lock(this)
      {
        if (m_aEventSinkHelpers != null)
        {
          int iMax = m_aEventSinkHelpers.Count;

          for (int i=0;i < iMax;i++)
          {
            __DocSpChecker_SinkHelper lEventSinkHelper = (__DocSpChecker_SinkHelper)m_aEventSinkHelpers[i];
            if (lEventSinkHelper.m_HighlightDelegate != null)
            {
              if ((lEventSinkHelper.m_HighlightDelegate.Equals(HighlightDelegate)) == true)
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

    #region Add/Remove Event Handler for the event ClearAll
    /// <summary>
    /// Same steps as add_SpellMenuPopupAsked, filling the helper's ClearAll field.
    /// </summary>
    public void add_ClearAll(__DocSpChecker_ClearAllEventHandler ClearAllDelegate)
    {
      lock(this)
      {
        if (m_ConnectionPoint == null)
          Init();
        
        __DocSpChecker_SinkHelper lNewSinkHelper = new __DocSpChecker_SinkHelper();
        int lCookie = 0;
        m_ConnectionPoint.Advise(lNewSinkHelper, out lCookie);
        lNewSinkHelper.m_dwCookie = lCookie;
        lNewSinkHelper.m_ClearAllDelegate = ClearAllDelegate;
        m_aEventSinkHelpers.Add(lNewSinkHelper);
      }
    }

    /// <summary>
    /// Removes the first helper with an equal ClearAll delegate and unadvises its cookie; if it was
    /// the only helper left, the connection point is released and both fields are nulled.
    /// </summary>
    public void remove_ClearAll(__DocSpChecker_ClearAllEventHandler ClearAllDelegate)
    {
      lock(this)
      {
        if (m_aEventSinkHelpers != null)
        {
          int iMax = m_aEventSinkHelpers.Count;

          for (int i=0;i < iMax;i++)
          {
            __DocSpChecker_SinkHelper lEventSinkHelper = (__DocSpChecker_SinkHelper)m_aEventSinkHelpers[i];
            if (lEventSinkHelper.m_ClearAllDelegate != null)
            {
              if ((lEventSinkHelper.m_ClearAllDelegate.Equals(ClearAllDelegate)) == true)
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
