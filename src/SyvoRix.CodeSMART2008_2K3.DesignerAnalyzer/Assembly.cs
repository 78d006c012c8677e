/*
 * Declares managed signatures for COM interfaces, structs and flag enums describing assembly
 * names, assembly enumeration, install references and an assembly cache, plus a few small enums
 * and a rule interface. Nothing here creates or calls these objects; callers get the COM instances
 * elsewhere and use them through these declarations. Most interface methods carry PreserveSig, so
 * each returns the raw HRESULT as an int that the caller must test instead of catching an
 * exception.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;

namespace SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer
{
	/// <summary>
	/// In a ComImport interface, declaration order fixes each method's vtable slot after the
	/// IUnknown methods, so reordering, adding or removing members would send calls to the wrong
	/// native function.
	/// </summary>
	[ComImport, GuidAttribute("21B8916C-F28E-11D2-A473-00C04F8EF448"),
InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIUnknown)]
	interface IAssemblyEnum
	{
		/// <summary>
		/// The HRESULT comes back unchanged, so non-zero success codes such as S_FALSE (1) are
		/// ordinary return values and must be checked, not assumed to be zero.
		/// </summary>
		[PreserveSig]
		int GetNextAssembly(IntPtr pvReserved, out IAssemblyName ppName,
			uint dwFlags);
		[PreserveSig]
		int Reset();
		[PreserveSig]
		int Clone(out IAssemblyEnum ppEnum);
	}
	/// <summary>
	/// Sequential layout keeps fields in declaration order, and CharSet.Unicode with LPWStr
	/// marshals both strings as pointers to UTF-16 text, so field order and types must match the
	/// native structure exactly.
	/// </summary>
	[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Unicode)]
	internal struct FUSION_INSTALL_REFERENCE
	{
		public uint cbSize;
		public uint dwFlags;
		public Guid guidScheme;
		[MarshalAs(UnmanagedType.LPWStr)]
		public string szIdentifier;
		[MarshalAs(UnmanagedType.LPWStr)]
		public string szNonCannonicalData;
	}
	[ComImport, GuidAttribute("582DAC66-E678-449F-ABA6-6FAAEC8A9394"),
InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIUnknown)]
	internal interface IInstallReferenceItem
	{
		[PreserveSig]
		int GetReference([MarshalAs(UnmanagedType.LPArray)] out
 FUSION_INSTALL_REFERENCE[] ppRefData, uint dwFlags, IntPtr pvReserved);
	}
	[ComImport, GuidAttribute("56B1A988-7C0C-4AA2-8639-C3EB5A90226F"),
InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIUnknown)]
	internal interface IInstallReferenceEnum
	{
		[PreserveSig]int
			GetNextInstallReferenceItem(
			out IInstallReferenceItem ppRefItem,
			uint dwFlags,
			IntPtr pvReserved);
	}
}
namespace SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer
{
	/// <summary>
	/// Each member is a distinct bit so they can be OR-ed, e.g. ASM_CACHE_ZAP | ASM_CACHE_GAC gives
	/// 0x3.
	/// </summary>
	[Flags()]
	internal enum ASM_CACHE_FLAGS
	{
		ASM_CACHE_ZAP = 0x1,
		ASM_CACHE_GAC = 0x2,
		ASM_CACHE_DOWNLOAD = 0x4
	}
	[Flags()]
	internal enum ASM_CMP_FLAGS
	{
		NAME = 0x1,
		MAJOR_VERSION = 0x2,
		MINOR_VERSION = 0x4,
		BUILD_NUMBER = 0x8,
		REVISION_NUMBER = 0x10,
		PUBLIC_KEY_TOKEN = 0x20,
		CULTURE = 0x40,
		CUSTOM = 0x80,
		/// <summary>
		/// ALL ORs the eight bits 0x1 through 0x80 into 0xFF; DEFAULT at 0x100 lies outside that
		/// mask and is not part of ALL.
		/// </summary>
		ALL = NAME | MAJOR_VERSION | MINOR_VERSION | BUILD_NUMBER | REVISION_NUMBER | PUBLIC_KEY_TOKEN | CULTURE | CUSTOM,
		DEFAULT = 0x100
	}
	[Flags()]
	internal enum ASM_DISPLAY_FLAGS
	{
		VERSION = 0x1,
		CULTURE = 0x2,
		PUBLIC_KEY_TOKEN = 0x4,
		PUBLIC_KEY = 0x8,
		CUSTOM = 0x10,
		PROCESSORARCHITECTURE = 0x20,
		LANGUAGEID = 0x40
	}

	/// <summary>
	/// Members take implicit values from 0 (ASM_NAME_PUBLIC_KEY) to 20 (ASM_NAME_MAX_PARAMS), and
	/// those numbers are passed to the native side as property ids, so the order must not change.
	/// </summary>
	internal enum ASM_NAME
	{
		ASM_NAME_PUBLIC_KEY,
		ASM_NAME_PUBLIC_KEY_TOKEN,
		ASM_NAME_HASH_VALUE,
		ASM_NAME_NAME,
		ASM_NAME_MAJOR_VERSION,
		ASM_NAME_MINOR_VERSION,
		ASM_NAME_BUILD_NUMBER,
		ASM_NAME_REVISION_NUMBER,
		ASM_NAME_CULTURE,
		ASM_NAME_PROCESSOR_ID_ARRAY,
		ASM_NAME_OSINFO_ARRAY,
		ASM_NAME_HASH_ALGID,
		ASM_NAME_ALIAS,
		ASM_NAME_CODEBASE_URL,
		ASM_NAME_CODEBASE_LASTMOD,
		ASM_NAME_NULL_PUBLIC_KEY,
		ASM_NAME_NULL_PUBLIC_KEY_TOKEN,
		ASM_NAME_CUSTOM,
		ASM_NAME_NULL_CUSTOM,
		ASM_NAME_MVID,
		ASM_NAME_MAX_PARAMS
	}

	internal enum CREATE_ASM_NAME_OBJ_FLAGS
	{
		CANOF_PARSE_DISPLAY_NAME = 0x1,
		CANOF_SET_DEFAULT_VALUES = 0x2
	}

	[ComImport, GuidAttribute("CD193BC0-B4BC-11D2-9833-00C04FC31D2E"),
InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIUnknown)]
	interface IAssemblyName
	{
		[PreserveSig]
		int SetProperty(ASM_NAME PropertyId, IntPtr pvProperty, uint cbProperty);
		[PreserveSig]
		int GetProperty(ASM_NAME PropertyId, IntPtr pvProperty, ref uint pcbProperty);
		[PreserveSig]
		int Finalize();
		/// <summary>
		/// The [Out] StringBuilder is marshalled as a UTF-16 buffer sized from the builder's
		/// capacity, so the caller must give it enough capacity and pass a matching count by ref.
		/// </summary>
		[PreserveSig]
		int GetDisplayName(
			[Out(), MarshalAs(UnmanagedType.LPWStr)] StringBuilder szDisplayName,
			ref uint pccDisplayName, ASM_DISPLAY_FLAGS dwDisplayFlags);
		[PreserveSig]
		int BindToObject(ref Guid refIID,
			[MarshalAs(UnmanagedType.IUnknown)] Object pUnkSink,
			[MarshalAs(UnmanagedType.IUnknown)] Object pUnkContext,
			[MarshalAs(UnmanagedType.LPWStr)] String szCodeBase, long llFlags,
			IntPtr pvReserved, uint cbReserved, out IntPtr ppv);
		[PreserveSig]
		int GetName(ref uint lpcwBuffer,
			[Out(), MarshalAs(UnmanagedType.LPWStr)] StringBuilder pwzName);
		[PreserveSig]
		int GetVersion(out uint pdwVersionHi, out uint pdwVersionLow);
		[PreserveSig]
		int IsEqual(IAssemblyName pName, ASM_CMP_FLAGS dwCmpFlags);
		[PreserveSig]
		int Clone(out IAssemblyName pName);
	}

	internal enum IASSEMBLYCACHE_INSTALL_FLAG
	{
		IASSEMBLYCACHE_INSTALL_FLAG_REFRESH = 0x1,
		IASSEMBLYCACHE_INSTALL_FLAG_FORCE_REFRESH = 0x2
	}

	internal enum IASSEMBLYCACHE_UNINSTALL_DISPOSITION
	{
		IASSEMBLYCACHE_UNINSTALL_DISPOSITION_UNINSTALLED = 1,
		IASSEMBLYCACHE_UNINSTALL_DISPOSITION_STILL_IN_USE = 2,
		IASSEMBLYCACHE_UNINSTALL_DISPOSITION_ALREADY_UNINSTALLED = 3,
		IASSEMBLYCACHE_UNINSTALL_DISPOSITION_DELETE_PENDING = 4,
		IASSEMBLYCACHE_UNINSTALL_DISPOSITION_HAS_INSTALL_REFERENCES = 5,
		IASSEMBLYCACHE_UNINSTALL_DISPOSITION_REFERENCE_NOT_FOUND = 6
	}

	[StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
	internal struct ASSEMBLY_INFO
	{
		public uint cbAssemblyInfo;
		public uint dwAssemblyFlags;
		public ulong uliAssemblySizeInKB;
		[MarshalAs(UnmanagedType.LPWStr)]
		public string pszCurrentAssemblyPathBuf;
		public uint cchBuf;
	}

	internal enum QUERYASMINFO_FLAG
	{
		QUERYASMINFO_FLAG_VALIDATE = 0x1,
		QUERYASMINFO_FLAG_GETSIZE = 0x2
	}
	[ComImport, GuidAttribute("E707DCDE-D1CD-11D2-BAB9-00C04F8ECEAE"),
InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIUnknown)]
	internal interface IAssemblyCache
	{
		[PreserveSig]
		int UninstallAssembly(uint dwFlags,
			[MarshalAs(UnmanagedType.LPWStr)] string pszAssemblyName,
			[MarshalAs(UnmanagedType.LPArray)] FUSION_INSTALL_REFERENCE[] pRefData,
			out uint pulDisposition);
		[PreserveSig]
		int QueryAssemblyInfo(uint dwFlags,
			[MarshalAs(UnmanagedType.LPWStr)] string pszAssemblyName,
			ref ASSEMBLY_INFO pAsmInfo);
		[PreserveSig]
		int CreateAssemblyCacheItem(uint dwFlags, IntPtr pvReserved,
			out IAssemblyCacheItem ppAsmItem,
			[MarshalAs(UnmanagedType.LPWStr)] string pszAssemblyName);
		[PreserveSig]
		int CreateAssemblyScavenger(
			[MarshalAs(UnmanagedType.IUnknown)] out Object ppAsmScavenger);
		[PreserveSig]
		int InstallAssembly(uint dwFlags,
			[MarshalAs(UnmanagedType.LPWStr)] string pszManifestFilePath,
			[MarshalAs(UnmanagedType.LPArray)] FUSION_INSTALL_REFERENCE[] pRefData);
	}

	/// <summary>
	/// These methods lack PreserveSig, so the interop layer turns a failing HRESULT into a
	/// COMException and successful calls simply return.
	/// </summary>
	[ComImport, GuidAttribute("9E3AAEB4-D1CD-11D2-BAB9-00C04F8ECEAE"),
InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIUnknown)]
	internal interface IAssemblyCacheItem
	{
		 void CreateStream(uint dwFlags,[MarshalAs(UnmanagedType.LPWStr)] string pszStreamName,uint dwFormat,uint dwFormatFlags,
out UCOMIStream ppIStream, ref long puliMaxSize);
		void Commit(uint dwFlags, out long pulDisposition);
		void AbortItem();
	}




	/// <summary>
	/// Values start at 1, so default(EScope), which is 0, matches no named member; the same holds
	/// for EDirection and ESeverity.
	/// </summary>
	internal enum EScope
	{
		CurrentComponent = 1,
		AllOpenDesigners = 2,
		CurrentProject = 3,
		EntireSolution = 4
	}
	internal enum EDirection
	{
		eLeft = 1,
		eTop = 2,
		eRight = 3,
		eBottom = 4
	}
	internal interface IRule
	{
		int Process();
		long EstimateProgressTotalRequirement();
	}

	/// <summary>
	/// Values rise from Ignore (1) to Critical (5), so severities compare numerically, e.g. High
	/// (4) &gt; Moderate (3).
	/// </summary>
	internal enum ESeverity
	{
		Ignore = 1,
		Low = 2,
		Moderate = 3,
		High = 4,
		Critical = 5
	}


}
