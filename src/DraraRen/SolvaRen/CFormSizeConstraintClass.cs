/*
 * Declares a managed wrapper for a COM class, created from its GUID, that implements
 * `_CFormSizeConstraint`, `CFormSizeConstraint` and `_ISubclass`. Every member is `extern` with
 * `InternalCall`, so each call is forwarded to the COM object and no logic runs in managed code. A
 * window handle and minimum and maximum width and height are exposed as COM properties, each as a
 * `get_`/`set_` pair. Handles and message arguments travel as 32-bit ints.
 */
namespace SolvaRen {
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;

    [ComImport()]
    [Guid("AA65BFD6-5BF3-4893-BF2B-A2E2DA8FC4FE")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    public class CFormSizeConstraintClass : _CFormSizeConstraint, CFormSizeConstraint, _ISubclass {

        /// <summary>
        /// The handle is marked `[In][Out] ref`, so the COM side may write a value back into the
        /// caller's variable.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809358)]
        public virtual extern void Init([In] [Out] ref int hwnd);

        /// <summary>
        /// `get_hwnd` and `set_hwnd` share dispatch ID 1745027085, which is how COM joins them into
        /// one property. Each later `get_`/`set_` pair likewise shares one ID.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027085)]
        public virtual extern int get_hwnd();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027085)]
        public virtual extern void set_hwnd([In] [Out] ref int p0);

        /// <summary>
        /// Setters take the new value by reference rather than by value, so callers must pass a
        /// variable, not a literal.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027084)]
        public virtual extern void set_MaxHeight([In] [Out] ref int p0);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027084)]
        public virtual extern int get_MaxHeight();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027083)]
        public virtual extern void set_MaxWidth([In] [Out] ref int p0);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027083)]
        public virtual extern int get_MaxWidth();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027082)]
        public virtual extern void set_MinHeight([In] [Out] ref int p0);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027082)]
        public virtual extern int get_MinHeight();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027081)]
        public virtual extern void set_MinWidth([In] [Out] ref int p0);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027081)]
        public virtual extern int get_MinWidth();

        /// <summary>
        /// `Release` has its own dispatch ID, 1610809359. It is therefore a method of the class
        /// interface and is distinct from the `IUnknown` reference-count call of the same name.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809359)]
        public virtual extern void Release();

        /// <summary>
        /// `MsgResponse` and `WindowProc` carry no `DispId` attribute, unlike every other member
        /// here.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        public virtual extern EMsgResponse get_MsgResponse();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        public virtual extern void set_MsgResponse([In] [Out] ref EMsgResponse p0);

        /// <summary>
        /// All four arguments are `[In]` and passed by value, so nothing is written back. Only the
        /// int result returns to the caller.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int WindowProc([In] int hwnd, [In] int MessageValue, [In] int wParam, [In] int lParam);
    }
}
