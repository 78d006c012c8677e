/*
 * Connects .NET event subscriptions for the __DocExtFind_Event interface to a COM connection-point
 * container. Each add_ method connects a new __DocExtFind_SinkHelper to the container's connection
 * point with Advise, stores the handler in that helper's field for its event, and records the
 * helper with its cookie in a shared list. The matching remove_ method finds the first helper
 * holding an equal delegate, removes it from the list and calls Unadvise with its cookie. The
 * connection point is looked up on the first add and released when the last helper is removed, so
 * the cycle can start again. Every add and remove locks on the provider instance, which guards the
 * three fields.
 */
namespace AldeMex
{
	using System;
    using System.Collections;
	using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
	
	internal sealed partial class __DocExtFind_EventProvider : __DocExtFind_Event , IDisposable
	{
		/// <summary>
		/// Held weakly with resurrection tracking off, so this provider does not keep the container
		/// alive; Init reads Target each time it runs.
		/// </summary>
		private WeakReference m_wkConnectionPointContainer;
		/// <summary>
		/// One entry per add_ call, in subscription order. It is null before the first add and
		/// again after the last remove, and the remove_ methods then have nothing to search.
		/// </summary>
		private ArrayList m_aEventSinkHelpers;
		/// <summary>
		/// Null until Init runs and again after the last helper is removed; the add_ methods take
		/// null here as their signal to call Init.
		/// </summary>
		private IConnectionPoint m_ConnectionPoint;

		/// <summary>
		/// Looks up the connection point and starts an empty helper list. The add_ methods call it
		/// only when m_ConnectionPoint is null, and the remove_ methods null the list at the same
		/// moment, so no live helper is discarded by the reset.
		/// </summary>
		private void Init()
		{
            // Target is null once the container has been collected, and the lookup below then
            // throws, so the container must stay alive across every add_ call.
            IConnectionPoint tmpConnectionPoint = null;
            // The interface ID passed to FindConnectionPoint, written as 16 raw bytes in the
            // layout the Guid(byte[]) constructor expects.
            Guid tmpRIID = new Guid(new byte[] { 0x3B, 0xF5, 0xDC, 0x48, 0x38, 0x71, 0x97, 0x48, 0xBB, 0xC0, 0x66, 0x5E, 0x4E, 0x91, 0xA7, 0x94 });
            ((IConnectionPointContainer)m_wkConnectionPointContainer.Target).FindConnectionPoint(ref tmpRIID, out tmpConnectionPoint);
            // Assigned only after the lookup returns, so a lookup that throws leaves the field
            // null and the next add_ call retries Init.
            m_ConnectionPoint = tmpConnectionPoint;
			m_aEventSinkHelpers = new ArrayList();
		}

		/// <summary>
		/// Subscribes a FindMenuPopupAsked handler through its own advisory connection. Adding the
		/// same handler twice creates two helpers with two cookies, and it then takes two remove
		/// calls to detach both.
		/// </summary>
		public void add_FindMenuPopupAsked( __DocExtFind_FindMenuPopupAskedEventHandler eventHandler )
		{
			__DocExtFind_SinkHelper eventSinkHelper;
			int Cookie;

			// Locking on the instance makes the null check, Init, Advise and list update one step
			// with respect to every other add_ and remove_ method.
			lock (this) 
			{
				if (m_ConnectionPoint == null)
					Init();
		
				// A new helper for each handler; only its FindMenuPopupAsked field is assigned
				// here.
				eventSinkHelper = new __DocExtFind_SinkHelper();
                Cookie = 0;
                // Advise registers the helper as a sink and returns a cookie that names this
                // connection; if Advise throws, nothing has been added to the list.
                m_ConnectionPoint.Advise( eventSinkHelper, out Cookie);

                // Kept on the helper because Unadvise needs exactly this cookie to end the
                // connection later.
                eventSinkHelper.m_dwCookie = Cookie;
				eventSinkHelper.m_FindMenuPopupAskedDelegate = eventHandler;
				m_aEventSinkHelpers.Add( eventSinkHelper );
			}
		}

