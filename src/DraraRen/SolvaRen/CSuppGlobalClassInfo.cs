/*
 * Declares the value types that the COM classes exchange: one struct that pairs a CodeElement with
 * a validity field, and enums. Each enum numbers its members either in sequence from zero, adding
 * one to the previous member, or as single bit values. A Guid on each type gives it a fixed
 * identifier.
 */
namespace SolvaRen
{
	using System;
	using System.Runtime.InteropServices;

	/// <summary>
	/// Sequential layout with Pack=4 caps field alignment at 4 bytes. On a 64-bit process the
	/// 8-byte interface pointer is followed by a 2-byte short padded to 4, giving 12 bytes; on a
	/// 32-bit process it is 4+2 padded to 8.
	/// </summary>
	[StructLayout(LayoutKind.Sequential, Pack=4), Guid("90288D7E-E82A-45C6-9679-41C903BF7C38")]
	public struct ClassInfo
	{
		[MarshalAs(UnmanagedType.Interface)]
		public EnvDTE.CodeElement CodeElementObject;
		/// <summary>
		/// A 16-bit short rather than a bool, so it fills two bytes in the layout above.
		/// </summary>
		public short IsValid;
	}

	[Guid("FD0DD163-A31D-43BB-ACF7-3D7B32CBDA03")]
	public enum ECompareResult
	{
		eCompareResult_BaseIsOlder = 0,
		eCompareResult_BaseIsNewer = (eCompareResult_BaseIsOlder + 1),
		eCompareResult_Equal = (eCompareResult_BaseIsNewer + 1),
		/// <summary>
		/// The chain gives 0, 1 and 2, so Equal is 2. Unknown is fixed at 100, outside that
		/// sequence.
		/// </summary>
		eCompareResult_Unknown = 100,
	}

	[Guid("A73BD987-A29F-4E7E-BDDF-44621D7A417E")]
	public enum ECompareType
	{
		eCompareType_FileVer = 0,
		eCompareType_ProdVer = (eCompareType_FileVer + 1),
	}

	[Guid("B33BD101-7E29-4A89-AAFA-CB3A27038D17")]
	public enum EDriverKind
	{
		eDriverKind_Printer = 0,
		eDriverKind_Keyboard = (eDriverKind_Printer + 1),
		eDriverKind_Language = (eDriverKind_Keyboard + 1),
		eDriverKind_Display = (eDriverKind_Language + 1),
		eDriverKind_Mouse = (eDriverKind_Display + 1),
		eDriverKind_Network = (eDriverKind_Mouse + 1),
		eDriverKind_System = (eDriverKind_Network + 1),
		eDriverKind_Installable = (eDriverKind_System + 1),
		eDriverKind_Sound = (eDriverKind_Installable + 1),
		eDriverKind_Comm = (eDriverKind_Sound + 1),
		/// <summary>
		/// The chain runs from Printer 0 to Comm 9, and Unknown again sits apart at 100.
		/// </summary>
		eDriverKind_Unknown = 100,
	}

	[Guid("81314636-53EA-4429-BD7C-56C226A0BCA4")]
	public enum EBrowseForFolderFlags
	{
		/// <summary>
		/// These are single bits that can be combined with |, for example 0x0001 | 0x0010 = 0x0011.
		/// The enum lacks [Flags], so ToString on a combination prints the number.
		/// </summary>
		eBrowseForFolderFlag_ReturnOnlyFSDirs = 0x0001,
		eBrowseForFolderFlag_DontGoBelowDomain = 0x0002,
		eBrowseForFolderFlag_StatusText = 0x0004,
		eBrowseForFolderFlag_ReturnFSAncestors = 0x0008,
		eBrowseForFolderFlag_EditBox = 0x0010,
		eBrowseForFolderFlag_Validate = 0x0020,
		eBrowseForFolderFlag_UseNewUI = 0x0040,
		eBrowseForFolderFlag_BrowseForComputer = 0x1000,
		eBrowseForFolderFlag_BrowseForPrinter = 0x2000,
		eBrowseForFolderFlag_IncludeFiles = 0x4000,
	}

	[Guid("916151BD-BFBC-49D4-917F-A22B42F77709")]
	public enum EDocLanguage
	{
		/// <summary>
		/// These values are sequential, not bits: dlVb | dlCsharp is 1, which is dlCsharp, not
		/// dlVbOrCsharp (3).
		/// </summary>
		dlVb = 0,
		dlCsharp = (dlVb + 1),
		dlCpp = (dlCsharp + 1),
		dlVbOrCsharp = (dlCpp + 1),
		dlVBOrCsharpOrCpp = (dlVbOrCsharp + 1),
	}

	[Guid("460D9BB5-FC36-4ED9-9800-67C48274802C")]
	public enum EDialogType
	{
		eDialogType_OpenFile = 0,
		eDialogType_SaveFile = (eDialogType_OpenFile + 1),
	}
}
