/*
 * Declares COM interop views of folder-browsing dialogs, a keyed collection of code elements, an
 * engine that maps text documents and line numbers to code elements, and a code-window handler.
 * The engine hands out CCodeEl objects and CCodeEls collections, so the collection and engine
 * interfaces meet at GetElementObjectFromLine and GetCodeElementCollection. Every call is
 * implemented by the runtime through COM. Member order fixes the vtable slots and DispIds route
 * late-bound calls, so neither can change without breaking callers.
 */
using System;
using System.Collections;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace DraraRen {

	/// <summary>
	/// BrowseForFolder interface
	/// </summary>
	[ComImport,
	 Guid("D3B9D377-F2FD-4A8F-9472-2FCD0F87D42E"),
	 TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface _CBrowseForFolder {
		#pragma warning disable 465
		/// <summary>
		/// Nothing is passed in; the chosen folder returns as a BSTR marshaled to a managed string.
		/// </summary>
		[DispId(1610809352)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		String BrowseForFolder();
		#pragma warning restore 465
	}

	/// <summary>
	/// BrowseForFolderEx interface
	/// </summary>
	[ComImport,
	 Guid("AC3CB906-242E-41E7-AE79-54306D977EF6"),
	 TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public partial interface _CBrowseForFolderEx {
		#pragma warning disable 465
		/// <summary>
		/// Every setting is passed by ref, so the callee can rewrite path, owner, title or flags.
		/// HWndOwner travels as a 32-bit Int32 rather than IntPtr, and Flags, unlike the others,
		/// declares no default value.
		/// </summary>
		[DispId(1610809349)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Init(
			[In, Out, Optional, MarshalAs(UnmanagedType.BStr), DefaultParameterValue("")] ref String InitialPath,
			[In, Out, Optional, DefaultParameterValue(0)] ref Int32 HWndOwner,
			[In, Out, Optional, MarshalAs(UnmanagedType.BStr), DefaultParameterValue("")] ref String DialogTitle,
			[In, Out, Optional] ref EBrowseForFolderFlags Flags);

		/// <summary>
		/// Reports its outcome only as a Boolean and returns no path.
		/// </summary>
		[DispId(1610809350)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		Boolean Browse();
		#pragma warning restore 465
	}


	/// <summary>
	/// Composite CodeElements interface
	/// </summary>
	[ComImport,
	TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable),
	Guid("EC44133D-BA29-44CA-9C0A-266D016D8F4A"),
	DefaultMember("Item")]
	public interface _CCodeEls :
	IEnumerable {
		#pragma warning disable 465
		/// <summary>
		/// varKey is marshaled as a VARIANT, so its type is settled at run time; the item goes by
		/// ref and may be replaced by the callee.
		/// </summary>
		[DispId(1610809346)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Add(
			[In, Out, MarshalAs(UnmanagedType.Interface)] ref CCodeEl cCoItem,
			[In, Optional, MarshalAs(UnmanagedType.Struct)] Object varKey);

		/// <summary>
		/// Same signature as Add; only the DispId, and so the native method reached, differs.
		/// </summary>
		[DispId(1610809347)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Insert(
			[In, Out, MarshalAs(UnmanagedType.Interface)] ref CCodeEl cCoItem,
			[In, Optional, MarshalAs(UnmanagedType.Struct)] Object varKey);

		/// <summary>
		/// The index is a VARIANT, like the one taken by Item and Exists, so its type is decided at
		/// run time rather than by this declaration.
		/// </summary>
		[DispId(1610809348)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Remove(
			[In, MarshalAs(UnmanagedType.Struct)] Object varIndex);

		/// <summary>
		/// DispId 0 together with DefaultMember("Item") makes Item the default member, so
		/// late-bound callers can index the collection directly.
		/// </summary>
		[DispId(0)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		CCodeEl Item(
			[In, MarshalAs(UnmanagedType.Struct)] Object varIndex);

		/// <summary>
		/// Looks up by an EnvDTE.CodeElement instead of a VARIANT index and returns the matching
		/// CCodeEl.
		/// </summary>
		[DispId(1610809349)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		CCodeEl GetElementByCodeElement(
			[In, MarshalAs(UnmanagedType.Interface)] EnvDTE.CodeElement ceX);

		/// <summary>
		/// Answers with a Boolean for the same kind of VARIANT index that Item and Remove take.
		/// </summary>
		[DispId(1610809350)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		Boolean Exists(
			[In, MarshalAs(UnmanagedType.Struct)] Object varIndex);

		/// <summary>
		/// Takes no argument and returns nothing.
		/// </summary>
		[DispId(1610809351)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Clear();

		/// <summary>
		/// DispId -4 is the standard COM enumerator id. The custom marshaler wraps the returned
		/// IEnumVARIANT as an IEnumerator so that foreach works, and new hides
		/// IEnumerable.GetEnumerator so the call goes through this COM member.
		/// </summary>
		[DispId(-4)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		new IEnumerator GetEnumerator();
		#pragma warning restore 465
	}

	/// <summary>
	/// CodeEngine interface
	/// </summary>
	[ComImport,
	 Guid("6EC0C754-EFC2-425F-B143-60ACB92A3ADA"),
	 TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public partial interface _CCodeEngine {
		#pragma warning disable 465
		/// <summary>
		/// Receives the DTE2, the add-in, two CAppSettings objects and an untyped data object
		/// marshaled as IDispatch. All five are input only, so the engine cannot hand back
		/// replacements.
		/// </summary>
		[DispId(1610809345)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Init(
			[In, MarshalAs(UnmanagedType.Interface)] EnvDTE80.DTE2 oDTE,
			[In, MarshalAs(UnmanagedType.Interface)] EnvDTE.AddIn oAddin,
			[In, MarshalAs(UnmanagedType.Interface)] CAppSettings oAppHKCU,
			[In, MarshalAs(UnmanagedType.Interface)] CAppSettings oAppHKLM,
			[In, MarshalAs(UnmanagedType.IDispatch)] Object oData);

		/// <summary>
		/// Takes a single document by value; OptionsChanged and Shutdown take nothing at all.
		/// </summary>
		[DispId(1610809346)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Refresh(
			[In, MarshalAs(UnmanagedType.Interface)] EnvDTE.Document oDocument);

		[DispId(1610809347)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void OptionsChanged();

		[DispId(1610809348)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Shutdown();

		/// <summary>
		/// Both this and GetCodeElementFromLine take a document and an Int32 line. This one returns
		/// the CCodeEl wrapper, and the next returns the raw EnvDTE.CodeElement.
		/// </summary>
		[DispId(1610809352)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		CCodeEl GetElementObjectFromLine(
			[In, MarshalAs(UnmanagedType.Interface)] EnvDTE.TextDocument tdX,
			[In] Int32 iLine);

		[DispId(1610809353)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		EnvDTE.CodeElement GetCodeElementFromLine(
			[In, MarshalAs(UnmanagedType.Interface)] EnvDTE.TextDocument tdX,
			[In] Int32 iLine);

		/// <summary>
		/// Returns nothing directly: the four ref BSTRs carry the results back. Because they are
		/// also In, their incoming values are sent to the callee as well.
		/// </summary>
		[DispId(1610809354)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void GetMemberInformation(
			[In, MarshalAs(UnmanagedType.Interface)] EnvDTE.TextDocument tdX,
			[In] Int32 iLine,
			[In, Out, MarshalAs(UnmanagedType.BStr)] ref String MemberName,
			[In, Out, MarshalAs(UnmanagedType.BStr)] ref String MemberScope,
			[In, Out, MarshalAs(UnmanagedType.BStr)] ref String MemberType,
			[In, Out, MarshalAs(UnmanagedType.BStr)] ref String MemberReturnType);

		/// <summary>
		/// depth is an Int16 passed both ways, so the callee can read the caller's value and update
		/// it.
		/// </summary>
		[DispId(1610809355)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		EnvDTE.CodeElement GetCodeElementFromLineAndType(
			[In, MarshalAs(UnmanagedType.Interface)] EnvDTE.TextDocument tdX,
			[In] Int32 iLine, [In, Out] ref Int16 depth);

		/// <summary>
		/// Language is sent as a BSTR and may be rewritten, so the caller can read back a changed
		/// value after the call.
		/// </summary>
		[DispId(1610809363)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		CCodeEls GetCodeElementCollection(
			[In, MarshalAs(UnmanagedType.Interface)] EnvDTE.Document docX,
			[In, Out, MarshalAs(UnmanagedType.BStr)] ref String Language);

		/// <summary>
		/// Scoped to one document, while ClearAll takes no argument.
		/// </summary>
		[DispId(1610809365)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Clear(
			[In, MarshalAs(UnmanagedType.Interface)] EnvDTE.Document oDocument);

		[DispId(1610809366)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void ClearAll();
		#pragma warning restore 465
	}

	/// <summary>
	/// CodeWndHandler interface
	/// </summary>
	[ComImport,
	 Guid("CA7A15D5-67CC-4692-A973-9C10C3A96105"),
	 TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface _CCodeWndHandler {
		#pragma warning disable 465
		/// <summary>
		/// Takes the DTE2 by ref, unlike CodeEngine's Init, so the handler may write a different
		/// object back to the caller.
		/// </summary>
		[DispId(1610809344)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Init(
			[In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 oDTE);

		[DispId(1610809345)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Shutdown();
		#pragma warning restore 465
	}
}
