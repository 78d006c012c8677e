/*
 * Wraps a native COM object that works on one file's version data. Init and the FileName property
 * both take a file name. Compare then checks that file against a version supplied as text. Every
 * body is supplied by the registered component through runtime interop.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using DAO360;


namespace DraraRen
{
    [ComImport]
    [Guid("55E50EF1-1BF7-4F80-A66A-8A58C86C28AF")]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CFileVersionClass : _CFileVersion, CFileVersion
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809352)]
        public virtual extern void Init([MarshalAs(UnmanagedType.BStr)] [In] [Out] ref string FileName);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027076)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string get_FileName();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027076)]
        public virtual extern void set_FileName([MarshalAs(UnmanagedType.BStr)] [In] [Out] ref string p0);
        
        /// <summary>
        /// BaseVersionAsText is the version to compare against. CompareType defaults to
        /// eCompareType_FileVer when omitted. The ECompareResult comes directly from the component.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809353)]
        public virtual extern ECompareResult Compare([MarshalAs(UnmanagedType.BStr)] [In] [Out] ref string BaseVersionAsText, [Optional] [DefaultParameterValue(ECompareType.eCompareType_FileVer)] [In] [Out] ref ECompareType CompareType);
    }
}
