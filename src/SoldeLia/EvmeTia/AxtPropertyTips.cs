/*
 * Wraps a COM tip-window object and turns its two timer callbacks into .NET delegate calls.
 * CPropertyTipsClass exposes the object's methods by dispatch id. __CPropertyTips_EventProvider
 * connects to the object's connection point only when the first handler is added. Each added
 * handler gets its own sink helper, advised separately, whose cookie is kept for later removal.
 * Removing the last sink releases the connection point so that the next add reconnects; every add
 * and remove locks on the provider instance.
 */
namespace EvmeTia
{
	using System;
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;

	// *****************************************************************************
	// Delegates for interface __CPropertyTips
	// *****************************************************************************
	[ComVisible(false)]
	public delegate void __CPropertyTips_OnTimerEventHandler();
	[ComVisible(false)]
	public delegate void __CPropertyTips_CloseOnTimerEventHandler();

	// *****************************************************************************
	// Helper class
	// *****************************************************************************
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	public sealed class __CPropertyTips_SinkHelper : __CPropertyTips
	{
		/// <summary>
		/// A sink is created per handler and given only one of the two delegates, so its other
		/// callback finds null and does nothing.
		/// </summary>
		public __CPropertyTips_OnTimerEventHandler m_OnTimerDelegate;
		public __CPropertyTips_CloseOnTimerEventHandler m_CloseOnTimerDelegate;
		/// <summary>
		/// Cookie returned by Advise; remove methods pass it to Unadvise to detach exactly this
		/// sink.
		/// </summary>
		public int m_dwCookie;

		#region Implemented members from interface __CPropertyTips

		/// <summary>
		/// Called by the COM source through the connection point; the null check lets a sink
		/// registered for CloseOnTimer ignore this event.
		/// </summary>
		public void OnTimer()
		{
			if (m_OnTimerDelegate != null)
				m_OnTimerDelegate();
		}

		public void CloseOnTimer()
		{
			if (m_CloseOnTimerDelegate != null)
				m_CloseOnTimerDelegate();
		}

		#endregion

		/// <summary>
		/// Internal, so only this assembly builds sinks; all fields start empty until an add method
		/// fills them.
		/// </summary>
		internal __CPropertyTips_SinkHelper()
		{
			m_dwCookie = 0;
			m_OnTimerDelegate = null;
			m_CloseOnTimerDelegate = null;
		}
	}

	// *****************************************************************************
	internal sealed partial class __CPropertyTips_EventProvider : __CPropertyTips_Event, IDisposable 
	{
		/// <summary>
		/// Set once by the constructor; the cast throws if the passed object is not a connection
		/// point container.
		/// </summary>
		private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
		/// <summary>
		/// Holds every advised sink for both events; null before the first add and again after the
		/// last removal.
		/// </summary>
		private System.Collections.ArrayList m_aEventSinkHelpers;
		/// <summary>
		/// Null means not connected, which is what makes the add methods call Init.
		/// </summary>
		private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

		/// <summary>
		/// Finds the connection point for the source interface and starts a fresh sink list, so
		/// after a full removal both are rebuilt together.
		/// </summary>
		private void Init()
		{
			System.Guid struid = new System.Guid(new byte[] { 0xFE, 0x41, 0x75, 0x6F, 0x96, 0x8C, 0xB7, 0x44, 0x8A, 0x90, 0x74, 0x60, 0xA4, 0x81, 0xBF, 0xB6 });
			System.Runtime.InteropServices.ComTypes.IConnectionPoint ConnectionPoint = null;
			m_ConnectionPointContainer.FindConnectionPoint(ref struid, out ConnectionPoint);
			m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint) ConnectionPoint;
			m_aEventSinkHelpers = new System.Collections.ArrayList();
		}

		#region Implemented events from interface __CPropertyTips_Event

		public void add_OnTimer(__CPropertyTips_OnTimerEventHandler value)
		{
			// Locking keeps the Init check, Advise and list insert atomic against concurrent adds
			// and removes.
			lock (this)
			{
				if (m_ConnectionPoint == null)
					Init();

				__CPropertyTips_SinkHelper EventSink = new __CPropertyTips_SinkHelper();
				int IID;
				// The delegate is stored only after Advise, so an event arriving in between
				// reaches a sink with a null delegate and is dropped.
				m_ConnectionPoint.Advise(EventSink, out IID);
				EventSink.m_dwCookie = IID;
				EventSink.m_OnTimerDelegate = (__CPropertyTips_OnTimerEventHandler)value;
				// The list keeps the sink reachable for COM callbacks and holds its cookie for
				// Unadvise.
				m_aEventSinkHelpers.Add(EventSink);
			}
		}

