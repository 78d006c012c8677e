namespace RenvaRel
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The coclass interface that callers declare and create (New CTabOrderDesigner): the default
    /// interface _CTabOrderDesigner joined with the events of __CTabOrderDesigner.
    /// </summary>
    [ComImport, Guid("6BAA8F5B-BA54-4D0E-83C5-820A9A34E3DB"), CoClass(typeof(CTabOrderDesignerClass))]
    public interface CTabOrderDesigner : _CTabOrderDesigner, __CTabOrderDesigner_Event
    {
    }

    /// <summary>
    /// The managed events of the source interface __CTabOrderDesigner; the runtime hands each
    /// subscription to __CTabOrderDesigner_EventProvider. Mono has no event providers: it calls the
    /// component's own implementation of this interface, found by the Guid. The refs of AddItemToList,
    /// GetNewOrder and Init (here and in RenvaRel.cs) carry no [In, Out]: Mono hands nothing in through them.
    /// </summary>
    [ComEventInterface(typeof(__CTabOrderDesigner), typeof(__CTabOrderDesigner_EventProvider)), TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    [Guid("5C2E9A17-8B34-4F0D-A6E1-93D7B0C4F812")]
    public interface __CTabOrderDesigner_Event
    {
        event __CTabOrderDesigner_SelectControlEventHandler SelectControl;
        event __CTabOrderDesigner_ReloadControlsEventHandler ReloadControls;
        event __CTabOrderDesigner_ApplyOrderEventHandler ApplyOrder;
    }

    /// <summary>
    /// The tab order designer's COM class; its GUID is this declaration's own, the DispIds repeat
    /// those of _CTabOrderDesigner.
    /// </summary>
    [ComImport, Guid("27CB6303-8D58-4795-836A-D93BCE8E5846"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate), ComSourceInterfaces("RenvaRel.__CTabOrderDesigner\0\0")]
    public class CTabOrderDesignerClass : _CTabOrderDesigner, CTabOrderDesigner, __CTabOrderDesigner_Event
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020000)]
        public virtual extern void AddItemToList(ref bool TabStop, ref bool NoTabIndex, [MarshalAs(UnmanagedType.BStr)] ref string Name, [MarshalAs(UnmanagedType.BStr)] ref string SignificantProperty, ref short Index, ref int Left, ref int Top);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020001)]
        public virtual extern void FinishedAdding();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020002)]
        public virtual extern void GetNewOrder(ref short Position, [MarshalAs(UnmanagedType.BStr)] ref string ControlName, ref short Index, ref bool TabStop);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020003)]
        public virtual extern bool GetOption();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020004)]
        public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE oDTE, [MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.BStr)] ref string DesignerName);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020005)]
        public virtual extern short ListCount();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020006)]
        public virtual extern void Shutdown();
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CTabOrderDesigner_SelectControlEventHandler SelectControl;
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CTabOrderDesigner_ReloadControlsEventHandler ReloadControls;
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CTabOrderDesigner_ApplyOrderEventHandler ApplyOrder;
    }

    /// <summary>
    /// Receives the designer's event calls and forwards each to the delegate that is set; a sink
    /// carries the delegate of one event only.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class __CTabOrderDesigner_SinkHelper : __CTabOrderDesigner
    {
        public __CTabOrderDesigner_SelectControlEventHandler m_SelectControlDelegate;
        public __CTabOrderDesigner_ReloadControlsEventHandler m_ReloadControlsDelegate;
        public __CTabOrderDesigner_ApplyOrderEventHandler m_ApplyOrderDelegate;

        internal __CTabOrderDesigner_SinkHelper()
        {
        }

        public void SelectControl(ref string Name)
        {
            if (m_SelectControlDelegate != null)
            {
                m_SelectControlDelegate(ref Name);
            }
        }

        public void ReloadControls(ref bool OnlyWithTabStop, ref bool ShowLabels)
        {
            if (m_ReloadControlsDelegate != null)
            {
                m_ReloadControlsDelegate(ref OnlyWithTabStop, ref ShowLabels);
            }
        }

        public void ApplyOrder()
        {
            if (m_ApplyOrderDelegate != null)
            {
                m_ApplyOrderDelegate();
            }
        }
    }

    /// <summary>
    /// Advises one sink per handler on the __CTabOrderDesigner connection point.
    /// </summary>
    internal sealed class __CTabOrderDesigner_EventProvider : WelsaZo.ConnectionPointEventProvider, __CTabOrderDesigner_Event
    {
        public __CTabOrderDesigner_EventProvider(object container) : base(container, typeof(__CTabOrderDesigner).GUID)
        {
        }

        public event __CTabOrderDesigner_SelectControlEventHandler SelectControl
        {
            add { Advise(new __CTabOrderDesigner_SinkHelper { m_SelectControlDelegate = value }, value); }
            remove { Unadvise(value); }
        }

        public event __CTabOrderDesigner_ReloadControlsEventHandler ReloadControls
        {
            add { Advise(new __CTabOrderDesigner_SinkHelper { m_ReloadControlsDelegate = value }, value); }
            remove { Unadvise(value); }
        }

        public event __CTabOrderDesigner_ApplyOrderEventHandler ApplyOrder
        {
            add { Advise(new __CTabOrderDesigner_SinkHelper { m_ApplyOrderDelegate = value }, value); }
            remove { Unadvise(value); }
        }
    }
}
