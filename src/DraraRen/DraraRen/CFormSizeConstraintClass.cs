/*
 * Wraps a native COM object that takes a window handle as an int and holds minimum and maximum
 * width and height. It also implements _ISubclass, whose WindowProc and MsgResponse members deal
 * with window messages. The handle can be given through Init or the hwnd property. Release here is
 * its own dispatch method, separate from COM reference counting.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using DAO360;


namespace DraraRen
{
    /// <summary>
    /// The class is reachable through _ISubclass as well, so the component can treat it as a
    /// message handler besides a settings holder.
    /// </summary>
    [ComImport]
    [Guid("55C3884C-2C91-433E-B7A3-72C872E7A085")]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CFormSizeConstraintClass : _CFormSizeConstraint, CFormSizeConstraint, _ISubclass
    {
        /// <summary>
        /// The window handle travels as a 32-bit int, passed by reference.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809350)]
        public virtual extern void Init([In] [Out] ref int hwnd);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027077)]
        public virtual extern int get_hwnd();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027077)]
        public virtual extern void set_hwnd([In] [Out] ref int p0);
        
        /// <summary>
        /// Each of the four limits is one COM property whose getter and setter share a DispId. Each
        /// setter takes its value by reference.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027076)]
        public virtual extern void set_MaxHeight([In] [Out] ref int p0);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027076)]
        public virtual extern int get_MaxHeight();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027075)]
        public virtual extern void set_MaxWidth([In] [Out] ref int p0);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027075)]
        public virtual extern int get_MaxWidth();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027074)]
        public virtual extern void set_MinHeight([In] [Out] ref int p0);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027074)]
        public virtual extern int get_MinHeight();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027073)]
        public virtual extern void set_MinWidth([In] [Out] ref int p0);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027073)]
        public virtual extern int get_MinWidth();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809351)]
        public virtual extern void Release();
        
        /// <summary>
        /// The _ISubclass members carry no DispId attribute, unlike every other member of this
        /// class. MsgResponse holds an EMsgResponse value.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern EMsgResponse get_MsgResponse();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void set_MsgResponse([In] [Out] ref EMsgResponse p0);
        
        /// <summary>
        /// The handle and the three message arguments are all passed by value as 32-bit ints,
        /// unlike the by-reference parameters elsewhere. The int result is whatever the component
        /// returns for that message.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int WindowProc([In] int hwnd, [In] int MessageValue, [In] int wParam, [In] int lParam);
    }
}
