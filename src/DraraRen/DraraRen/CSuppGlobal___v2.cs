/*
 * Declares a COM interface through which managed code calls members of an existing COM object,
 * with no managed implementation. The runtime routes each member marked InternalCall to that
 * object and matches it by its DispId. Flags and scratch strings are exposed as read-write
 * properties, and folders and helper objects as read-only ones. The methods take EnvDTE editor
 * objects, integer window handles and late-bound controls. Most parameters are passed by ref with
 * In and Out, so the COM side may write new values back into the caller's variables.
 */
namespace DraraRen
{
	using System;
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;

	/// <summary>
	/// ComImport declares the interface as implemented outside managed code. A cast of a COM object
	/// to this interface asks that object for the Guid, and the cast fails if the object does not
	/// support it. FHidden keeps the interface out of type library browsers.
	/// </summary>
	[ComImport, TypeLibType(TypeLibTypeFlags.FHidden), Guid("594E3EA8-B76B-4424-92A7-53CFFE94BC04")]
	public interface CSuppGlobal___v2
	{
		/// <summary>
		/// Both accessors repeat the property's DispId, so the COM side sees a single property with
		/// a get and a put. If they differed, the two accessors would be split into separate
		/// members.
		/// </summary>
		[DispId(1073938432)]
		bool fStayStill
		{
			[MethodImpl(MethodImplOptions.InternalCall), DispId(1073938432)]
			get;
			// The setter's value is marked In only, so the callee never writes it back. The
			// get_/set_ method pairs further down pass their values by ref instead.
			[MethodImpl(MethodImplOptions.InternalCall), DispId(1073938432)]
			[param: In] set;
		}

		[DispId(1073938433)]
		bool fIsInMessage
		{
			[MethodImpl(MethodImplOptions.InternalCall), DispId(1073938433)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall), DispId(1073938433)]
			[param: In] set;
		}

		/// <summary>
		/// Each string property is marshaled as a BSTR in both directions. The getter returns a
		/// newly converted managed string on every call, not a reference shared with the COM
		/// object.
		/// </summary>
		[DispId(1073938435)]
		string sTempFindDb
		{
			[MethodImpl(MethodImplOptions.InternalCall), DispId(1073938435)]
			[return: MarshalAs(UnmanagedType.BStr)] get;
			[MethodImpl(MethodImplOptions.InternalCall), DispId(1073938435)]
			[param: In, MarshalAs(UnmanagedType.BStr)] set;
		}

		[DispId(1073938436)]
		string sTempSpellDb
		{
			[MethodImpl(MethodImplOptions.InternalCall), DispId(1073938436)]
			[return: MarshalAs(UnmanagedType.BStr)] get;
			[MethodImpl(MethodImplOptions.InternalCall), DispId(1073938436)]
			[param: In, MarshalAs(UnmanagedType.BStr)] set;
		}

		[DispId(1073938437)]
		string sTempCodeADb
		{
			[MethodImpl(MethodImplOptions.InternalCall), DispId(1073938437)]
			[return: MarshalAs(UnmanagedType.BStr)] get;
			[MethodImpl(MethodImplOptions.InternalCall), DispId(1073938437)]
			[param: In, MarshalAs(UnmanagedType.BStr)] set;
		}

		/// <summary>
		/// The directory string is passed by value and In only, so the callee cannot change the
		/// caller's variable. The 16-bit result must be read as short.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809353)]
		short CreatePath([In, MarshalAs(UnmanagedType.BStr)] string completeDirectory);

		/// <summary>
		/// Only a getter is declared, so managed code cannot assign this folder path.
		/// </summary>
		[DispId(1745027080)]
		string AppDataFolder
		{
			[MethodImpl(MethodImplOptions.InternalCall), DispId(1745027080)]
			[return: MarshalAs(UnmanagedType.BStr)]
			get;
		}

