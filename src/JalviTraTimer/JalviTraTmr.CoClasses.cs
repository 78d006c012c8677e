namespace JalviTraTimer
{
	using System;
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;

	/// <summary>
	/// The coclass interface callers declare and create (New CTimer): the default interface _CTimer
	/// joined with the events of __CTimer.
	/// </summary>
	[ComImport, Guid("B140DB93-6184-415C-B861-CD5E1AE0D89C"), CoClass(typeof(CTimerClass))]
	public interface CTimer : _CTimer, __CTimer_Event
	{
	}

	/// <summary>
	/// The managed events of the source interface __CTimer; the runtime hands each subscription to
	/// __CTimer_EventProvider.
	/// </summary>
	[ComEventInterface(typeof(__CTimer), typeof(__CTimer_EventProvider))]
	[TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
	public interface __CTimer_Event
	{
		event __CTimer_ThatTimeEventHandler ThatTime;
	}

	public partial class CTimerClass
	{
		[method: MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern event __CTimer_ThatTimeEventHandler ThatTime;
	}

	internal sealed partial class __CTimer_EventProvider
	{
		event __CTimer_ThatTimeEventHandler __CTimer_Event.ThatTime { add { add_ThatTime(value); } remove { remove_ThatTime(value); } }

		/// <summary>
		/// Releases the event source connection that Dispose lets go: every sink still advised is
		/// unadvised, and the connection point is released, as the last remove_ThatTime does.
		/// </summary>
		private void Finalize()
		{
			lock (this)
			{
				if (m_ConnectionPoint == null)
					return;
				foreach (__CTimer_SinkHelper helper in m_aEventSinkHelpers)
					m_ConnectionPoint.Unadvise(helper.m_dwCookie);
				Marshal.ReleaseComObject(m_ConnectionPoint);
				m_ConnectionPoint = null;
				m_aEventSinkHelpers = null;
			}
		}
	}

	[ComImport, Guid("F0F97324-7EF6-4C8A-90B4-A08FD92C97B3"), CoClass(typeof(GSubclassClass))]
	public interface GSubclass : _GSubclass
	{
	}

	[ComImport, Guid("7B2E43AC-8577-4C24-9F64-11F9BBB71D9F"), CoClass(typeof(ISubclassClass))]
	public interface ISubclass : _ISubclass
	{
	}
}