		public void remove_OnTimer(__CPropertyTips_OnTimerEventHandler value)
		{
			lock (this)
			{
				int index;
				if (m_aEventSinkHelpers != null)
				{
					// Count is taken before removal; the loop breaks right after RemoveAt, so
					// shifted indices are never read.
					int count = m_aEventSinkHelpers.Count;
					for (index = 0; index < count; index++)
					{
						__CPropertyTips_SinkHelper EventSink = (__CPropertyTips_SinkHelper)m_aEventSinkHelpers[index];
						// Only the first matching sink is removed: a handler added twice has two
						// sinks and cookies and needs two removals.
						if ((EventSink.m_OnTimerDelegate != null) && (EventSink.m_OnTimerDelegate.Equals(value) == true))
						{
							m_aEventSinkHelpers.RemoveAt(index);
							m_ConnectionPoint.Unadvise(EventSink.m_dwCookie);
							// Count is the size before removal and includes sinks of both events,
							// so 1 means the list is now empty. For example, one OnTimer plus one
							// CloseOnTimer sink gives count 2, and the connection stays open.
							if (count <= 1)
							{
								System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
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
		/// Same steps as add_OnTimer, but the delegate goes into the CloseOnTimer slot; both events
		/// share one list and connection point.
		/// </summary>
		public void add_CloseOnTimer(__CPropertyTips_CloseOnTimerEventHandler value)
		{
			lock (this)
			{
				if (m_ConnectionPoint == null)
					Init();

				__CPropertyTips_SinkHelper EventSink = new __CPropertyTips_SinkHelper();
				int IID;
				m_ConnectionPoint.Advise(EventSink, out IID);
				EventSink.m_dwCookie = IID;
				EventSink.m_CloseOnTimerDelegate = (__CPropertyTips_CloseOnTimerEventHandler)value;
				m_aEventSinkHelpers.Add(EventSink);
			}
		}

		public void remove_CloseOnTimer(__CPropertyTips_CloseOnTimerEventHandler value)
		{
			lock (this)
			{
				int index;
				if (m_aEventSinkHelpers != null)
				{
					int count = m_aEventSinkHelpers.Count;
					for (index = 0; index < count; index++)
					{
						__CPropertyTips_SinkHelper EventSink = (__CPropertyTips_SinkHelper)m_aEventSinkHelpers[index];
						// Only the CloseOnTimer slot is compared, so this cannot detach a sink
						// added for OnTimer.
						if ((EventSink.m_CloseOnTimerDelegate != null) && (EventSink.m_CloseOnTimerDelegate.Equals(value) == true))
						{
							m_aEventSinkHelpers.RemoveAt(index);
							m_ConnectionPoint.Unadvise(EventSink.m_dwCookie);
							if (count <= 1)
							{
								System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			}
		}

		#endregion

		/// <summary>
		/// Only stores the container; connecting waits for the first add.
		/// </summary>
		public __CPropertyTips_EventProvider(object container)
		{
			m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)container;
		}


		#region IDisposable Members

		public void Dispose()
		{
			Finalize();
			GC.SuppressFinalize(this);
		}

		#endregion
	}


	// *****************************************************************************
	// CoClass CPropertyTips
	// *****************************************************************************
	[ComImport]
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("ACE0BE7A-4D03-4A45-BC28-46A9F1DD8571")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ComSourceInterfaces("EvmeTia.__CPropertyTips\0\0")]
	public partial class CPropertyTipsClass : _CPropertyTips, CPropertyTips, __CPropertyTips_Event
	{
		/// <summary>
		/// Each member is an extern InternalCall stub that the runtime forwards to the COM object
		/// under the listed DispId.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030000)]
		public virtual extern bool Visible();
		/// <summary>
		/// Parameters are passed by reference, so the caller sees any value the object writes
		/// back; they carry no explicit In, Out, with which Mono hands them to a managed object empty.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030001)]
		public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE VBEObject, ref int hMainWnd);
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030002)]
		public virtual extern void Shutdown();
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030003)]
		public virtual extern void RemoveItems();
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030004)]
		public virtual extern void AddItem([MarshalAs(UnmanagedType.BStr)] ref string String1, [Optional, MarshalAs(UnmanagedType.BStr)] ref string String2);
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030005)]
		public virtual extern void ShowTipWindow(ref int X, ref int Y);
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030006)]
		public virtual extern void HideTipWindow();
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030007)]
		public virtual extern void StartTimer();
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030008)]
		public virtual extern void StopTimer();
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030009)]
		public virtual extern void SetTimerInterval(ref int iInterval);
	}
}