		[DispId(1745027079)]
		string MyCsDocsFolder
		{
			[MethodImpl(MethodImplOptions.InternalCall), DispId(1745027079)]
			[return: MarshalAs(UnmanagedType.BStr)]
			get;
		}

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809354)]
		bool AreGraphicsVisible();

		/// <summary>
		/// Because this is a COM import, C# callers may leave out the ref keyword and the optional
		/// DisplayMessage argument, which then defaults to true. docX is passed by ref, so the
		/// callee may replace the caller's reference.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809355)]
		bool CanModifySingleDocument([In, Out, MarshalAs(UnmanagedType.Interface)]
									 ref EnvDTE.Document docX,
									 [In, Out, Optional, DefaultParameterValue(true)]
									 ref bool DisplayMessage);

		/// <summary>
		/// IDispatchConstant marks tpX's default as an IDispatch constant, so tpX can be left out.
		/// MaxDepth defaults to depthFields when the caller omits it.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809356)]
		[return: MarshalAs(UnmanagedType.Interface)]
		EnvDTE.CodeElement CEFP([In, Out, MarshalAs(UnmanagedType.Interface)]
								ref EnvDTE.Document docX,
								[In, Out, Optional, MarshalAs(UnmanagedType.Interface), System.Runtime.CompilerServices.IDispatchConstant]
								ref EnvDTE.TextPoint tpX,
								[In, Out, Optional, DefaultParameterValue(CEFP_MaxDepth.depthFields)]
								ref CEFP_MaxDepth MaxDepth);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809357)]
		void DebugLog([In, Out, MarshalAs(UnmanagedType.BStr)]
					  ref string EventDescription);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809358)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string DoHL([In, Out, MarshalAs(UnmanagedType.BStr)]
				    ref string Text);

		/// <summary>
		/// The two values are 32-bit ints passed by ref, so any handle the caller holds must fit in
		/// an int before the call.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809359)]
		void DrawGrip([In, Out]
					  ref int ClientHwnd,
					  [In, Out]
					  ref int ClientHDC);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809360)]
		int EstimateProjectItems([In, Out, MarshalAs(UnmanagedType.Interface)]
								 ref EnvDTE.ProjectItems piXs);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809361)]
		int EstimateSolutionItems([In, Out, MarshalAs(UnmanagedType.Interface)]
								  ref EnvDTE80.DTE2 DTEObject);

		/// <summary>
		/// ComboBoxObject is marshaled as IDispatch, so any late-bound control object can be
		/// passed. Each of the four optional flags defaults to true when the caller leaves it out.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809362)]
		void FillScopeCombo([In, Out, MarshalAs(UnmanagedType.IDispatch)]
							ref object ComboBoxObject,
							[In, Out, MarshalAs(UnmanagedType.Interface)]
							ref EnvDTE80.DTE2 DTEObject,
							[In, Out, Optional, DefaultParameterValue(true)]
							ref bool AllOpenDocuments,
							[In, Out, Optional, DefaultParameterValue(true)]
							ref bool FilterByActiveProjectLang,
							[In, Out, Optional, DefaultParameterValue(true)]
							ref bool CurrentMember,
							[In, Out, Optional, DefaultParameterValue(true)]
							ref bool CurrentClass);

		/// <summary>
		/// Accepts the combo object in the same IDispatch form that FillScopeCombo takes and
		/// returns a ScopeCombo value.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809363)]
		ScopeCombo GetScopeFromCombo([In, Out, MarshalAs(UnmanagedType.IDispatch)]
									 ref object ComboBoxObject);

		/// <summary>
		/// The window value is exposed as a get_ and set_ method pair rather than a C# property, so
		/// callers must call these methods directly. The pair shares one DispId, like the accessors
		/// of a property.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(1745027078)]
		int get_hMainWnd();

		/// <summary>
		/// The new value goes in by ref with In and Out, so the caller must pass a variable, and
		/// the callee may overwrite it.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(1745027078)]
		void set_hMainWnd([In, Out] ref int p0);

		/// <summary>
		/// This read-only property returns a CHtmlHelp interface. InitHtmlHelp and ShutdownHtmlHelp
		/// are the other members of the interface whose names refer to it.
		/// </summary>
		[DispId(1745027077)]
		CHtmlHelp htmlhelp
		{
			[MethodImpl(MethodImplOptions.InternalCall), DispId(1745027077)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
		}

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809364)]
		void InitHtmlHelp();

		/// <summary>
		/// The CAppSettings object is passed by ref, so the callee may substitute a different
		/// settings instance in the caller's variable.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809365)]
		void InitSuppLibrary([In, Out]
							 [MarshalAs(UnmanagedType.Interface)]
							 ref CAppSettings AppSettings_HKCU);

		/// <summary>
		/// Both arguments are In only and passed by value. InsureFileIsModifiable below takes its
		/// DTE object and file name by ref instead.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809366)]
		bool InsureDocumentIsModifiable([In, MarshalAs(UnmanagedType.Interface)]
										EnvDTE80.DTE2 DTEObject,
										[In, MarshalAs(UnmanagedType.Interface)]
										EnvDTE.Document docX);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809367)]
		bool InsureFileIsModifiable([In, Out, MarshalAs(UnmanagedType.Interface)]
									ref EnvDTE80.DTE2 DTEObject,
									[In, Out, MarshalAs(UnmanagedType.BStr)]
									ref string FileName);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809368)]
		bool IsGrayColor();

		/// <summary>
		/// IsInClass, IsInInterface, IsInMethod, IsInNamespace and IsInType share this shape: a
		/// document by ref and an optional VirtualPoint whose default is an IDispatch constant.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809369)]
		bool IsInClass([In, Out, MarshalAs(UnmanagedType.Interface)]
					   ref EnvDTE.Document docX,
					   [In, Out, Optional, MarshalAs(UnmanagedType.Interface), System.Runtime.CompilerServices.IDispatchConstant]
					   ref EnvDTE.VirtualPoint vpX);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809370)]
		bool IsInInterface([In, Out, MarshalAs(UnmanagedType.Interface)]
						   ref EnvDTE.Document docX,
						   [In, Out, Optional, MarshalAs(UnmanagedType.Interface), System.Runtime.CompilerServices.IDispatchConstant]
						   ref EnvDTE.VirtualPoint vpX);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809371)]
		bool IsInMethod([In, Out, MarshalAs(UnmanagedType.Interface)]
						ref EnvDTE.Document docX,
						[In, Out, Optional, MarshalAs(UnmanagedType.Interface), System.Runtime.CompilerServices.IDispatchConstant]
						ref EnvDTE.VirtualPoint vpX);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809372)]
		bool IsInNamespace([In, Out, MarshalAs(UnmanagedType.Interface)]
						   ref EnvDTE.Document docX,
						   [In, Out, Optional, MarshalAs(UnmanagedType.Interface), System.Runtime.CompilerServices.IDispatchConstant]
						   ref EnvDTE.VirtualPoint vpX);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809373)]
		bool IsInType([In, Out, MarshalAs(UnmanagedType.Interface)]
					  ref EnvDTE.Document docX,
					  [In, Out, Optional, MarshalAs(UnmanagedType.Interface), System.Runtime.CompilerServices.IDispatchConstant]
					  ref EnvDTE.VirtualPoint vpX);

		/// <summary>
		/// Only sErrDesc is required. When left out, sLocation defaults to an empty string, iLine
		/// to 0 and bNoMsgBox to true.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809374)]
		void ProcessError([In, Out, MarshalAs(UnmanagedType.BStr)]
						  ref string sErrDesc,
						  [In, Out, Optional, MarshalAs(UnmanagedType.BStr), DefaultParameterValue("")]
						  ref string sLocation,
						  [In, Out, Optional, DefaultParameterValue(0)]
						  ref int iLine,
						  [In, Out, Optional, DefaultParameterValue(true)]
						  ref bool bNoMsgBox);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809375)]
		void SetWindowOntop([In, Out]
							ref int hWindow);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809376)]
		void ShutdownHtmlHelp();

		/// <summary>
		/// This read-only property returns the VisualLogger control interface. The interface offers
		/// no setter for it.
		/// </summary>
		[DispId(1745027076)]
		AxVisualLogger.VisualLogger VLogger
		{
			[MethodImpl(MethodImplOptions.InternalCall), DispId(1745027076)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
		}

		/// <summary>
		/// FileVersion, VSVersion and VSEdition each appear as get_ and set_ methods sharing a
		/// DispId. Each setter takes its string by ref as a BSTR that the callee may rewrite.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(1745027075)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string get_FileVersion();

		[MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(1745027075)]
		void set_FileVersion([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);

		[MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(1745027074)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string get_VSVersion();

		[MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(1745027074)]
		void set_VSVersion([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);

		[MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(1745027073)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string get_VSEdition();

		[MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(1745027073)]
		void set_VSEdition([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);

		/// <summary>
		/// Unlike CEFP, this method has a required IsEnclosing_Out bool passed by ref. The caller
		/// must supply a variable, which the callee can write back to. tpX and MaxDepth keep the
		/// same defaults as in CEFP.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809382)]
		[return: MarshalAs(UnmanagedType.Interface)]
		EnvDTE.CodeElement CEFP_FirstBelow([In, Out, MarshalAs(UnmanagedType.Interface)]
										   ref EnvDTE.Document docX,
										   [In, Out]
										   ref bool IsEnclosing_Out,
										   [In, Out, Optional, MarshalAs(UnmanagedType.Interface), System.Runtime.CompilerServices.IDispatchConstant]
										   ref EnvDTE.TextPoint tpX,
										   [In, Out, Optional, DefaultParameterValue(CEFP_MaxDepth.depthFields)]
										   ref CEFP_MaxDepth MaxDepth);

		/// <summary>
		/// This read-only string property has no setter, so managed code can only read it.
		/// </summary>
		[DispId(1745027072)]
		string STANDARD_SCC_MESSAGE
		{
			[MethodImpl(MethodImplOptions.InternalCall), DispId(1745027072)]
			[return: MarshalAs(UnmanagedType.BStr)]
			get;
		}

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809383)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetStatusName([In, Out, MarshalAs(UnmanagedType.Interface)]
							 ref EnvDTE.ProjectItem piX);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809384)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetGridVisibleColumns([In, Out, MarshalAs(UnmanagedType.IDispatch)]
									 ref object oGrid);

		/// <summary>
		/// The key code goes in and comes back as a 16-bit short by ref, and the method returns a
		/// separate short.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809385)]
		short GetStdAsciiCode([In, Out]
							  ref short HookedKeyCode);

		/// <summary>
		/// T is a 16-bit short passed by ref along with the text. ShowWarning below takes only the
		/// text.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809386)]
		void ShowWarningT([In, Out, MarshalAs(UnmanagedType.BStr)] ref string DetailText,
						  [In, Out] ref short T);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809387)]
		void ShowWarning([In, Out, MarshalAs(UnmanagedType.BStr)]
						 ref string DetailText);

		/// <summary>
		/// Line and pos both go by ref, so the callee may alter the caller's string or position.
		/// IsPosInInlineComment below passes its arguments by value.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809393)]
		bool IsPosInString(
			[In, Out, MarshalAs(UnmanagedType.BStr)] ref string Line,
			[In, Out] ref int pos);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809394)]
		bool IsEPInString(
			[In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.EditPoint epX);

		/// <summary>
		/// Both strings are passed by ref as BSTRs, and the count comes back as a 16-bit short.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809395)]
		short StrCount(
			[In, Out, MarshalAs(UnmanagedType.BStr)] ref string Line,
			[In, Out, MarshalAs(UnmanagedType.BStr)] ref string substring);

		/// <summary>
		/// epX goes by ref, but Language is In only and passed by value, so it is never written
		/// back.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809396)]
		bool IsEPInComment(
			[In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.EditPoint epX,
			[In, MarshalAs(UnmanagedType.BStr)] string Language);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809397)]
		bool IsPosInInlineComment(
			[In, MarshalAs(UnmanagedType.BStr)] string Line,
			[In] int pos,
			[In, MarshalAs(UnmanagedType.BStr)] string CommentPrefix);

		/// <summary>
		/// The edit point is In only here, unlike in IsEPInString and IsEPInComment.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809398)]
		bool IsEPInBlockComment([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.EditPoint epX);

		/// <summary>
		/// The DTE object is declared as EnvDTE.DTE here, not as the DTE2 type the other methods
		/// take.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809404)]
		bool IsVS11(
			[In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject);

		/// <summary>
		/// The grid, command bar and form updates each take their control as a late-bound IDispatch
		/// passed by ref.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809410)]
		void UpdateGridVisuals(
			[In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object grid);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809416)]
		void UpdateXtremeCommandbarVisuals(
			[In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object xcbr);

		/// <summary>
		/// UpdateFormVisuals also takes an exceptions string by ref, so it passes through in both
		/// directions as a BSTR.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809422)]
		void UpdateFormVisuals(
			[In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object f,
			[In, Out, MarshalAs(UnmanagedType.BStr)] ref string exceptions);
	}
}
