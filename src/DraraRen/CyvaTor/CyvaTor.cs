/*
 * Declares managed views of native COM interfaces, and none of the members has a managed body, so
 * every call is handed by the runtime callable wrapper to the native object behind it. Each
 * interface is matched to its native counterpart by its Guid. Early-bound calls reach the object
 * through vtable slots taken in declaration order, while the DispId values serve only late-bound
 * IDispatch callers, so reordering breaks the first kind of call and renumbering breaks the
 * second. Properties appear as get_ and set_ method pairs sharing one DispId, and most parameters
 * are by-reference in/out, so the native side may write back into the caller's variables.
 * CAppSettings references go into _CFormRestore and _CGridExSupport, and _CMultiMonitors hands out
 * CMultiMonitor references; nothing on the managed side enforces an order of calls, such as Init
 * before other members.
 */
namespace CyvaTor
{
    /// <summary>
    /// The attribute flags mark the interface as hidden, dual, non-extensible and dispatchable.
    /// Because it is dual, the order of members below must match the slot order in the type
    /// library; reordering, inserting or removing a member shifts every later call onto the wrong
    /// native entry.
    /// </summary>
    [System.Runtime.InteropServices.TypeLibType((System.Int16)(4304))]
    [System.Runtime.InteropServices.Guid("3BB1B1E9-DF76-4CF5-A945-569CB0095883")]
    [System.Runtime.InteropServices.ComImport()]
    public interface _CFileOpenSaveDialog
    {
        /// <summary>
        /// The optional parameters take their default values only when a caller omits them. Flags
        /// defaults to the value 2621440 of EFileOpenSaveFlags, and DefaultFilter defaults to 1.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809357)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Init([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string Filter, [System.Runtime.InteropServices.Optional, System.Runtime.InteropServices.DefaultParameterValue((System.Int16)1), System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref System.Int16 DefaultFilter, [System.Runtime.InteropServices.Optional, System.Runtime.InteropServices.DefaultParameterValue(""), System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string InitialDir, [System.Runtime.InteropServices.Optional, System.Runtime.InteropServices.DefaultParameterValue(""), System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string FileName, [System.Runtime.InteropServices.Optional, System.Runtime.InteropServices.DefaultParameterValue(""), System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string DialogTitle, [System.Runtime.InteropServices.Optional, System.Runtime.InteropServices.DefaultParameterValue(0), System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref System.Int32 HWndOwner, [System.Runtime.InteropServices.Optional, System.Runtime.InteropServices.DefaultParameterValue((EFileOpenSaveFlags)2621440), System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref EFileOpenSaveFlags Flags);

        /// <summary>
        /// The setter and the getter share one DispId because late-bound callers see them as a
        /// single CenterDialog property. The setter is declared before the getter here, and that
        /// order is part of the slot layout.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027084)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName()]
        void set_CenterDialog([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref bool p0);
		
        /// <summary>
        /// Reads CenterDialog back. Because there is no PreserveSig attribute, the runtime checks
        /// the native HRESULT, so a failure arrives as an exception and the Boolean is taken from
        /// the native out-value. A Boolean in a COM signature is marshalled by default as a
        /// VARIANT_BOOL, so true travels as -1 and false as 0.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027084)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName()]
        System.Boolean get_CenterDialog();

        /// <summary>
        /// Index is optional and defaults to 1 when omitted.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809358)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        string GetNextFileName([System.Runtime.InteropServices.Optional, System.Runtime.InteropServices.DefaultParameterValue((System.Int16)1), System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref System.Int16 Index);

        /// <summary>
        /// DialogType is an in/out reference, so pass a variable rather than a constant. The
        /// Boolean return is what the component reports for this call of Show.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809359)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        System.Boolean Show([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref EDialogType DialogType);
    }

