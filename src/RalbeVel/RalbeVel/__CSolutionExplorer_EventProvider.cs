/*
 * Bridges a COM connection-point event source to add/remove accessors for the twelve events of
 * __CSolutionExplorer_Event. The constructor only stores the source's connection-point container.
 * The first add_ call runs Init, which finds the connection point for one outgoing interface and
 * creates the list of sink helpers. Every add_ call advises a fresh __CSolutionExplorer_SinkHelper
 * carrying one delegate and records its cookie, and every remove_ call detaches the first helper
 * holding an equal delegate for that event. All accessors share the connection point and the
 * helper list under a lock on the instance, and removing the last helper of any event resets both
 * so the next subscription reconnects.
 */
using System;
using System.Runtime.InteropServices;
namespace RalbeVel 
{
	//************************************************************************
	// Event provider for the CSolutionExplorer
	//************************************************************************
	internal sealed partial class __CSolutionExplorer_EventProvider : __CSolutionExplorer_Event, IDisposable
	{
		//=========================================================
		// internal data
		//=========================================================
		private System.Runtime.InteropServices.UCOMIConnectionPointContainer m_ConnectionPointContainer;
		/// <summary>
		/// Sink helpers currently advised, one per subscription across all twelve events. It is
		/// null before the first add_ and after the last helper is removed, and remove_ treats null
		/// as zero entries.
		/// </summary>
		private System.Collections.ArrayList m_aEventSinkHelpers;
		/// <summary>
		/// Connection point found by Init. Null doubles as the "not connected" flag that makes each
		/// add_ accessor call Init before advising.
		/// </summary>
		private System.Runtime.InteropServices.UCOMIConnectionPoint m_ConnectionPoint;
		//=========================================================
		// helper method to initialize the event source connection.
		//=========================================================
		private void Init()
		{
			// Init is called only from add_ accessors, inside the lock, when m_ConnectionPoint is
			// null, so a connection point and an empty list are always created together. It relies
			// on m_ConnectionPointContainer having been set by the constructor.
			System.Runtime.InteropServices.UCOMIConnectionPoint tmpConnectionPoint;
			// IID of the outgoing event interface requested from the container; under COM
			// connection-point rules the sink passed to Advise must implement this interface.
			System.Guid tmpEventSourceIID = new System.Guid(
				new byte[] { 21, 102, 243, 254, 47, 222, 30, 70, 167, 94, 196, 94, 208, 156, 95, 43 });
			// UCOMIConnectionPointContainer reports a failed HRESULT as an exception, so if the
			// source has no connection point for this IID the exception leaves m_ConnectionPoint
			// null and no list is created; the calling add_ still releases the lock in its finally
			// block.
			m_ConnectionPointContainer.FindConnectionPoint(ref tmpEventSourceIID, out tmpConnectionPoint);
			m_ConnectionPoint = (System.Runtime.InteropServices.UCOMIConnectionPoint) tmpConnectionPoint;
			// A new list each time, so helpers from an earlier, fully torn-down connection are
			// never mixed with the new one.
			m_aEventSinkHelpers = new System.Collections.ArrayList();
		}
		//=========================================================
		// implementation of the OptionsChanged event
		//=========================================================
		public void add_OptionsChanged(__CSolutionExplorer_OptionsChangedEventHandler handler)
		{
			// Locking the instance serializes every add and remove call for all events, since they
			// all touch the same connection point, list and lazy Init.
			System.Threading.Monitor.Enter(this);
			try
			{
				// True on the very first subscription and again after a removal emptied the list
				// and cleared the connection point.
				if (null == m_ConnectionPoint)
				{
					Init();
				}
			
				// Each subscription gets its own helper and its own Advise, so three handlers
				// produce three cookies and three connections to the source. Adding the same
				// handler twice creates two separate helpers.
				__CSolutionExplorer_SinkHelper tmpSinkHelper = new __CSolutionExplorer_SinkHelper();
				int tmpCookie = 0;
				// Advise registers the helper with the source and returns the cookie naming this
				// connection. If Advise throws, the helper is never added to the list, and finally
				// still releases the lock.
				m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
				// Kept on the helper because remove_ must pass exactly this cookie to Unadvise.
				tmpSinkHelper.m_dwCookie = tmpCookie;
				// Only this event's delegate slot is filled. remove_ accessors for other events
				// skip the helper because their own slot on it stays null.
				tmpSinkHelper.m_OptionsChangedDelegate = handler;
				// The list is what remove_ searches. A helper that was advised but not listed
				// could never be unadvised.
				m_aEventSinkHelpers.Add(tmpSinkHelper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		/// <summary>
		/// Detaches one subscription per call. For a handler added twice, the first call removes
		/// the earlier helper and the second call removes the later one.
		/// </summary>
		public void remove_OptionsChanged(__CSolutionExplorer_OptionsChangedEventHandler handler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				// A null list means nothing is advised. count is then 0, the loop is skipped, and
				// the call does nothing; an unknown handler likewise falls through without effect.
				int count = (null == m_aEventSinkHelpers) ? 0 : m_aEventSinkHelpers.Count;
				for (int i = 0; i < count; i++)
				{
					__CSolutionExplorer_SinkHelper tmpSinkHelper = (__CSolutionExplorer_SinkHelper) m_aEventSinkHelpers[i];
					// Delegate.Equals matches on the same target and method, so a newly built
					// delegate for the same method and object finds the original helper. The null
					// check skips helpers that belong to other events.
					if (null != tmpSinkHelper.m_OptionsChangedDelegate && tmpSinkHelper.m_OptionsChangedDelegate.Equals(handler))
					{
						// The helper leaves the list first and is then unadvised with the cookie
						// saved when it was added.
						m_aEventSinkHelpers.RemoveAt(i);
						m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
						// count was read before RemoveAt, so count <= 1 means this helper was the
						// only entry and the list is now empty. Example: with one OptionsChanged
						// and one NodeClick helper, count is 2 and nothing resets; a later
						// NodeClick removal sees count 1 and clears both fields.
						if (count <= 1)
						{
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						// Stops at the first match. RemoveAt has shifted the later indices, and
						// any duplicate helper for the same handler stays advised.
						break;
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		//=========================================================
		// implementation of the NaviAreaMenuAsked event
		//=========================================================
		public void add_NaviAreaMenuAsked(__CSolutionExplorer_NaviAreaMenuAskedEventHandler handler)
		{
			// NaviAreaMenuAsked follows the same lock, lazy Init and one-helper-per-handler flow
			// as OptionsChanged.
			System.Threading.Monitor.Enter(this);
			try
			{
				if (null == m_ConnectionPoint)
				{
					Init();
				}
			
				__CSolutionExplorer_SinkHelper tmpSinkHelper = new __CSolutionExplorer_SinkHelper();
				int tmpCookie = 0;
				m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
				tmpSinkHelper.m_dwCookie = tmpCookie;
				// Fills only the NaviAreaMenuAsked slot, so OptionsChanged removal will never
				// match this helper even with an equal delegate.
				tmpSinkHelper.m_NaviAreaMenuAskedDelegate = handler;
				m_aEventSinkHelpers.Add(tmpSinkHelper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		public void remove_NaviAreaMenuAsked(__CSolutionExplorer_NaviAreaMenuAskedEventHandler handler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				// Shares the list with every other event, so count includes helpers of all twelve
				// events, not just NaviAreaMenuAsked ones.
				int count = (null == m_aEventSinkHelpers) ? 0 : m_aEventSinkHelpers.Count;
				for (int i = 0; i < count; i++)
				{
					__CSolutionExplorer_SinkHelper tmpSinkHelper = (__CSolutionExplorer_SinkHelper) m_aEventSinkHelpers[i];
					if (null != tmpSinkHelper.m_NaviAreaMenuAskedDelegate && tmpSinkHelper.m_NaviAreaMenuAskedDelegate.Equals(handler))
					{
						m_aEventSinkHelpers.RemoveAt(i);
						m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
						if (count <= 1)
						{
							// The connection point is dropped only when no handler of any event
							// remains, not merely the last NaviAreaMenuAsked one.
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		//=========================================================
		// implementation of the EmptyAreaMenuAsked event
		//=========================================================
		public void add_EmptyAreaMenuAsked(__CSolutionExplorer_EmptyAreaMenuAskedEventHandler handler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				// Any event's add_ may be the one that runs Init, so the order in which events are
				// subscribed does not matter.
				if (null == m_ConnectionPoint)
				{
					Init();
				}
			
				__CSolutionExplorer_SinkHelper tmpSinkHelper = new __CSolutionExplorer_SinkHelper();
				int tmpCookie = 0;
				m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
				tmpSinkHelper.m_dwCookie = tmpCookie;
				// Fills only the EmptyAreaMenuAsked slot of the new helper.
				tmpSinkHelper.m_EmptyAreaMenuAskedDelegate = handler;
				m_aEventSinkHelpers.Add(tmpSinkHelper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		public void remove_EmptyAreaMenuAsked(__CSolutionExplorer_EmptyAreaMenuAskedEventHandler handler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				int count = (null == m_aEventSinkHelpers) ? 0 : m_aEventSinkHelpers.Count;
				for (int i = 0; i < count; i++)
				{
					__CSolutionExplorer_SinkHelper tmpSinkHelper = (__CSolutionExplorer_SinkHelper) m_aEventSinkHelpers[i];
					// Helpers of other events leave this slot null and are passed over.
					if (null != tmpSinkHelper.m_EmptyAreaMenuAskedDelegate && tmpSinkHelper.m_EmptyAreaMenuAskedDelegate.Equals(handler))
					{
						m_aEventSinkHelpers.RemoveAt(i);
						m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
						if (count <= 1)
						{
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		//=========================================================
		// implementation of the NodeClick event
		//=========================================================
		public void add_NodeClick(__CSolutionExplorer_NodeClickEventHandler handler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				// If the list was emptied by a removal for a different event, this call reconnects
				// with a fresh list.
				if (null == m_ConnectionPoint)
				{
					Init();
				}
			
				__CSolutionExplorer_SinkHelper tmpSinkHelper = new __CSolutionExplorer_SinkHelper();
				int tmpCookie = 0;
				m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
				tmpSinkHelper.m_dwCookie = tmpCookie;
				// Fills only the NodeClick slot.
				tmpSinkHelper.m_NodeClickDelegate = handler;
				m_aEventSinkHelpers.Add(tmpSinkHelper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		public void remove_NodeClick(__CSolutionExplorer_NodeClickEventHandler handler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				int count = (null == m_aEventSinkHelpers) ? 0 : m_aEventSinkHelpers.Count;
				for (int i = 0; i < count; i++)
				{
					__CSolutionExplorer_SinkHelper tmpSinkHelper = (__CSolutionExplorer_SinkHelper) m_aEventSinkHelpers[i];
					// The first helper whose NodeClick delegate equals the handler is the one
					// removed.
					if (null != tmpSinkHelper.m_NodeClickDelegate && tmpSinkHelper.m_NodeClickDelegate.Equals(handler))
					{
						m_aEventSinkHelpers.RemoveAt(i);
						m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
						if (count <= 1)
						{
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		//=========================================================
		// implementation of the ImplementMemberOverride event
		//=========================================================
		public void add_ImplementMemberOverride(__CSolutionExplorer_ImplementMemberOverrideEventHandler handler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (null == m_ConnectionPoint)
				{
					Init();
				}
			
				__CSolutionExplorer_SinkHelper tmpSinkHelper = new __CSolutionExplorer_SinkHelper();
				int tmpCookie = 0;
				// A cookie is issued per Advise, so each ImplementMemberOverride handler is
				// identified separately when removed.
				m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
				tmpSinkHelper.m_dwCookie = tmpCookie;
				tmpSinkHelper.m_ImplementMemberOverrideDelegate = handler;
				m_aEventSinkHelpers.Add(tmpSinkHelper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		public void remove_ImplementMemberOverride(__CSolutionExplorer_ImplementMemberOverrideEventHandler handler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				int count = (null == m_aEventSinkHelpers) ? 0 : m_aEventSinkHelpers.Count;
				for (int i = 0; i < count; i++)
				{
					__CSolutionExplorer_SinkHelper tmpSinkHelper = (__CSolutionExplorer_SinkHelper) m_aEventSinkHelpers[i];
					// Only the ImplementMemberOverride slot is compared here.
					if (null != tmpSinkHelper.m_ImplementMemberOverrideDelegate && tmpSinkHelper.m_ImplementMemberOverrideDelegate.Equals(handler))
					{
						m_aEventSinkHelpers.RemoveAt(i);
						m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
						if (count <= 1)
						{
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		//=========================================================
		// implementation of the ImplementCommonObjOps event
		//=========================================================
		public void add_ImplementCommonObjOps(__CSolutionExplorer_ImplementCommonObjOpsEventHandler handler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (null == m_ConnectionPoint)
				{
					Init();
				}
			
				__CSolutionExplorer_SinkHelper tmpSinkHelper = new __CSolutionExplorer_SinkHelper();
				int tmpCookie = 0;
				m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
				tmpSinkHelper.m_dwCookie = tmpCookie;
				// Fills only the ImplementCommonObjOps slot.
				tmpSinkHelper.m_ImplementCommonObjOpsDelegate = handler;
				m_aEventSinkHelpers.Add(tmpSinkHelper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		public void remove_ImplementCommonObjOps(__CSolutionExplorer_ImplementCommonObjOpsEventHandler handler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				int count = (null == m_aEventSinkHelpers) ? 0 : m_aEventSinkHelpers.Count;
				for (int i = 0; i < count; i++)
				{
					__CSolutionExplorer_SinkHelper tmpSinkHelper = (__CSolutionExplorer_SinkHelper) m_aEventSinkHelpers[i];
					if (null != tmpSinkHelper.m_ImplementCommonObjOpsDelegate && tmpSinkHelper.m_ImplementCommonObjOpsDelegate.Equals(handler))
					{
						m_aEventSinkHelpers.RemoveAt(i);
						// Unadvise uses the cookie stored when this helper was added, which tells
						// the source which connection to drop.
						m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
						if (count <= 1)
						{
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		//=========================================================
		// implementation of the ImplementObjConstrDestr event
		//=========================================================
		public void add_ImplementObjConstrDestr(__CSolutionExplorer_ImplementObjConstrDestrEventHandler handler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (null == m_ConnectionPoint)
				{
					Init();
				}
			
				__CSolutionExplorer_SinkHelper tmpSinkHelper = new __CSolutionExplorer_SinkHelper();
				int tmpCookie = 0;
				m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
				tmpSinkHelper.m_dwCookie = tmpCookie;
				// Fills only the ImplementObjConstrDestr slot.
				tmpSinkHelper.m_ImplementObjConstrDestrDelegate = handler;
				m_aEventSinkHelpers.Add(tmpSinkHelper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		public void remove_ImplementObjConstrDestr(__CSolutionExplorer_ImplementObjConstrDestrEventHandler handler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				int count = (null == m_aEventSinkHelpers) ? 0 : m_aEventSinkHelpers.Count;
				for (int i = 0; i < count; i++)
				{
					__CSolutionExplorer_SinkHelper tmpSinkHelper = (__CSolutionExplorer_SinkHelper) m_aEventSinkHelpers[i];
					if (null != tmpSinkHelper.m_ImplementObjConstrDestrDelegate && tmpSinkHelper.m_ImplementObjConstrDestrDelegate.Equals(handler))
					{
						m_aEventSinkHelpers.RemoveAt(i);
						m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
						// Same reset rule: the list held only this helper before RemoveAt.
						if (count <= 1)
						{
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		//=========================================================
		// implementation of the ImplementInterface event
		//=========================================================
		public void add_ImplementInterface(__CSolutionExplorer_ImplementInterfaceEventHandler handler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (null == m_ConnectionPoint)
				{
					Init();
				}
			
				__CSolutionExplorer_SinkHelper tmpSinkHelper = new __CSolutionExplorer_SinkHelper();
				int tmpCookie = 0;
				m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
				tmpSinkHelper.m_dwCookie = tmpCookie;
				// Fills only the ImplementInterface slot.
				tmpSinkHelper.m_ImplementInterfaceDelegate = handler;
				m_aEventSinkHelpers.Add(tmpSinkHelper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		public void remove_ImplementInterface(__CSolutionExplorer_ImplementInterfaceEventHandler handler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				int count = (null == m_aEventSinkHelpers) ? 0 : m_aEventSinkHelpers.Count;
				for (int i = 0; i < count; i++)
				{
					__CSolutionExplorer_SinkHelper tmpSinkHelper = (__CSolutionExplorer_SinkHelper) m_aEventSinkHelpers[i];
					// A handler never added for this event matches nothing and the call returns
					// without change.
					if (null != tmpSinkHelper.m_ImplementInterfaceDelegate && tmpSinkHelper.m_ImplementInterfaceDelegate.Equals(handler))
					{
						m_aEventSinkHelpers.RemoveAt(i);
						m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
						if (count <= 1)
						{
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		//=========================================================
		// implementation of the InsertCustomExcClass event
		//=========================================================
		public void add_InsertCustomExcClass(__CSolutionExplorer_InsertCustomExcClassEventHandler handler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (null == m_ConnectionPoint)
				{
					Init();
				}
			
				__CSolutionExplorer_SinkHelper tmpSinkHelper = new __CSolutionExplorer_SinkHelper();
				int tmpCookie = 0;
				m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
				tmpSinkHelper.m_dwCookie = tmpCookie;
				// Fills only the InsertCustomExcClass slot.
				tmpSinkHelper.m_InsertCustomExcClassDelegate = handler;
				m_aEventSinkHelpers.Add(tmpSinkHelper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		public void remove_InsertCustomExcClass(__CSolutionExplorer_InsertCustomExcClassEventHandler handler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				int count = (null == m_aEventSinkHelpers) ? 0 : m_aEventSinkHelpers.Count;
				for (int i = 0; i < count; i++)
				{
					__CSolutionExplorer_SinkHelper tmpSinkHelper = (__CSolutionExplorer_SinkHelper) m_aEventSinkHelpers[i];
					if (null != tmpSinkHelper.m_InsertCustomExcClassDelegate && tmpSinkHelper.m_InsertCustomExcClassDelegate.Equals(handler))
					{
						m_aEventSinkHelpers.RemoveAt(i);
						m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
						// After the reset, m_aEventSinkHelpers is null, so a later remove_ for any
						// event sees count 0.
						if (count <= 1)
						{
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		//=========================================================
		// implementation of the InsertCustomAttrClass event
		//=========================================================
		public void add_InsertCustomAttrClass(__CSolutionExplorer_InsertCustomAttrClassEventHandler handler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (null == m_ConnectionPoint)
				{
					Init();
				}
			
				__CSolutionExplorer_SinkHelper tmpSinkHelper = new __CSolutionExplorer_SinkHelper();
				int tmpCookie = 0;
				m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
				tmpSinkHelper.m_dwCookie = tmpCookie;
				// Fills only the InsertCustomAttrClass slot.
				tmpSinkHelper.m_InsertCustomAttrClassDelegate = handler;
				m_aEventSinkHelpers.Add(tmpSinkHelper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		public void remove_InsertCustomAttrClass(__CSolutionExplorer_InsertCustomAttrClassEventHandler handler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				int count = (null == m_aEventSinkHelpers) ? 0 : m_aEventSinkHelpers.Count;
				for (int i = 0; i < count; i++)
				{
					__CSolutionExplorer_SinkHelper tmpSinkHelper = (__CSolutionExplorer_SinkHelper) m_aEventSinkHelpers[i];
					// Compared with Equals, so a delegate combining several methods matches only
					// an equal combination.
					if (null != tmpSinkHelper.m_InsertCustomAttrClassDelegate && tmpSinkHelper.m_InsertCustomAttrClassDelegate.Equals(handler))
					{
						m_aEventSinkHelpers.RemoveAt(i);
						m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
						if (count <= 1)
						{
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		//=========================================================
		// implementation of the AddItemToWorkbench event
		//=========================================================
		public void add_AddItemToWorkbench(__CSolutionExplorer_AddItemToWorkbenchEventHandler handler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (null == m_ConnectionPoint)
				{
					Init();
				}
			
				__CSolutionExplorer_SinkHelper tmpSinkHelper = new __CSolutionExplorer_SinkHelper();
				int tmpCookie = 0;
				m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
				tmpSinkHelper.m_dwCookie = tmpCookie;
				// Fills only the AddItemToWorkbench slot.
				tmpSinkHelper.m_AddItemToWorkbenchDelegate = handler;
				m_aEventSinkHelpers.Add(tmpSinkHelper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		public void remove_AddItemToWorkbench(__CSolutionExplorer_AddItemToWorkbenchEventHandler handler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				int count = (null == m_aEventSinkHelpers) ? 0 : m_aEventSinkHelpers.Count;
				for (int i = 0; i < count; i++)
				{
					__CSolutionExplorer_SinkHelper tmpSinkHelper = (__CSolutionExplorer_SinkHelper) m_aEventSinkHelpers[i];
					// Only AddItemToWorkbench helpers are candidates for removal here.
					if (null != tmpSinkHelper.m_AddItemToWorkbenchDelegate && tmpSinkHelper.m_AddItemToWorkbenchDelegate.Equals(handler))
					{
						m_aEventSinkHelpers.RemoveAt(i);
						m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
						if (count <= 1)
						{
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		//=========================================================
		// implementation of the PopupAsked event
		//=========================================================
		public void add_PopupAsked(__CSolutionExplorer_PopupAskedEventHandler handler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (null == m_ConnectionPoint)
				{
					Init();
				}
			
				__CSolutionExplorer_SinkHelper tmpSinkHelper = new __CSolutionExplorer_SinkHelper();
				int tmpCookie = 0;
				m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
				tmpSinkHelper.m_dwCookie = tmpCookie;
				// Fills only the PopupAsked slot; this is the last of the twelve events sharing
				// the connection.
				tmpSinkHelper.m_PopupAskedDelegate = handler;
				m_aEventSinkHelpers.Add(tmpSinkHelper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		public void remove_PopupAsked(__CSolutionExplorer_PopupAskedEventHandler handler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				int count = (null == m_aEventSinkHelpers) ? 0 : m_aEventSinkHelpers.Count;
				for (int i = 0; i < count; i++)
				{
					__CSolutionExplorer_SinkHelper tmpSinkHelper = (__CSolutionExplorer_SinkHelper) m_aEventSinkHelpers[i];
					if (null != tmpSinkHelper.m_PopupAskedDelegate && tmpSinkHelper.m_PopupAskedDelegate.Equals(handler))
					{
						m_aEventSinkHelpers.RemoveAt(i);
						m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
						// As in the other remove_ accessors, clearing both fields lets the next
						// add_ for any event rerun Init.
						if (count <= 1)
						{
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		//=========================================================
		// public constructor
		//=========================================================
		public __CSolutionExplorer_EventProvider(object container)
		{
			// The cast asks the object for the connection-point container interface and throws
			// InvalidCastException if it lacks one. No connection is made here; that waits for the
			// first add_.
			m_ConnectionPointContainer = (System.Runtime.InteropServices.UCOMIConnectionPointContainer) container;
		}
		// method that release the event source connection
		public void Dispose()
		{
			// Teardown is delegated to Finalize. SuppressFinalize afterwards keeps the garbage
			// collector from running the finalizer a second time for this instance.
			Finalize();
			System.GC.SuppressFinalize(this);
		}
	}
}
