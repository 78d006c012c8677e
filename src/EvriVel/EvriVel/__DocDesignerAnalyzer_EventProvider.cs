/*
 * Connects .NET delegates to COM connection-point events for seven events, from FindMenuPopupAsked
 * through ClearAll. Only a weak reference to the source's IConnectionPointContainer is kept, and
 * the connection point is looked up lazily by Init, using a fixed interface GUID, on the first
 * add. Each add advises a new sink helper that holds the one delegate and the cookie Advise
 * returned. Each remove finds the first helper with an equal delegate, unadvises it by cookie, and
 * drops the connection point and list once the last helper is gone. The instance lock serializes
 * all adds and removes.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Security;
using System.Collections;
namespace EvriVel
{
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	[SuppressUnmanagedCodeSecurity]
	internal sealed partial class __DocDesignerAnalyzer_EventProvider : __DocDesignerAnalyzer_Event, IDisposable
	{
		/// <summary>
		/// Weak so the provider never extends the COM source's lifetime; once the source is
		/// collected, Target returns null.
		/// </summary>
		private WeakReference m_wkConnectionPointContainer;
		/// <summary>
		/// Shared by all seven events; each entry is a helper that has been advised and holds
		/// exactly one non-null delegate.
		/// </summary>
		private ArrayList m_aEventSinkHelpers;
		/// <summary>
		/// Non-null only between Init and the removal of the last helper; add checks this field,
		/// remove checks the list, and the two change together.
		/// </summary>
		private IConnectionPoint m_ConnectionPoint;
		public __DocDesignerAnalyzer_EventProvider(object RCWConnectionContainer)
		{
			m_wkConnectionPointContainer = new WeakReference((IConnectionPointContainer)RCWConnectionContainer, trackResurrection: false);
		}
		/// <summary>
		/// Runs under the caller's lock, so two threads cannot both see a null connection point and
		/// advise twice; the list is created only after FindConnectionPoint returns, so a failed
		/// lookup leaves both fields null.
		/// </summary>
		private void Init()
		{
			IConnectionPoint ppCP = null;
			Guid riid = new Guid(new byte[16]
			{
				212,
				79,
				72,
				82,
				101,
				231,
				56,
				67,
				172,
				38,
				23,
				68,
				37,
				181,
				3,
				135
			});
			((IConnectionPointContainer)m_wkConnectionPointContainer.Target).FindConnectionPoint(ref riid, out ppCP);
			m_ConnectionPoint = (IConnectionPoint)ppCP;
			m_aEventSinkHelpers = new ArrayList();
		}
		/// <summary>
		/// Each call advises a separate sink, so one COM event reaches each registered handler
		/// through its own connection.
		/// </summary>
		public void add_FindMenuPopupAsked(__DocDesignerAnalyzer_FindMenuPopupAskedEventHandler handler)
		{
			lock (this)
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__DocDesignerAnalyzer_SinkHelper obj = new __DocDesignerAnalyzer_SinkHelper();
				int pdwCookie = 0;
				// The cookie is stored on the helper because Unadvise needs this exact value;
				// losing it would leave the sink connected.
				m_ConnectionPoint.Advise(obj, out pdwCookie);
				obj.m_dwCookie = pdwCookie;
				obj.m_FindMenuPopupAskedDelegate = handler;
				m_aEventSinkHelpers.Add(obj);
			}
		}
		/// <summary>
		/// Matching uses delegate Equals, which compares target and method, so removing an equal
		/// handler that is a different instance still works.
		/// </summary>
		public void remove_FindMenuPopupAsked(__DocDesignerAnalyzer_FindMenuPopupAskedEventHandler handler)
		{
			lock (this)
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int num = 0;
				if (0 >= count)
				{
					return;
				}
				do
				{
					__DocDesignerAnalyzer_SinkHelper obj = (__DocDesignerAnalyzer_SinkHelper)m_aEventSinkHelpers[num];
					if (obj.m_FindMenuPopupAskedDelegate != null && obj.m_FindMenuPopupAskedDelegate.Equals(handler))
					{
						m_aEventSinkHelpers.RemoveAt(num);
						m_ConnectionPoint.Unadvise(obj.m_dwCookie);
						// Testing the pre-removal count against 1 means that, for example, a count
						// of 3 only removes the entry, while a count of 1 empties the list and
						// releases the connection point.
						if (count <= 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							// Setting the list to null makes later removes return at once and
							// makes the next add run Init again.
							m_aEventSinkHelpers = null;
						}
						// Only the first match is removed; a handler added twice still has one
						// sink connected.
						break;
					}
					num++;
				}
				while (num != count);
			}
		}
		/// <summary>
		/// Helpers for FindSelectInCode share the list with other events; only
		/// m_FindSelectInCodeDelegate is set on this one.
		/// </summary>
		public void add_FindSelectInCode(__DocDesignerAnalyzer_FindSelectInCodeEventHandler handler)
		{
			lock (this)
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__DocDesignerAnalyzer_SinkHelper obj = new __DocDesignerAnalyzer_SinkHelper();
				int pdwCookie = 0;
				m_ConnectionPoint.Advise(obj, out pdwCookie);
				obj.m_dwCookie = pdwCookie;
				obj.m_FindSelectInCodeDelegate = handler;
				m_aEventSinkHelpers.Add(obj);
			}
		}
		/// <summary>
		/// If the handler is not found, the loop ends when num reaches count and nothing is
		/// unadvised.
		/// </summary>
		public void remove_FindSelectInCode(__DocDesignerAnalyzer_FindSelectInCodeEventHandler handler)
		{
			lock (this)
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int num = 0;
				if (0 >= count)
				{
					return;
				}
				do
				{
					__DocDesignerAnalyzer_SinkHelper obj = (__DocDesignerAnalyzer_SinkHelper)m_aEventSinkHelpers[num];
					if (obj.m_FindSelectInCodeDelegate != null && obj.m_FindSelectInCodeDelegate.Equals(handler))
					{
						m_aEventSinkHelpers.RemoveAt(num);
						m_ConnectionPoint.Unadvise(obj.m_dwCookie);
						if (count <= 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
					num++;
				}
				while (num != count);
			}
		}
		/// <summary>
		/// Init runs here only if no earlier add has set up the connection point or a remove has
		/// released it.
		/// </summary>
		public void add_NewFindDA(__DocDesignerAnalyzer_NewFindDAEventHandler handler)
		{
			lock (this)
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__DocDesignerAnalyzer_SinkHelper obj = new __DocDesignerAnalyzer_SinkHelper();
				int pdwCookie = 0;
				m_ConnectionPoint.Advise(obj, out pdwCookie);
				obj.m_dwCookie = pdwCookie;
				obj.m_NewFindDADelegate = handler;
				m_aEventSinkHelpers.Add(obj);
			}
		}
		/// <summary>
		/// Unadvise runs after RemoveAt, so if Unadvise throws, the helper is already gone from the
		/// list even though it may still be connected.
		/// </summary>
		public void remove_NewFindDA(__DocDesignerAnalyzer_NewFindDAEventHandler handler)
		{
			lock (this)
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int num = 0;
				if (0 >= count)
				{
					return;
				}
				do
				{
					__DocDesignerAnalyzer_SinkHelper obj = (__DocDesignerAnalyzer_SinkHelper)m_aEventSinkHelpers[num];
					if (obj.m_NewFindDADelegate != null && obj.m_NewFindDADelegate.Equals(handler))
					{
						m_aEventSinkHelpers.RemoveAt(num);
						m_ConnectionPoint.Unadvise(obj.m_dwCookie);
						if (count <= 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
					num++;
				}
				while (num != count);
			}
		}
		/// <summary>
		/// The Refresh handler's helper is added to the list only after Advise succeeds.
		/// </summary>
		public void add_Refresh(__DocDesignerAnalyzer_RefreshEventHandler handler)
		{
			lock (this)
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__DocDesignerAnalyzer_SinkHelper obj = new __DocDesignerAnalyzer_SinkHelper();
				int pdwCookie = 0;
				m_ConnectionPoint.Advise(obj, out pdwCookie);
				obj.m_dwCookie = pdwCookie;
				obj.m_RefreshDelegate = handler;
				m_aEventSinkHelpers.Add(obj);
			}
		}
		/// <summary>
		/// The null check skips helpers advised for other events, whose Refresh delegate is never
		/// set.
		/// </summary>
		public void remove_Refresh(__DocDesignerAnalyzer_RefreshEventHandler handler)
		{
			lock (this)
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int num = 0;
				if (0 >= count)
				{
					return;
				}
				do
				{
					__DocDesignerAnalyzer_SinkHelper obj = (__DocDesignerAnalyzer_SinkHelper)m_aEventSinkHelpers[num];
					if (obj.m_RefreshDelegate != null && obj.m_RefreshDelegate.Equals(handler))
					{
						m_aEventSinkHelpers.RemoveAt(num);
						m_ConnectionPoint.Unadvise(obj.m_dwCookie);
						if (count <= 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
					num++;
				}
				while (num != count);
			}
		}
		/// <summary>
		/// Same advise sequence as the other adds, with only the CollapseAll delegate stored on the
		/// helper.
		/// </summary>
		public void add_CollapseAll(__DocDesignerAnalyzer_CollapseAllEventHandler handler)
		{
			lock (this)
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__DocDesignerAnalyzer_SinkHelper obj = new __DocDesignerAnalyzer_SinkHelper();
				int pdwCookie = 0;
				m_ConnectionPoint.Advise(obj, out pdwCookie);
				obj.m_dwCookie = pdwCookie;
				obj.m_CollapseAllDelegate = handler;
				m_aEventSinkHelpers.Add(obj);
			}
		}
		/// <summary>
		/// The count used to decide on release covers every event's helpers, so removing the last
		/// CollapseAll handler keeps the connection point while others remain.
		/// </summary>
		public void remove_CollapseAll(__DocDesignerAnalyzer_CollapseAllEventHandler handler)
		{
			lock (this)
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int num = 0;
				if (0 >= count)
				{
					return;
				}
				do
				{
					__DocDesignerAnalyzer_SinkHelper obj = (__DocDesignerAnalyzer_SinkHelper)m_aEventSinkHelpers[num];
					if (obj.m_CollapseAllDelegate != null && obj.m_CollapseAllDelegate.Equals(handler))
					{
						m_aEventSinkHelpers.RemoveAt(num);
						m_ConnectionPoint.Unadvise(obj.m_dwCookie);
						if (count <= 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
					num++;
				}
				while (num != count);
			}
		}
		/// <summary>
		/// A new helper and cookie are created even if an equal ExpandAll handler is already
		/// registered.
		/// </summary>
		public void add_ExpandAll(__DocDesignerAnalyzer_ExpandAllEventHandler handler)
		{
			lock (this)
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__DocDesignerAnalyzer_SinkHelper obj = new __DocDesignerAnalyzer_SinkHelper();
				int pdwCookie = 0;
				m_ConnectionPoint.Advise(obj, out pdwCookie);
				obj.m_dwCookie = pdwCookie;
				obj.m_ExpandAllDelegate = handler;
				m_aEventSinkHelpers.Add(obj);
			}
		}
		/// <summary>
		/// Returns at once when the list is null, which is the state before the first add and after
		/// the last helper is removed.
		/// </summary>
		public void remove_ExpandAll(__DocDesignerAnalyzer_ExpandAllEventHandler handler)
		{
			lock (this)
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int num = 0;
				if (0 >= count)
				{
					return;
				}
				do
				{
					__DocDesignerAnalyzer_SinkHelper obj = (__DocDesignerAnalyzer_SinkHelper)m_aEventSinkHelpers[num];
					if (obj.m_ExpandAllDelegate != null && obj.m_ExpandAllDelegate.Equals(handler))
					{
						m_aEventSinkHelpers.RemoveAt(num);
						m_ConnectionPoint.Unadvise(obj.m_dwCookie);
						if (count <= 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
					num++;
				}
				while (num != count);
			}
		}
		/// <summary>
		/// Advising ClearAll may re-create the connection point if the last remove released it.
		/// </summary>
		public void add_ClearAll(__DocDesignerAnalyzer_ClearAllEventHandler handler)
		{
			lock (this)
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__DocDesignerAnalyzer_SinkHelper obj = new __DocDesignerAnalyzer_SinkHelper();
				int pdwCookie = 0;
				m_ConnectionPoint.Advise(obj, out pdwCookie);
				obj.m_dwCookie = pdwCookie;
				obj.m_ClearAllDelegate = handler;
				m_aEventSinkHelpers.Add(obj);
			}
		}
		/// <summary>
		/// Releasing the connection point is tied to removing the last helper of any event, not the
		/// last ClearAll helper.
		/// </summary>
		public void remove_ClearAll(__DocDesignerAnalyzer_ClearAllEventHandler handler)
		{
			lock (this)
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int num = 0;
				if (0 >= count)
				{
					return;
				}
				do
				{
					__DocDesignerAnalyzer_SinkHelper obj = (__DocDesignerAnalyzer_SinkHelper)m_aEventSinkHelpers[num];
					if (obj.m_ClearAllDelegate != null && obj.m_ClearAllDelegate.Equals(handler))
					{
						m_aEventSinkHelpers.RemoveAt(num);
						m_ConnectionPoint.Unadvise(obj.m_dwCookie);
						if (count <= 1)
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
					num++;
				}
				while (num != count);
			}
		}
		/// <summary>
		/// Calls Finalize and then GC.SuppressFinalize, so the runtime will not run the finalizer
		/// again after an explicit Dispose.
		/// </summary>
		public void Dispose()
		{
			Finalize();
			GC.SuppressFinalize(this);
		}
	}
}