    /// <summary>
    /// Carries the same TypeLibType flags as _CFileOpenSaveDialog, so the rule that members keep
    /// the type library's slot order applies here too. Init and the FileName property both carry a
    /// file name as a BSTR, and Compare returns an ECompareResult.
    /// </summary>
    [System.Runtime.InteropServices.TypeLibType((System.Int16)(4304))]
    [System.Runtime.InteropServices.Guid("95322AA3-3D9C-41B1-A576-A5F2548B7972")]
    [System.Runtime.InteropServices.ComImport()]
    public interface _CFileVersion
    {
        /// <summary>
        /// FileName is copied into a new BSTR for the call, and whatever the native side leaves in
        /// it is copied back into the caller's variable. When a caller passes the argument without
        /// ref, as C# allows on COM-imported interfaces, the compiler uses a temporary and any
        /// value written back is lost.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809352)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Init([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string FileName);

        /// <summary>
        /// Here the getter comes before the setter, which is the reverse of the order in
        /// _CFileOpenSaveDialog. Keep each interface's own order, because the slot layout depends
        /// on it.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027076)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName()]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        string get_FileName();

        /// <summary>
        /// Shares the DispId of get_FileName, so late-bound code sees one FileName property.
        /// Early-bound calls reach this setter through its own slot, directly after the getter's.
        /// The value travels as a by-reference BSTR, so the caller's string may also be changed by
        /// the call.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027076)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName()]
        void set_FileName([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string p0);

        /// <summary>
        /// CompareType defaults to eCompareType_FileVer when omitted. BaseVersionAsText is passed
        /// by reference in and out like the other parameters.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809353)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        ECompareResult Compare([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string BaseVersionAsText, [System.Runtime.InteropServices.Optional, System.Runtime.InteropServices.DefaultParameterValue(ECompareType.eCompareType_FileVer), System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref ECompareType CompareType);
    }

    /// <summary>
    /// Init and the AppSettings property both carry a CAppSettings reference marshalled as a plain
    /// interface pointer, while GetPosition and SavePosition take a form object late-bound. Across
    /// the declaration order the property DispIds fall from 1745027075 to 1745027072, but the
    /// vtable follows the declaration order, not those values.
    /// </summary>
    [System.Runtime.InteropServices.TypeLibType((System.Int16)(4304))]
    [System.Runtime.InteropServices.Guid("BF3C27D4-A706-4C0A-96FF-6762BA87B7A8")]
    [System.Runtime.InteropServices.ComImport()]
    public interface _CFormRestore
    {
        /// <summary>
        /// The return value is marshalled as a VARIANT (UnmanagedType.Struct), so callers receive
        /// it as object.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809348)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        object Init([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref CAppSettings AppSettings, [System.Runtime.InteropServices.Optional, System.Runtime.InteropServices.DefaultParameterValue(true), System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref System.Boolean CenteredByDefault);

