/*
 * Declares the managed COM interop surface for a timer coclass and a window-subclassing coclass,
 * and carries the timer's ThatTime event from COM to .NET delegates. The provider adds a
 * subscription by lazily locating the source's connection point, creating one sink helper per
 * handler and calling Advise. It keeps the returned cookie on the helper. When the COM source
 * raises event DispId 1 through the __CTimer dispinterface, the sink's ThatTime forwards it to the
 * stored delegate. Removing a subscription calls Unadvise with that cookie and drops the
 * connection point when the last sink goes, so a later subscription starts from Init again.
 */
namespace JalviTraTimer
{
	using System;
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;
	using System.Runtime.InteropServices.ComTypes;
	using System.Collections;


	/// <summary>
	/// One instance exists per subscribed handler. The connection point calls it through __CTimer,
	/// and it forwards to a single delegate.
	/// </summary>
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	[ClassInterface(ClassInterfaceType.None)]
	public sealed class __CTimer_SinkHelper : __CTimer
	{
		/// <summary>
		/// Cookie returned by Advise. It is kept so that remove_ThatTime can pass it to Unadvise
		/// for exactly this sink.
		/// </summary>
		public int m_dwCookie;
		#region __CTimer Members

		/// <summary>
		/// Set only after Advise has returned, so an event may reach the sink before a handler is
		/// attached.
		/// </summary>
		public __CTimer_ThatTimeEventHandler m_ThatTimeDelegate;

		public void ThatTime()
		{
			// Covers that window after Advise and any sink whose delegate is still unset; such
			// calls do nothing.
			if (m_ThatTimeDelegate != null)
				m_ThatTimeDelegate();
		}

		#endregion

		internal __CTimer_SinkHelper()
		{
			m_dwCookie = 0;
			m_ThatTimeDelegate = null;
		}

	}

	internal sealed partial class __CTimer_EventProvider : __CTimer_Event, IDisposable
	{
		#region Constructor, Destructor

		/// <summary>
		/// The container is held through a weak reference, so the provider alone does not keep the
		/// COM object alive. A source that is not an IConnectionPointContainer fails this cast at
		/// once.
		/// </summary>
		public __CTimer_EventProvider(object RCWConnectionPoint)
		{
			m_wkConnectionPointContainer = new WeakReference((IConnectionPointContainer)RCWConnectionPoint, false);
		}

		/// <summary>
		/// Runs the cleanup directly, then tells the GC not to run the finalizer again for this
		/// object.
		/// </summary>
		public void Dispose()
		{
			this.Finalize();
			GC.SuppressFinalize(this);
		}

		private WeakReference m_wkConnectionPointContainer;
		/// <summary>
		/// Null until the first subscription, and null again after the last one is removed. The
		/// list and the connection point are created and cleared together.
		/// </summary>
		private ArrayList m_aEventSinkHelpers;
		private IConnectionPoint m_ConnectionPoint;
		#endregion

		#region Private Members
		/// <summary>
		/// Called lazily from add_ThatTime under the lock. It finds the connection point for the
		/// interface ID built below and starts an empty sink list.
		/// </summary>
		private void Init()
		{
			IConnectionPoint tmpConnectionPoint = null;
			Guid tmpIID;
			// The 16 bytes become the interface ID passed to FindConnectionPoint. Changing any
			// byte makes the lookup target a different interface.
			byte[] tmpBytes = new Byte[16];

			tmpBytes[0] = 150;
			tmpBytes[1] = 86;
			tmpBytes[2] = 46;
			tmpBytes[3] = 69;
			tmpBytes[4] = 70;
			tmpBytes[5] = 94;
			tmpBytes[6] = 73;
			tmpBytes[7] = 64;
			tmpBytes[8] = 155;
			tmpBytes[9] = 215;
			tmpBytes[10] = 199;
			tmpBytes[11] = 246;
			tmpBytes[12] = 218;
			tmpBytes[13] = 85;
			tmpBytes[14] = 201;
			tmpBytes[15] = 200;
			tmpIID = new Guid(tmpBytes);
			((IConnectionPointContainer)m_wkConnectionPointContainer.Target).FindConnectionPoint(ref tmpIID, out tmpConnectionPoint);
			m_ConnectionPoint = tmpConnectionPoint;
			m_aEventSinkHelpers = new ArrayList();
		}

