/*
 * Wraps a native COM file object whose methods the runtime forwards to the component registered
 * under the Guid. Init and the PathFileName property both take a path. Delete and Exists take no
 * arguments, so they can only act on state held inside the native object. Copy, Move and
 * IdenticalWith each take one extra file name.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using DAO360;


namespace DraraRen
{
    [ComImport]
    [Guid("3A34DE2C-3CEE-4BDA-990C-077392FAE70D")]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CFileClass : _CFile, CFile
    {
        /// <summary>
        /// The BSTR is passed by reference in both directions, so the native side may write back
        /// into the caller's variable.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809353)]
        public virtual extern void Init([MarshalAs(UnmanagedType.BStr)] [In] [Out] ref string PathFileName);
        
        /// <summary>
        /// set_Contents and get_Contents share DispId 1745027079, so they are the put and get
        /// halves of one COM property. PathFileName below pairs the same way on 1745027075.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027079)]
        public virtual extern void set_Contents([MarshalAs(UnmanagedType.BStr)] [In] [Out] ref string p0);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027079)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string get_Contents();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027075)]
        public virtual extern void set_PathFileName([MarshalAs(UnmanagedType.BStr)] [In] [Out] ref string p0);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027075)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string get_PathFileName();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809354)]
        public virtual extern void Copy([MarshalAs(UnmanagedType.BStr)] [In] [Out] ref string NewFileName);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809355)]
        public virtual extern void Delete();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809356)]
        public virtual extern bool Exists();
        
        /// <summary>
        /// ReferenceFileName names the file to compare against. The bool result comes straight from
        /// the component.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809357)]
        public virtual extern bool IdenticalWith([MarshalAs(UnmanagedType.BStr)] [In] [Out] ref string ReferenceFileName);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809358)]
        public virtual extern void Move([MarshalAs(UnmanagedType.BStr)] [In] [Out] ref string NewFileName);
    }
}