        /// <summary>
        /// Takes the CAppSettings reference in and out as an interface pointer, so the runtime
        /// passes the native object behind the wrapper. If the native side hands back a different
        /// pointer, the caller's variable is updated to refer to it.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027075)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName()]
        void set_AppSettings([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref CAppSettings p0);

        /// <summary>
        /// Returns whatever CAppSettings pointer the native side hands back, wrapped by the runtime
        /// for managed use. For late-bound callers it pairs with set_AppSettings through the shared
        /// DispId 1745027075.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027075)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName()]
        CAppSettings get_AppSettings();

        /// <summary>
        /// CenteredByDefault is also an optional parameter of Init that defaults to true, so a
        /// caller who omits it there passes true. This setter sends its value as a VARIANT_BOOL
        /// through a by-reference parameter.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027074)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName()]
        void set_CenteredByDefault([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref bool p0);

        /// <summary>
        /// Declared after its setter, like every pair in this interface. Swapping the two would
        /// swap the native slot each call reaches, so a read would land on the setter's entry.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027074)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName()]
        System.Boolean get_CenteredByDefault();

        /// <summary>
        /// NeverStartMinimized uses a separate DispId from CenteredByDefault. Its setter and getter
        /// share that DispId.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027072)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName()]
        void set_NeverStartMinimized([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref bool p0);

        /// <summary>
        /// Keeps the setter-then-getter order used throughout this interface. The Boolean comes
        /// from the native out-value, and only after the runtime has checked the HRESULT of the
        /// call.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027072)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName()]
        System.Boolean get_NeverStartMinimized();

        /// <summary>
        /// The form is passed as IDispatch, so any late-bound form object can be given. GetPosition
        /// and SavePosition take the same argument.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809349)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void GetPosition([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)] ref object FormObject);

        /// <summary>
        /// Takes the same IDispatch form argument as GetPosition, and an IDispatch pointer is
        /// obtained for the object passed. Because the parameter is by reference, the caller's
        /// variable may hold a different object after the call.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809350)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void SavePosition([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)] ref object FormObject);
    }

    /// <summary>
    /// Holds Init, five int properties (hwnd, MaxHeight, MaxWidth, MinHeight, MinWidth) and
    /// Release. hwnd lists its getter first, while the four size properties list their setters
    /// first, and each pair keeps its own order in the vtable. The size values are plain 32-bit
    /// ints, and the managed declarations impose no range on them.
    /// </summary>
    [System.Runtime.InteropServices.TypeLibType((System.Int16)(4304))]
    [System.Runtime.InteropServices.Guid("A0CE8445-F49A-4872-A0D4-E3A1D4D6AA58")]
    [System.Runtime.InteropServices.ComImport()]
    public interface _CFormSizeConstraint
    {
        /// <summary>
        /// The window handle is declared as a 32-bit int, here and in the hwnd property.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809350)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Init([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int hwnd);

        /// <summary>
        /// Shares DispId 1745027077 with set_hwnd. Init takes the handle by reference, but this
        /// getter returns it by value.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027077)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName()]
        int get_hwnd();

        /// <summary>
        /// The handle goes by reference in and out, so after the call the caller's variable holds
        /// whatever int the native side leaves there.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027077)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName()]
        void set_hwnd([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int p0);

        /// <summary>
        /// The setter comes before its getter here, the reverse of the hwnd pair just above. Moving
        /// either one would shift the later slots of MaxWidth, MinHeight, MinWidth and Release.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027076)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName()]
        void set_MaxHeight([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int p0);
		
        /// <summary>
        /// The property DispIds descend by one per property, from hwnd at 1745027077 down to
        /// MinWidth at 1745027073. Only late-bound calls use them.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027076)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName()]
        int get_MaxHeight();

        /// <summary>
        /// Takes the width by reference. A caller that passes an int expression without ref gets a
        /// compiler temporary, so a value written back by the native side is not seen.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027075)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName()]
        void set_MaxWidth([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int p0);
		
        /// <summary>
        /// Shares DispId 1745027075 with set_MaxWidth, so late-bound callers see the two as a
        /// single MaxWidth property.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027075)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName()]
        int get_MaxWidth();

        /// <summary>
        /// The managed declarations set no relation between MinHeight and MaxHeight. A caller may
        /// pass a minimum of 500 together with a maximum of 300, and both ints are marshalled
        /// unchanged.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027074)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName()]
        void set_MinHeight([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int p0);
		
        /// <summary>
        /// Returns MinHeight as an int. With no PreserveSig attribute, a failing native call raises
        /// an exception instead of returning a value.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027074)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName()]
        int get_MinHeight();

        /// <summary>
        /// This is the last setter before Release, and it takes the width by reference in and out
        /// like the other size setters.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027073)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName()]
        void set_MinWidth([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int p0);
		
        /// <summary>
        /// Sits in the slot directly before Release, so inserting a member between them would send
        /// Release calls to the wrong native entry.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027073)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName()]
        int get_MinWidth();

        /// <summary>
        /// Release is a member of this interface. It is not the IUnknown Release of the runtime
        /// callable wrapper.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809351)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Release();
    }

    /// <summary>
    /// Has one method, which takes a grid object late-bound and a title string. Its vtable
    /// therefore holds that method in the slot right after the seven inherited from IUnknown and
    /// IDispatch.
    /// </summary>
    [System.Runtime.InteropServices.TypeLibType((System.Int16)(4304))]
    [System.Runtime.InteropServices.Guid("214ADCDB-1B39-468E-8B47-3D3915C47C12")]
    [System.Runtime.InteropServices.ComImport()]
    public interface _CGridExPPreview
    {
        /// <summary>
        /// The grid is passed late-bound as IDispatch, together with a title string.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809344)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void RunPrintPreview([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)] ref object GridExObject, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string Title);
    }

    /// <summary>
    /// Init takes a CAppSettings reference, and the other six methods each take the grid as a
    /// late-bound IDispatch argument named grdX. An int index must be cast to fit the Int16
    /// parameters, and in an unchecked context (short)40000 wraps to -25536 without an exception.
    /// </summary>
    [System.Runtime.InteropServices.TypeLibType((System.Int16)(4304))]
    [System.Runtime.InteropServices.Guid("6162284E-04AE-4F71-A857-FC6BFAF5F281")]
    [System.Runtime.InteropServices.ComImport()]
    public interface _CGridExSupport
    {
        /// <summary>
        /// Init takes the CAppSettings instance, declared as a plain interface pointer rather than
        /// IDispatch.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809344)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Init([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref CAppSettings AppSettingsObject);

        /// <summary>
        /// Takes only the grid. The IDispatch pointer for grdX is obtained from the object passed,
        /// and the by-reference parameter lets the native side replace the object held in the
        /// caller's variable.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809345)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void ShowFields([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)] ref object grdX);

        /// <summary>
        /// iTab is a 16-bit short, as are ColIndex and GroupIndex below.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809346)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void GroupBy([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)] ref object grdX, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref short iTab);

        /// <summary>
        /// Takes the grid alone, like ShowFields. In this interface the DispIds run from 1610809344
        /// for Init to 1610809350 in declaration order, one per method.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809347)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Sort([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)] ref object grdX);

        /// <summary>
        /// HideCol is optional and defaults to true when omitted.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809348)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void GroupByThisColumn([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)] ref object grdX, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref short ColIndex, [System.Runtime.InteropServices.Optional, System.Runtime.InteropServices.DefaultParameterValue(true), System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref bool HideCol);

        /// <summary>
        /// ShowCol is optional and defaults to true when omitted.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809349)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void RemoveGroup([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)] ref object grdX, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref short GroupIndex, [System.Runtime.InteropServices.Optional, System.Runtime.InteropServices.DefaultParameterValue(true), System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref bool ShowCol);

        /// <summary>
        /// IsReplace is passed as a Boolean reference, in and out.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809350)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void ShowFieldsForExtendedFind([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)] ref object grdX, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref bool IsReplace);
    }

    /// <summary>
    /// Holds Init, three properties (CallerHWnd, FileName, WindowName), three Show methods and
    /// Shutdown. Every property pair here lists its setter before its getter, unlike FileName in
    /// _CFileVersion.
    /// </summary>
    [System.Runtime.InteropServices.TypeLibType((System.Int16)(4304))]
    [System.Runtime.InteropServices.Guid("9662C5B7-1C19-43C8-A6B1-9C76EF582959")]
    [System.Runtime.InteropServices.ComImport()]
    public interface _CHtmlHelp
    {
        /// <summary>
        /// Takes the file name as an in/out BSTR. FileName is also a property below, with its own
        /// DispId 1745027073, separate from Init's.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809347)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Init([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string FileName);

        /// <summary>
        /// CallerHWnd is a 32-bit int, matching the other handle members in this file.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027074)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName()]
        void set_CallerHWnd([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int p0);
		
        /// <summary>
        /// Returns CallerHWnd as a 32-bit int. Late-bound callers reach this getter and
        /// set_CallerHWnd under one DispId, 1745027074.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027074)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName()]
        int get_CallerHWnd();

        /// <summary>
        /// Replaces FileName through a by-reference BSTR. A null string is sent as a null BSTR
        /// rather than an empty one, and how either is treated depends on the native object.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027073)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName()]
        void set_FileName([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string p0);

        /// <summary>
        /// The marshaller copies the returned BSTR into a new managed string and frees the BSTR, so
        /// the caller owns only the managed copy.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027073)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName()]
        string get_FileName();

        /// <summary>
        /// WindowName follows the same setter-then-getter order and BSTR marshalling as FileName,
        /// under DispId 1745027072.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027072)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName()]
        void set_WindowName([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string p0);
		
        /// <summary>
        /// Returns the WindowName text. A null BSTR from the native side comes back as a null
        /// string, not an empty one.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027072)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName()]
        string get_WindowName();

        /// <summary>
        /// Takes no arguments. With no PreserveSig attribute, a failing HRESULT from the native
        /// call is raised as an exception rather than ignored.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809348)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void ShowContents();

        /// <summary>
        /// Also takes no arguments and sits in the slot after ShowContents. The three Show methods
        /// have consecutive DispIds, from 1610809348 to 1610809350.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809349)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void ShowIndex();

        /// <summary>
        /// Topic is an in/out BSTR, so a caller's variable may hold a different string after the
        /// call.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809350)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void ShowTopic([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string Topic);

        /// <summary>
        /// Declared last, so early-bound calls reach it by that position, while late-bound calls
        /// use DispId 1610809352.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809352)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Shutdown();
    }

    /// <summary>
    /// Both methods take a DAO.Database and an Int16 Index by reference. One returns a BSTR string,
    /// and the other takes a further Code string and returns a VARIANT. No parameter is optional,
    /// so every argument must be supplied. DispIds are scoped to their interface, so reusing
    /// 1610809344 here and in the two grid interfaces does not clash.
    /// </summary>
    [System.Runtime.InteropServices.TypeLibType((System.Int16)(4304))]
    [System.Runtime.InteropServices.Guid("8EDB5A12-6ECF-4423-8477-F91FB52306B9")]
    [System.Runtime.InteropServices.ComImport()]
    public interface _CMCPBuffers
    {
        /// <summary>
        /// The parameters carry no explicit In or Out attributes, but by-reference parameters
        /// marshal in both directions by default, so the effect matches the in/out parameters
        /// elsewhere. The Database goes as an interface pointer, and the returned BSTR becomes a
        /// managed string.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809344)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        string GetMCPBuffer([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref DAO.Database gDbCode, ref System.Int16 Index);

        /// <summary>
        /// LetMCPBuffer returns a VARIANT, marshalled as object, and takes the Code text as a BSTR.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809345)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        object LetMCPBuffer([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref DAO.Database gDbCode, ref System.Int16 Index, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string Code);
    }

    /// <summary>
    /// The members take their arguments by value with In, unlike the by-reference parameters
    /// elsewhere, so constants and expressions can be passed directly and nothing is written back.
    /// Three of the four members return a CMultiMonitor reference: two parameterised property
    /// getters and MonitorForPoint. Refresh returns nothing.
    /// </summary>
    [System.Runtime.InteropServices.TypeLibType((System.Int16)(4304))]
    [System.Runtime.InteropServices.Guid("F3181292-AE75-4F74-A570-161C6F4DF6B2")]
    [System.Runtime.InteropServices.ComImport()]
    public interface _CMultiMonitors
    {
        /// <summary>
        /// The getter takes a window handle as a 32-bit int and returns a CMultiMonitor interface.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027079)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName()]
        CMultiMonitor get_MonitorForWindow([System.Runtime.InteropServices.In] int hwnd);

        /// <summary>
        /// The getter takes an Index and returns a CMultiMonitor interface, through the same kind
        /// of property getter as MonitorForWindow.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027072)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName()]
        CMultiMonitor get_Monitor([System.Runtime.InteropServices.In] int Index);

        /// <summary>
        /// Refresh is declared after both getters, and its slot position follows from that order.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809355)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Refresh();

        /// <summary>
        /// The monitor that holds the screen point (x, y); the DispId is new, no file gives it.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809356)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        CMultiMonitor MonitorForPoint([System.Runtime.InteropServices.In] int x, [System.Runtime.InteropServices.In] int y);
    }
}
