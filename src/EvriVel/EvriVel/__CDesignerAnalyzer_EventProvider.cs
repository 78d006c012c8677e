/*
 * Connects .NET delegates to COM connection-point events for four events: MenuPopupAsked,
 * OperationAsked, BrowseInCodeAsked and BrowseInCodeDiffSize. The constructor keeps only a weak
 * reference to the source's IConnectionPointContainer. The first add call runs Init, which finds
 * the connection point for the fixed interface GUID and creates the sink list. Each add advises a
 * new sink helper holding one delegate and its cookie. Each remove unadvises the first helper with
 * an equal delegate and, if it was the last helper, releases the connection point. Every add and
 * remove locks on the instance, so they run one at a time.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Security;
using System.Collections;
namespace EvriVel
{
	[SuppressUnmanagedCodeSecurity]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	internal sealed partial class __CDesignerAnalyzer_EventProvider : __CDesignerAnalyzer_Event, IDisposable
	{
		/// <summary>
		/// Held weakly so this provider does not keep the COM event source alive; trackResurrection
		/// is false, so the target is lost as soon as it is collected.
		/// </summary>
		private WeakReference m_wkConnectionPointContainer;
		/// <summary>
		/// Holds one sink helper per successful add call across all four events; it is null before
		/// Init and again after the last helper is removed.
		/// </summary>
		private ArrayList m_aEventSinkHelpers;
		/// <summary>
		/// Set by Init and reset to null together with the list, so a null value here means the
		/// next add must run Init again.
		/// </summary>
		private IConnectionPoint m_ConnectionPoint;
		public __CDesignerAnalyzer_EventProvider(object RCWConnectionContainer)
		{
			m_wkConnectionPointContainer = new WeakReference((IConnectionPointContainer)RCWConnectionContainer, trackResurrection: false);
		}
		/// <summary>
		/// Reached only under the lock while m_ConnectionPoint is null; it casts the weak
		/// reference's Target directly, so the container must still be alive when the first handler
		/// is added.
		/// </summary>
		private void Init()
		{
			IConnectionPoint ppCP = null;
			Guid riid = new Guid(new byte[16]
			{
				31,
				196,
				247,
				247,
				244,
				180,
				38,
				68,
				132,
				47,
				193,
				7,
				180,
				65,
				156,
				129
			});
			((IConnectionPointContainer)m_wkConnectionPointContainer.Target).FindConnectionPoint(ref riid, out ppCP);
			m_ConnectionPoint = (IConnectionPoint)ppCP;
			m_aEventSinkHelpers = new ArrayList();
		}
		public void add_MenuPopupAsked(__CDesignerAnalyzer_MenuPopupAskedEventHandler handler)
		{
			lock (this)
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				// Each call builds a new helper, so adding the same handler twice gives two
				// advised sinks and takes two removes to undo.
				__CDesignerAnalyzer_SinkHelper obj = new __CDesignerAnalyzer_SinkHelper();
				int pdwCookie = 0;
				// Advise runs before the helper is stored, so if it throws the list is unchanged;
				// the cookie it returns is the only key Unadvise accepts later.
				m_ConnectionPoint.Advise(obj, out pdwCookie);
				obj.m_dwCookie = pdwCookie;
				obj.m_MenuPopupAskedDelegate = handler;
				m_aEventSinkHelpers.Add(obj);
			}
		}
		/// <summary>
		/// Scans the shared list for the first helper whose MenuPopupAsked delegate equals the
		/// handler; a null or empty list, or a handler never added, leaves all state unchanged.
		/// </summary>
		public void remove_MenuPopupAsked(__CDesignerAnalyzer_MenuPopupAskedEventHandler handler)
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
					__CDesignerAnalyzer_SinkHelper obj = (__CDesignerAnalyzer_SinkHelper)m_aEventSinkHelpers[num];
					if (obj.m_MenuPopupAskedDelegate != null && obj.m_MenuPopupAskedDelegate.Equals(handler))
					{
						m_aEventSinkHelpers.RemoveAt(num);
						m_ConnectionPoint.Unadvise(obj.m_dwCookie);
						// count is the list size before RemoveAt and includes helpers of every
						// event, so the connection point is released only when this was the sole
						// helper; with one MenuPopupAsked and one OperationAsked helper, the first
						// remove sees 2 and keeps it, the second sees 1 and releases.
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
		/// Follows the same steps as add_MenuPopupAsked, but the new helper carries only the
		/// OperationAsked delegate, so no helper serves two events.
		/// </summary>
		public void add_OperationAsked(__CDesignerAnalyzer_OperationAskedEventHandler handler)
		{
			lock (this)
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__CDesignerAnalyzer_SinkHelper obj = new __CDesignerAnalyzer_SinkHelper();
				int pdwCookie = 0;
				m_ConnectionPoint.Advise(obj, out pdwCookie);
				obj.m_dwCookie = pdwCookie;
				obj.m_OperationAskedDelegate = handler;
				m_aEventSinkHelpers.Add(obj);
			}
		}
		/// <summary>
		/// Helpers created for other events have a null OperationAsked delegate, so the null check
		/// skips them and the Equals call is made only on helpers from add_OperationAsked.
		/// </summary>
		public void remove_OperationAsked(__CDesignerAnalyzer_OperationAskedEventHandler handler)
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
					__CDesignerAnalyzer_SinkHelper obj = (__CDesignerAnalyzer_SinkHelper)m_aEventSinkHelpers[num];
					if (obj.m_OperationAskedDelegate != null && obj.m_OperationAskedDelegate.Equals(handler))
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
		/// The BrowseInCodeAsked handler gets its own advised helper and cookie, kept in the same
		/// list as the other events' helpers.
		/// </summary>
		public void add_BrowseInCodeAsked(__CDesignerAnalyzer_BrowseInCodeAskedEventHandler handler)
		{
			lock (this)
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__CDesignerAnalyzer_SinkHelper obj = new __CDesignerAnalyzer_SinkHelper();
				int pdwCookie = 0;
				m_ConnectionPoint.Advise(obj, out pdwCookie);
				obj.m_dwCookie = pdwCookie;
				obj.m_BrowseInCodeAskedDelegate = handler;
				m_aEventSinkHelpers.Add(obj);
			}
		}
		public void remove_BrowseInCodeAsked(__CDesignerAnalyzer_BrowseInCodeAskedEventHandler handler)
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
					__CDesignerAnalyzer_SinkHelper obj = (__CDesignerAnalyzer_SinkHelper)m_aEventSinkHelpers[num];
					if (obj.m_BrowseInCodeAskedDelegate != null && obj.m_BrowseInCodeAskedDelegate.Equals(handler))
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
		/// Needs the connection point that Init set up, which Init rebuilds if a remove has
		/// released it.
		/// </summary>
		public void add_BrowseInCodeDiffSize(__CDesignerAnalyzer_BrowseInCodeDiffSizeEventHandler handler)
		{
			lock (this)
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__CDesignerAnalyzer_SinkHelper obj = new __CDesignerAnalyzer_SinkHelper();
				int pdwCookie = 0;
				m_ConnectionPoint.Advise(obj, out pdwCookie);
				obj.m_dwCookie = pdwCookie;
				obj.m_BrowseInCodeDiffSizeDelegate = handler;
				m_aEventSinkHelpers.Add(obj);
			}
		}
		public void remove_BrowseInCodeDiffSize(__CDesignerAnalyzer_BrowseInCodeDiffSizeEventHandler handler)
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
					__CDesignerAnalyzer_SinkHelper obj = (__CDesignerAnalyzer_SinkHelper)m_aEventSinkHelpers[num];
					if (obj.m_BrowseInCodeDiffSizeDelegate != null && obj.m_BrowseInCodeDiffSizeDelegate.Equals(handler))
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
		/// Runs Finalize and then calls GC.SuppressFinalize, so the runtime will not call the
		/// finalizer for this object afterwards.
		/// </summary>
		public void Dispose()
		{
			Finalize();
			GC.SuppressFinalize(this);
		}
	}
}
