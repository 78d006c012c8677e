/*
 * Declares COM interop views of three dispatchable classes. One answers questions about projects,
 * documents and code positions in the editor. The other two each expose a single parameterless
 * dialog action. Every method is implemented by the runtime through COM. The order in which the
 * members are declared sets the vtable slots, and each DispId routes late-bound calls, so
 * reordering, inserting or renumbering members would send calls to the wrong native method.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace DraraRen {
	/// <summary>
	/// DTESupport interface
	/// </summary>
	[ComImport,
	 Guid("F531B7BA-8782-449A-82D7-CA1CFC12D9EC"),
	 TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface _CDTESupport {
		#pragma warning disable 465
		/// <summary>
		/// Project, language and message-box flag are all passed by ref with In and Out, so the
		/// callee may write new values back. COM-aware callers may omit DocLanguage and ShowMsgBox,
		/// which then fall back to dlVBOrCsharpOrCpp and true.
		/// </summary>
		[DispId(1610809344)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		Boolean IsProjLangOK(
			[In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Project oProject,
			[In, Out, Optional, DefaultParameterValue(EDocLanguage.dlVBOrCsharpOrCpp)] ref EDocLanguage DocLanguage,
			[In, Out, Optional, DefaultParameterValue(true)] ref Boolean ShowMsgBox);

		/// <summary>
		/// Same shape as IsProjLangOK but checks a document; a ref parameter already marshals both
		/// ways, so oDocument behaves as In, Out without saying so.
		/// </summary>
		[DispId(1610809345)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		Boolean IsDocLangOK(
			[MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document oDocument,
			[In, Out, Optional, DefaultParameterValue(EDocLanguage.dlVBOrCsharpOrCpp)] ref EDocLanguage DocLanguage,
			[In, Out, Optional, DefaultParameterValue(true)] ref Boolean ShowMsgBox);

		/// <summary>
		/// docX goes in by value and cannot be replaced; the two optional flags still travel both
		/// ways, and the language comes back as a BSTR converted to a managed string.
		/// </summary>
		[DispId(1610809346)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		String DocumentLanguage(
			[In, MarshalAs(UnmanagedType.Interface)] EnvDTE.Document docX,
			[In, Out, Optional, DefaultParameterValue(EDocLanguage.dlVBOrCsharpOrCpp)] ref EDocLanguage DocLanguage,
			[In, Out, Optional, DefaultParameterValue(true)] ref Boolean ShowMsgBox);

		/// <summary>
		/// The document goes in and out by ref, and the prefix returns as a BSTR.
		/// </summary>
		[DispId(1610809347)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		String LangLineCommentPrefix(
			[In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document oDocument);

		/// <summary>
		/// doc is input only, and the result is marshaled back as an EFileType value.
		/// </summary>
		[DispId(1610809348)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		#pragma warning disable 246
		EFileType FileType(
			[In, MarshalAs(UnmanagedType.Interface)] EnvDTE.Document doc);
		#pragma warning restore 246

		/// <summary>
		/// Reads from a text document at an edit point; both go by ref, so the callee may replace
		/// either object the caller holds.
		/// </summary>
		[DispId(1610809349)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		MemberInfo GetMemberInfo(
			[In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX,
			[In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.EditPoint epX);

		/// <summary>
		/// Takes the whole DTE2 instead of an explicit document and position, and returns the same
		/// MemberInfo type as GetMemberInfo.
		/// </summary>
		[DispId(1610809350)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		MemberInfo GetCurrentMemberInfo(
			[In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 dteX);

		/// <summary>
		/// The class counterpart of GetCurrentMemberInfo, also taking only the DTE2 by ref.
		/// </summary>
		[DispId(1610809351)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		ClassInfo GetCurrentClassInfo(
			[In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 dteX);

		/// <summary>
		/// Mirrors GetMemberInfo's parameters but returns a ClassInfo.
		/// </summary>
		[DispId(1610809352)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		ClassInfo GetClassInfo(
			[In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX,
			[In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.EditPoint epX);

		/// <summary>
		/// Scope is a plain input Int32, so no enum limits its range on the managed side; the count
		/// is the return value.
		/// </summary>
		[DispId(1610809353)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		Int32 MemberCount(
			[In] Int32 Scope,
			[In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 dteX);
		#pragma warning restore 465
	}

	/// <summary>
	/// DlgOpenHelp interface
	/// </summary>
	[ComImport,
	 Guid("9095DF03-ADD5-4849-BF61-06E7B2660DC0"),
	 TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface _CDlgOpenHelp {
		#pragma warning disable 465
		/// <summary>
		/// Takes and returns nothing, so the call itself reports no outcome.
		/// </summary>
		[DispId(1610809347)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void ShowHelp();
		#pragma warning restore 465
	}

	/// <summary>
	/// DlgSaveAs interface
	/// </summary>
	[ComImport,
	 Guid("57FD770A-D8E1-4322-8A7F-C032771D5EC4"),
	 TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface _CDlgSaveAs {
		#pragma warning disable 465
		/// <summary>
		/// Like ShowHelp, it has no parameters or result.
		/// </summary>
		[DispId(1610809357)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void ShowSave();
		#pragma warning restore 465
	}
}
