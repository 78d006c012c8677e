/*
 * Declares COM interop signatures for the .NET Fusion assembly cache API: the cache itself, cache
 * items, install-reference enumeration and assembly names, plus the flag and result enums used
 * with them. ComImport with InterfaceIsIUnknown makes the runtime call through the native vtable,
 * so each interface's member order must match the native declaration exactly; reordering or
 * inserting a member would call the wrong slot. Methods marked PreserveSig return the raw HRESULT
 * as an int, which the caller has to check, while the others turn a failing HRESULT into an
 * exception.
 */
using System;
using System.Text;
using System.Runtime.InteropServices;
using System.Security;
using System.Runtime.CompilerServices;

namespace SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer
{
    [ComImport]
    [Guid("E707DCDE-D1CD-11D2-BAB9-00C04F8ECEAE")]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    interface IAssemblyCache 
    {
        /// <summary>
        /// Strings cross as null-terminated UTF-16 through LPWStr, and install references cross as
        /// a C-style array.
        /// </summary>
        [PreserveSig]
        int UninstallAssembly(uint dwFlags, 
            [MarshalAs(UnmanagedType.LPWStr)] string pszAssemblyName, [MarshalAs(UnmanagedType.LPArray)] FUSION_INSTALL_REFERENCE[] pRefData, out uint pulDisposition);

        /// <summary>
        /// pAsmInfo is passed by ref so the native side can read fields the caller set and fill in
        /// the results.
        /// </summary>
        [PreserveSig]
        int QueryAssemblyInfo(uint dwFlags, 
            [MarshalAs(UnmanagedType.LPWStr)] string pszAssemblyName, ref ASSEMBLY_INFO pAsmInfo);

        [PreserveSig]
        int CreateAssemblyCacheItem(uint dwFlags, IntPtr pvReserved,
                        out IAssemblyCacheItem ppAsmItem,
                        [MarshalAs(UnmanagedType.LPWStr)] string pszAssemblyName);

        [PreserveSig]
        int CreateAssemblyScavenger([MarshalAs(UnmanagedType.IUnknown)] out object ppAsmScavenger);

        [PreserveSig]
        int InstallAssembly(uint dwFlags, 
            [MarshalAs(UnmanagedType.LPWStr)] string pszManifestFilePath, [MarshalAs(UnmanagedType.LPArray)] FUSION_INSTALL_REFERENCE[] pRefData);
    }

    [ComImport]
    [Guid("9E3AAEB4-D1CD-11D2-BAB9-00C04F8ECEAE")]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    interface IAssemblyCacheItem
    {
        /// <summary>
        /// Methods here lack PreserveSig, so a failing HRESULT surfaces as a COMException instead
        /// of a return value.
        /// </summary>
        void CreateStream(uint dwFlags,
                [MarshalAs(UnmanagedType.LPWStr)] string pszStreamName,
                uint dwFormat, uint dwFormatFlags,
                out System.Runtime.InteropServices.ComTypes.IStream ppIStream,
                ref long puliMaxSize);

        void Commit(uint dwFlags, out long pulDisposition);

        void AbortItem();
    }

    [ComImport]
    [Guid("56B1A988-7C0C-4AA2-8639-C3EB5A90226F")]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    interface IInstallReferenceEnum
    {
        [PreserveSig]
        int GetNextInstallReferenceItem(out IInstallReferenceItem ppRefItem, uint dwFlags, IntPtr pvReserved);
    }

    [ComImport]
    [Guid("582DAC66-E678-449F-ABA6-6FAAEC8A9394")]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    interface IInstallReferenceItem
    {
        [PreserveSig]
        int GetReference([MarshalAs(UnmanagedType.LPArray)] out FUSION_INSTALL_REFERENCE[] ppRefData, uint dwFlags, IntPtr pvReserved);
    }

    [ComImport]
    [Guid("CD193BC0-B4BC-11D2-9833-00C04FC31D2E")]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    interface IAssemblyName
    {
        [PreserveSig]
        int SetProperty(ASM_NAME PropertyId, IntPtr pvProperty, uint cbProperty);

        [PreserveSig]
        int GetProperty(ASM_NAME PropertyId, IntPtr pvProperty, ref uint pcbProperty);

        [PreserveSig]
        int Finalize();

        /// <summary>
        /// The StringBuilder is marshaled as a writable wide-character buffer, and pccDisplayName
        /// carries the buffer size in and a length back out. The builder's capacity must therefore
        /// be at least the count passed in.
        /// </summary>
        [PreserveSig]
        int GetDisplayName([MarshalAs(UnmanagedType.LPWStr), Out()] StringBuilder szDisplayName, ref uint pccDisplayName, ASM_DISPLAY_FLAGS dwDisplayFlags);

        [PreserveSig]
        int BindToObject(ref Guid refIID, [MarshalAs(UnmanagedType.IUnknown)] object pUnkSink, [MarshalAs(UnmanagedType.IUnknown)] object pUnkContext, [MarshalAs(UnmanagedType.LPWStr)] string szCodeBase, long llFlags, IntPtr pvReserved, uint cbReserved, out IntPtr ppv);

        [PreserveSig]
        int GetName(ref uint lpcwBuffer, [MarshalAs(UnmanagedType.LPWStr), Out()] StringBuilder pwzName);

        [PreserveSig]
        int GetVersion(out uint pdwVersionHi, out uint pdwVersionLow);

        [PreserveSig]
        int IsEqual(IAssemblyName pName, ASM_CMP_FLAGS dwCmpFlags);

        [PreserveSig]
        int Clone(out IAssemblyName pName);
    }

    /// <summary>
    /// Marked Flags, so cache selections combine bitwise; for example, ASM_CACHE_ZAP |
    /// ASM_CACHE_GAC is 3.
    /// </summary>
    [Flags()]
    internal enum ASM_CACHE_FLAGS
    {
        ASM_CACHE_ZAP = 0x1,
        ASM_CACHE_GAC = 0x2,
        ASM_CACHE_DOWNLOAD = 0x4
    }

    internal enum QUERYASMINFO_FLAG
    {
        QUERYASMINFO_FLAG_VALIDATE = 0x1,
        QUERYASMINFO_FLAG_GETSIZE = 0x2
    }

    internal enum CREATE_ASM_NAME_OBJ_FLAGS
    {
        CANOF_PARSE_DISPLAY_NAME = 0x1,
        CANOF_SET_DEFAULT_VALUES = 0x2
    }

    /// <summary>
    /// Outcome codes for the disposition that UninstallAssembly reports through pulDisposition.
    /// </summary>
    internal enum IASSEMBLYCACHE_UNINSTALL_DISPOSITION
    {
        IASSEMBLYCACHE_UNINSTALL_DISPOSITION_UNINSTALLED = 1,
        IASSEMBLYCACHE_UNINSTALL_DISPOSITION_STILL_IN_USE = 2,
        IASSEMBLYCACHE_UNINSTALL_DISPOSITION_ALREADY_UNINSTALLED = 3,
        IASSEMBLYCACHE_UNINSTALL_DISPOSITION_DELETE_PENDING = 4,
        IASSEMBLYCACHE_UNINSTALL_DISPOSITION_HAS_INSTALL_REFERENCES = 5,
        IASSEMBLYCACHE_UNINSTALL_DISPOSITION_REFERENCE_NOT_FOUND = 6
    }

    internal enum IASSEMBLYCACHE_INSTALL_FLAG
    {
        IASSEMBLYCACHE_INSTALL_FLAG_REFRESH = 1,
        IASSEMBLYCACHE_INSTALL_FLAG_FORCE_REFRESH = 2
    }
}