		/// <summary>
		/// Detaches the first helper whose FindMenuPopupAsked delegate equals the given one; an
		/// unmatched handler, or a call before any add_, changes nothing.
		/// </summary>
		public void remove_FindMenuPopupAsked( __DocExtFind_FindMenuPopupAskedEventHandler eventHandler )
		{
			lock (this)
			{
				// Null means no connection is active, either before the first add or after the
				// last remove.
				if ( m_aEventSinkHelpers != null )
				{
					__DocExtFind_SinkHelper	eventSinkHelper;
					// The count before removal; the break right after RemoveAt keeps the loop from
					// indexing past the shortened list.
					int		len = m_aEventSinkHelpers.Count;

					for ( int i = 0 ; i < len ; ++i )
					{
						eventSinkHelper = (__DocExtFind_SinkHelper)m_aEventSinkHelpers[i];
						// The null check lets Equals run only on helpers that hold a handler for
						// this event.
						if ( eventSinkHelper.m_FindMenuPopupAskedDelegate != null &&
						     eventSinkHelper.m_FindMenuPopupAskedDelegate.Equals( eventHandler ) )
						{
							// Removed from the list before Unadvise, so if Unadvise throws, the
							// helper is already out of the list.
							m_aEventSinkHelpers.RemoveAt(i);
							m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
							// len counts the entries before removal, so len of 1 means the list is
							// now empty. With two helpers, the first remove sees len 2 and keeps
							// the connection point; the second sees len 1 and releases it.
							if (len <= 1)
							{
								// Releases the runtime wrapper's reference to the connection
								// point. Nulling both fields afterwards makes the next add_ call
								// Init for a new lookup.
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							// Stops at the first match, so one call removes only one registration
							// of a handler that was added more than once.
							break;
						}
					}
				}
			}
		}

		/// <summary>
		/// Same subscribe path as add_FindMenuPopupAsked, with the handler stored in the helper's
		/// FindNewAsked field.
		/// </summary>
		public void add_FindNewAsked( __DocExtFind_FindNewAskedEventHandler eventHandler )
		{
			__DocExtFind_SinkHelper eventSinkHelper;
			int Cookie;

			lock (this) 
			{
				if (m_ConnectionPoint == null)
					Init();
		
				eventSinkHelper = new __DocExtFind_SinkHelper();
                Cookie = 0;
                // Each call opens a separate connection, so the number of live cookies equals the
                // number of list entries.
                m_ConnectionPoint.Advise(eventSinkHelper, out Cookie);

                eventSinkHelper.m_dwCookie = Cookie;
				eventSinkHelper.m_FindNewAskedDelegate = eventHandler;
				m_aEventSinkHelpers.Add( eventSinkHelper );
			}
		}

		/// <summary>
		/// Matches on the FindNewAsked field only, so the same delegate subscribed to a different
		/// event is not removed here.
		/// </summary>
		public void remove_FindNewAsked( __DocExtFind_FindNewAskedEventHandler eventHandler )
		{
			lock (this)
			{
				if ( m_aEventSinkHelpers != null )
				{
					__DocExtFind_SinkHelper	eventSinkHelper;
					int		len = m_aEventSinkHelpers.Count;

					for ( int i = 0 ; i < len ; ++i )
					{
						eventSinkHelper = (__DocExtFind_SinkHelper)m_aEventSinkHelpers[i];
						if ( eventSinkHelper.m_FindNewAskedDelegate != null &&
						     eventSinkHelper.m_FindNewAskedDelegate.Equals( eventHandler ) )
						{
							m_aEventSinkHelpers.RemoveAt(i);
							m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
							if (len <= 1)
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

		/// <summary>
		/// Subscribes a FindSelectInCode handler; when this is the first subscription of any event,
		/// Init performs the connection-point lookup first.
		/// </summary>
		public void add_FindSelectInCode( __DocExtFind_FindSelectInCodeEventHandler eventHandler )
		{
			__DocExtFind_SinkHelper eventSinkHelper;
			int Cookie;

			lock (this) 
			{
				if (m_ConnectionPoint == null)
					Init();
		
				eventSinkHelper = new __DocExtFind_SinkHelper();
                Cookie = 0;
                m_ConnectionPoint.Advise(eventSinkHelper, out Cookie);

                eventSinkHelper.m_dwCookie = Cookie;
				eventSinkHelper.m_FindSelectInCodeDelegate = eventHandler;
				m_aEventSinkHelpers.Add( eventSinkHelper );
			}
		}

		/// <summary>
		/// Removes one FindSelectInCode registration; removing the last helper of any event
		/// releases the shared connection point.
		/// </summary>
		public void remove_FindSelectInCode( __DocExtFind_FindSelectInCodeEventHandler eventHandler )
		{
			lock (this)
			{
				if ( m_aEventSinkHelpers != null )
				{
					__DocExtFind_SinkHelper	eventSinkHelper;
					int		len = m_aEventSinkHelpers.Count;

					for ( int i = 0 ; i < len ; ++i )
					{
						eventSinkHelper = (__DocExtFind_SinkHelper)m_aEventSinkHelpers[i];
						if ( eventSinkHelper.m_FindSelectInCodeDelegate != null &&
						     eventSinkHelper.m_FindSelectInCodeDelegate.Equals( eventHandler ) )
						{
							m_aEventSinkHelpers.RemoveAt(i);
							m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
							if (len <= 1)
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

		/// <summary>
		/// Subscribes a NewFind handler through its own helper and cookie.
		/// </summary>
		public void add_NewFind( __DocExtFind_NewFindEventHandler eventHandler )
		{
			__DocExtFind_SinkHelper eventSinkHelper;
			int Cookie;

			lock (this) 
			{
				if (m_ConnectionPoint == null)
					Init();
		
				eventSinkHelper = new __DocExtFind_SinkHelper();
                Cookie = 0;
                m_ConnectionPoint.Advise(eventSinkHelper, out Cookie);

                eventSinkHelper.m_dwCookie = Cookie;
				eventSinkHelper.m_NewFindDelegate = eventHandler;
				m_aEventSinkHelpers.Add( eventSinkHelper );
			}
		}

		/// <summary>
		/// Removes the first NewFind registration equal to the handler, ending its connection with
		/// Unadvise.
		/// </summary>
		public void remove_NewFind( __DocExtFind_NewFindEventHandler eventHandler )
		{
			lock (this)
			{
				if ( m_aEventSinkHelpers != null )
				{
					__DocExtFind_SinkHelper	eventSinkHelper;
					int		len = m_aEventSinkHelpers.Count;

					for ( int i = 0 ; i < len ; ++i )
					{
						eventSinkHelper = (__DocExtFind_SinkHelper)m_aEventSinkHelpers[i];
						if ( eventSinkHelper.m_NewFindDelegate != null &&
						     eventSinkHelper.m_NewFindDelegate.Equals( eventHandler ) )
						{
							m_aEventSinkHelpers.RemoveAt(i);
							m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
							if (len <= 1)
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

		/// <summary>
		/// Subscribes a Refresh handler; a failed Advise leaves the list unchanged.
		/// </summary>
		public void add_Refresh( __DocExtFind_RefreshEventHandler eventHandler )
		{
			__DocExtFind_SinkHelper eventSinkHelper;
			int Cookie;

			lock (this) 
			{
				if (m_ConnectionPoint == null)
					Init();
		
				eventSinkHelper = new __DocExtFind_SinkHelper();
                Cookie = 0;
                m_ConnectionPoint.Advise(eventSinkHelper, out Cookie);

                eventSinkHelper.m_dwCookie = Cookie;
				eventSinkHelper.m_RefreshDelegate = eventHandler;
				m_aEventSinkHelpers.Add( eventSinkHelper );
			}
		}

		/// <summary>
		/// Removes one Refresh registration. The release check counts helpers of every event, so
		/// the connection point stays open while any other handler remains.
		/// </summary>
		public void remove_Refresh( __DocExtFind_RefreshEventHandler eventHandler )
		{
			lock (this)
			{
				if ( m_aEventSinkHelpers != null )
				{
					__DocExtFind_SinkHelper	eventSinkHelper;
					int		len = m_aEventSinkHelpers.Count;

					for ( int i = 0 ; i < len ; ++i )
					{
						eventSinkHelper = (__DocExtFind_SinkHelper)m_aEventSinkHelpers[i];
						if ( eventSinkHelper.m_RefreshDelegate != null &&
						     eventSinkHelper.m_RefreshDelegate.Equals( eventHandler ) )
						{
							m_aEventSinkHelpers.RemoveAt(i);
							m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
							if (len <= 1)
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

		/// <summary>
		/// Subscribes a CollapseAll handler.
		/// </summary>
		public void add_CollapseAll( __DocExtFind_CollapseAllEventHandler eventHandler )
		{
			__DocExtFind_SinkHelper eventSinkHelper;
			int Cookie;

			lock (this) 
			{
				if (m_ConnectionPoint == null)
					Init();
		
				eventSinkHelper = new __DocExtFind_SinkHelper();
                Cookie = 0;
                m_ConnectionPoint.Advise(eventSinkHelper, out Cookie);

                eventSinkHelper.m_dwCookie = Cookie;
				eventSinkHelper.m_CollapseAllDelegate = eventHandler;
				m_aEventSinkHelpers.Add( eventSinkHelper );
			}
		}

		/// <summary>
		/// Removes one CollapseAll registration by delegate equality and its stored cookie.
		/// </summary>
		public void remove_CollapseAll( __DocExtFind_CollapseAllEventHandler eventHandler )
		{
			lock (this)
			{
				if ( m_aEventSinkHelpers != null )
				{
					__DocExtFind_SinkHelper	eventSinkHelper;
					int		len = m_aEventSinkHelpers.Count;

					for ( int i = 0 ; i < len ; ++i )
					{
						eventSinkHelper = (__DocExtFind_SinkHelper)m_aEventSinkHelpers[i];
						if ( eventSinkHelper.m_CollapseAllDelegate != null &&
						     eventSinkHelper.m_CollapseAllDelegate.Equals( eventHandler ) )
						{
							m_aEventSinkHelpers.RemoveAt(i);
							m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
							if (len <= 1)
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

		/// <summary>
		/// Subscribes an ExpandAll handler.
		/// </summary>
		public void add_ExpandAll( __DocExtFind_ExpandAllEventHandler eventHandler )
		{
			__DocExtFind_SinkHelper eventSinkHelper;
			int Cookie;

			lock (this) 
			{
				if (m_ConnectionPoint == null)
					Init();
		
				eventSinkHelper = new __DocExtFind_SinkHelper();
                Cookie = 0;
                m_ConnectionPoint.Advise(eventSinkHelper, out Cookie);

                eventSinkHelper.m_dwCookie = Cookie;
				eventSinkHelper.m_ExpandAllDelegate = eventHandler;
				m_aEventSinkHelpers.Add( eventSinkHelper );
			}
		}

		/// <summary>
		/// Removes one ExpandAll registration; a handler that was never added leaves the list and
		/// the connection untouched.
		/// </summary>
		public void remove_ExpandAll( __DocExtFind_ExpandAllEventHandler eventHandler )
		{
			lock (this)
			{
				if ( m_aEventSinkHelpers != null )
				{
					__DocExtFind_SinkHelper	eventSinkHelper;
					int		len = m_aEventSinkHelpers.Count;

					for ( int i = 0 ; i < len ; ++i )
					{
						eventSinkHelper = (__DocExtFind_SinkHelper)m_aEventSinkHelpers[i];
						if ( eventSinkHelper.m_ExpandAllDelegate != null &&
						     eventSinkHelper.m_ExpandAllDelegate.Equals( eventHandler ) )
						{
							m_aEventSinkHelpers.RemoveAt(i);
							m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
							if (len <= 1)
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

		/// <summary>
		/// Subscribes a HistorySearch handler.
		/// </summary>
		public void add_HistorySearch( __DocExtFind_HistorySearchEventHandler eventHandler )
		{
			__DocExtFind_SinkHelper eventSinkHelper;
			int Cookie;

			lock (this) 
			{
				if (m_ConnectionPoint == null)
					Init();
		
				eventSinkHelper = new __DocExtFind_SinkHelper();
                Cookie = 0;
                m_ConnectionPoint.Advise(eventSinkHelper, out Cookie);

                eventSinkHelper.m_dwCookie = Cookie;
				eventSinkHelper.m_HistorySearchDelegate = eventHandler;
				m_aEventSinkHelpers.Add( eventSinkHelper );
			}
		}

		/// <summary>
		/// Removes one HistorySearch registration.
		/// </summary>
		public void remove_HistorySearch( __DocExtFind_HistorySearchEventHandler eventHandler )
		{
			lock (this)
			{
				if ( m_aEventSinkHelpers != null )
				{
					__DocExtFind_SinkHelper	eventSinkHelper;
					int		len = m_aEventSinkHelpers.Count;

					for ( int i = 0 ; i < len ; ++i )
					{
						eventSinkHelper = (__DocExtFind_SinkHelper)m_aEventSinkHelpers[i];
						if ( eventSinkHelper.m_HistorySearchDelegate != null &&
						     eventSinkHelper.m_HistorySearchDelegate.Equals( eventHandler ) )
						{
							m_aEventSinkHelpers.RemoveAt(i);
							m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
							if (len <= 1)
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

		/// <summary>
		/// Subscribes a HistoryReplace handler.
		/// </summary>
		public void add_HistoryReplace( __DocExtFind_HistoryReplaceEventHandler eventHandler )
		{
			__DocExtFind_SinkHelper eventSinkHelper;
			int Cookie;

			lock (this) 
			{
				if (m_ConnectionPoint == null)
					Init();
		
				eventSinkHelper = new __DocExtFind_SinkHelper();
                Cookie = 0;
                m_ConnectionPoint.Advise(eventSinkHelper, out Cookie);

                eventSinkHelper.m_dwCookie = Cookie;
				eventSinkHelper.m_HistoryReplaceDelegate = eventHandler;
				m_aEventSinkHelpers.Add( eventSinkHelper );
			}
		}

		/// <summary>
		/// Removes one HistoryReplace registration.
		/// </summary>
		public void remove_HistoryReplace( __DocExtFind_HistoryReplaceEventHandler eventHandler )
		{
			lock (this)
			{
				if ( m_aEventSinkHelpers != null )
				{
					__DocExtFind_SinkHelper	eventSinkHelper;
					int		len = m_aEventSinkHelpers.Count;

					for ( int i = 0 ; i < len ; ++i )
					{
						eventSinkHelper = (__DocExtFind_SinkHelper)m_aEventSinkHelpers[i];
						if ( eventSinkHelper.m_HistoryReplaceDelegate != null &&
						     eventSinkHelper.m_HistoryReplaceDelegate.Equals( eventHandler ) )
						{
							m_aEventSinkHelpers.RemoveAt(i);
							m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
							if (len <= 1)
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

		/// <summary>
		/// Subscribes a ClearAll handler.
		/// </summary>
		public void add_ClearAll( __DocExtFind_ClearAllEventHandler eventHandler )
		{
			__DocExtFind_SinkHelper eventSinkHelper;
			int Cookie;

			lock (this) 
			{
				if (m_ConnectionPoint == null)
					Init();
		
				eventSinkHelper = new __DocExtFind_SinkHelper();
                Cookie = 0;
                m_ConnectionPoint.Advise(eventSinkHelper, out Cookie);

                eventSinkHelper.m_dwCookie = Cookie;
				eventSinkHelper.m_ClearAllDelegate = eventHandler;
				m_aEventSinkHelpers.Add( eventSinkHelper );
			}
		}

		/// <summary>
		/// Removes one ClearAll registration.
		/// </summary>
		public void remove_ClearAll( __DocExtFind_ClearAllEventHandler eventHandler )
		{
			lock (this)
			{
				if ( m_aEventSinkHelpers != null )
				{
					__DocExtFind_SinkHelper	eventSinkHelper;
					int		len = m_aEventSinkHelpers.Count;

					for ( int i = 0 ; i < len ; ++i )
					{
						eventSinkHelper = (__DocExtFind_SinkHelper)m_aEventSinkHelpers[i];
						if ( eventSinkHelper.m_ClearAllDelegate != null &&
						     eventSinkHelper.m_ClearAllDelegate.Equals( eventHandler ) )
						{
							m_aEventSinkHelpers.RemoveAt(i);
							m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
							if (len <= 1)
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

		/// <summary>
		/// Subscribes a FindText handler.
		/// </summary>
		public void add_FindText( __DocExtFind_FindTextEventHandler eventHandler )
		{
			__DocExtFind_SinkHelper eventSinkHelper;
			int Cookie;

			lock (this) 
			{
				if (m_ConnectionPoint == null)
					Init();
		
				eventSinkHelper = new __DocExtFind_SinkHelper();
                Cookie = 0;
                m_ConnectionPoint.Advise(eventSinkHelper, out Cookie);

                eventSinkHelper.m_dwCookie = Cookie;
				eventSinkHelper.m_FindTextDelegate = eventHandler;
				m_aEventSinkHelpers.Add( eventSinkHelper );
			}
		}

		/// <summary>
		/// Removes one FindText registration.
		/// </summary>
		public void remove_FindText( __DocExtFind_FindTextEventHandler eventHandler )
		{
			lock (this)
			{
				if ( m_aEventSinkHelpers != null )
				{
					__DocExtFind_SinkHelper	eventSinkHelper;
					int		len = m_aEventSinkHelpers.Count;

					for ( int i = 0 ; i < len ; ++i )
					{
						eventSinkHelper = (__DocExtFind_SinkHelper)m_aEventSinkHelpers[i];
						if ( eventSinkHelper.m_FindTextDelegate != null &&
						     eventSinkHelper.m_FindTextDelegate.Equals( eventHandler ) )
						{
							m_aEventSinkHelpers.RemoveAt(i);
							m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
							if (len <= 1)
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

		/// <summary>
		/// Subscribes a Highlight handler; like every add_, it runs under the instance lock.
		/// </summary>
		public void add_Highlight( __DocExtFind_HighlightEventHandler eventHandler )
		{
			__DocExtFind_SinkHelper eventSinkHelper;
			int Cookie;

			lock (this) 
			{
				if (m_ConnectionPoint == null)
					Init();
		
				eventSinkHelper = new __DocExtFind_SinkHelper();
                Cookie = 0;
                m_ConnectionPoint.Advise(eventSinkHelper, out Cookie);

                eventSinkHelper.m_dwCookie = Cookie;
				eventSinkHelper.m_HighlightDelegate = eventHandler;
				m_aEventSinkHelpers.Add( eventSinkHelper );
			}
		}

		/// <summary>
		/// Removes one Highlight registration; after the last removal of any event, the next add_
		/// looks up the connection point again.
		/// </summary>
		public void remove_Highlight( __DocExtFind_HighlightEventHandler eventHandler )
		{
			lock (this)
			{
				if ( m_aEventSinkHelpers != null )
				{
					__DocExtFind_SinkHelper	eventSinkHelper;
					int		len = m_aEventSinkHelpers.Count;

					for ( int i = 0 ; i < len ; ++i )
					{
						eventSinkHelper = (__DocExtFind_SinkHelper)m_aEventSinkHelpers[i];
						if ( eventSinkHelper.m_HighlightDelegate != null &&
						     eventSinkHelper.m_HighlightDelegate.Equals( eventHandler ) )
						{
							m_aEventSinkHelpers.RemoveAt(i);
							m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
							if (len <= 1)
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

      /// <summary>
      /// Casts at construction, so an object that does not implement IConnectionPointContainer
      /// fails here with InvalidCastException rather than on the first add_ call.
      /// </summary>
      public __DocExtFind_EventProvider( Object pContainer )
       {
           // The false argument turns resurrection tracking off, so Target becomes null as soon as
           // the container is collected.
           m_wkConnectionPointContainer = new System.WeakReference( (IConnectionPointContainer)pContainer, false );
       }

       /// <summary>
       /// Runs Finalize and then calls GC.SuppressFinalize, so the garbage collector does not run
       /// the finalizer again for this instance.
       /// </summary>
       public void Dispose()
       {
           Finalize();
           GC.SuppressFinalize(this);
       }
	}
}