		#endregion


		#region Event __CTimer_Event Members

		/// <summary>
		/// The lock serializes this method with remove_ThatTime, because both read and replace the
		/// connection point and the list. Subscribing the same delegate twice creates two separate
		/// sinks, so it is called twice per event.
		/// </summary>
		public void add_ThatTime(__CTimer_ThatTimeEventHandler theEvent)
		{
			lock(this)
			{
				if (m_ConnectionPoint == null)
					this.Init();
				__CTimer_SinkHelper Helper = new __CTimer_SinkHelper();
				int cookie = 0;
				m_ConnectionPoint.Advise(Helper, out cookie);
				Helper.m_dwCookie = cookie;
				Helper.m_ThatTimeDelegate = theEvent;
				m_aEventSinkHelpers.Add(Helper);
			}
		}
		/// <summary>
		/// Only the first sink whose delegate equals the argument is removed, so a handler added
		/// twice must be removed twice. A handler that was never added is ignored.
		/// </summary>
		public void remove_ThatTime(__CTimer_ThatTimeEventHandler theEvent)
		{
			lock(this)
			{
				if (m_aEventSinkHelpers != null)
				{
					int intCount = m_aEventSinkHelpers.Count;
					for(int index = 0; index < intCount; index++)
					{
						__CTimer_SinkHelper tmpSinkHelper = (__CTimer_SinkHelper) m_aEventSinkHelpers[index];
						if (tmpSinkHelper.m_ThatTimeDelegate != null && tmpSinkHelper.m_ThatTimeDelegate.Equals(theEvent))
						{
							m_aEventSinkHelpers.RemoveAt(index);
							m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
							// intCount is the count before removal, so 1 means the list is now
							// empty. The connection point is then released and both fields are
							// nulled, which makes the next add run Init again. If other sinks
							// remain, the connection point stays in use.
							if (intCount == 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							// The loop stops here because RemoveAt has shifted the items. Going on
							// with the old intCount would index past the end.
							break;
						}
					}
				}
			}
		}


		#endregion

	}

	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ClassInterface(ClassInterfaceType.None)]
	[ComSourceInterfaces("JalviTraTimer.__CTimer\0\0")]
	[Guid("7D8E6A7E-4AD3-4BD9-85CE-5E3ED9CCE612")]
	[ComImport]
	public partial class CTimerClass : CTimer, _CTimer, __CTimer_Event
	{
		// Methods
		[DispId(0x60030003)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void PulseTimer();
		
		// Properties
		[DispId(0x40030002)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Struct)]
		public virtual extern object get_Item();
		/// <summary>
		/// get_Item, set_Item and let_Item share DispId 0x40030002. They are three accessors of one
		/// COM property.
		/// </summary>
		[DispId(0x40030002)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void set_Item([In, MarshalAs(UnmanagedType.Struct)] ref object Item);
		[DispId(0x40030002)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void let_Item([In, MarshalAs(UnmanagedType.Struct)] ref object Item);
		/// <summary>
		/// get_Interval and set_Interval share DispId 0x68030001. The setter takes the new value by
		/// reference.
		/// </summary>
		[DispId(0x68030001)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern int get_Interval();
		[DispId(0x68030001)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void set_Interval([In, Out] ref int p0);
	}

	/// <summary>
	/// The members are numbered 0 to 2 and are passed to COM as plain integers.
	/// </summary>
	[Guid("5301C979-448D-4C5D-AB0D-2CCF25080AA7")]
	public enum EMsgResponse
	{
		emrConsume = 0,
		emrPostProcess = 1,
		emrPreprocess = 2
	}

	[TypeLibType(TypeLibTypeFlags.FAppObject | TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FPreDeclId)]
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("9154C498-9624-4A21-9DC0-E44AD5139167")]
	[ComImport]
	public class GSubclassClass : GSubclass, _GSubclass
	{
		// Methods
		[DispId(0x60030001)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void AttachMessage([In, Out, MarshalAs(UnmanagedType.Interface)] ref ISubclass iwp, [In] int hwnd, [In] int iMsg);
		/// <summary>
		/// DetachMessage has the same signature as AttachMessage: sink, window handle and message
		/// number.
		/// </summary>
		[DispId(0x60030002)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void DetachMessage([In, Out, MarshalAs(UnmanagedType.Interface)] ref ISubclass iwp, [In] int hwnd, [In] int iMsg);
		/// <summary>
		/// The wParam and lParam arguments are marshaled as 32-bit ints.
		/// </summary>
		[DispId(0x60030003)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern int CallOldWindowProc([In] int hwnd, [In] int iMsg, [In] int wParam, [In] int lParam);
	}

	[Guid("B8C1406F-D3FB-4E6E-AD85-76498C80CE4E")]
	[ComImport]
	[ClassInterface(ClassInterfaceType.None)]
	public class ISubclassClass : ISubclass, _ISubclass
	{
		// Methods
		[DispId(0x60030000)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern int WindowProc([In] int hwnd, [In] int iMsg, [In] int wParam, [In] int lParam);
	}

	/// <summary>
	/// The later members are the base value plus one and plus two: 13650 + 1 = 13651 and 13650 + 2
	/// = 13652.
	/// </summary>
	[Guid("E3815ED7-3EF8-4B7D-B99C-03074A944F67")]
	public enum EErrorTimer
	{
		eeBaseTimer = 13650,
		eeTooManyTimers = 13651,
		eeCantCreateTimer = 13652
	}

	/// <summary>
	/// FDual makes these methods callable both through the vtable and through IDispatch using the
	/// DispIds shown. Their DispIds match those on CTimerClass.
	/// </summary>
	[Guid("B140DB93-6184-415C-B861-CD5E1AE0D89C")]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	[ComImport]
	public interface _CTimer
	{
		// Methods
		[DispId(0x60030003)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void PulseTimer();
		// Properties
		[DispId(0x40030002)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Struct)]
		object get_Item();
		[DispId(0x40030002)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void set_Item([In, MarshalAs(UnmanagedType.Struct)] ref object Item);
		[DispId(0x40030002)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void let_Item([In, MarshalAs(UnmanagedType.Struct)] ref object Item);
		[DispId(0x68030001)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		int get_Interval();
		[DispId(0x68030001)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void set_Interval([In, Out] ref int p0);
	}

	[Guid("F0F97324-7EF6-4C8A-90B4-A08FD92C97B3")]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	[ComImport]
	public interface _GSubclass
	{
		// Methods
		[DispId(0x60030001)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void AttachMessage([In, Out, MarshalAs(UnmanagedType.Interface)] ref ISubclass iwp, [In] int hwnd, [In] int iMsg);
		[DispId(0x60030002)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void DetachMessage([In, Out, MarshalAs(UnmanagedType.Interface)] ref ISubclass iwp, [In] int hwnd, [In] int iMsg);
		[DispId(0x60030003)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		int CallOldWindowProc([In] int hwnd, [In] int iMsg, [In] int wParam, [In] int lParam);
	}

	[Guid("7B2E43AC-8577-4C24-9F64-11F9BBB71D9F")]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	[ComImport]
	public interface _ISubclass
	{
		// Methods
		[DispId(0x60030000)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		int WindowProc([In] int hwnd, [In] int iMsg, [In] int wParam, [In] int lParam);
	}

	/// <summary>
	/// A pure dispinterface, so the timer reaches sinks only through IDispatch::Invoke. ThatTime is
	/// dispatched as DispId 1.
	/// </summary>
	[Guid("452E5696-5E46-4049-9BD7-C7F6DA55C9C8")]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	[ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface __CTimer
	{
		// Methods
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(1)]
		void ThatTime();
	}

	/// <summary>
	/// Marked not COM-visible, so this delegate type is used only on the managed side, as the
	/// handler the sink helpers store.
	/// </summary>
	[ComVisible(false)]
	public delegate void __CTimer_ThatTimeEventHandler();
}
