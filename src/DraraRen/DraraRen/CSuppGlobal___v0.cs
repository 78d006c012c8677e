/*
 * Declares a COM interface through which .NET code calls a native object. The runtime forwards
 * each member to that object, converts strings to and from BSTRs, and passes EnvDTE automation
 * objects and UI objects as COM interface pointers. The members mix values held on the native side
 * with helper calls: flags, strings, an int and version strings, and helpers that take editor
 * documents, text points, grids, combo boxes or forms. Nothing here creates an instance. Callers
 * get a COM object from elsewhere and cast it to this interface, and the cast succeeds only if the
 * object answers to this GUID.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace DraraRen
{
	/// <summary>
	/// ComImport with no ComInterfaceType attribute makes the runtime treat the interface as dual
	/// and call members through vtable slots in declaration order. Adding, removing or reordering
	/// any member shifts every later slot and breaks calls into the native object. FHidden only
	/// hides the type in type-library browsers.
	/// </summary>
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	[Guid("77027fee-2732-43be-917a-a8361a54ad89")]
	public interface CSuppGlobal___v0
	{
		/// <summary>
		/// Late-bound IDispatch callers reach this property by its DispId, not its name, and the
		/// accessors carry the same id.
		/// </summary>
		[DispId(1073938432)]
		bool fStayStill
		{
			// InternalCall on a ComImport member means there is no managed body, and the runtime
			// supplies the call into the COM object.
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1073938432)]
			get;
			// [param: In] marshals the new value into the call only, and nothing comes back
			// through it.
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1073938432)]
			[param: In]
			set;
		}

		[DispId(1073938433)]
		bool fIsInMessage
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1073938433)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1073938433)]
			[param: In]
			set;
		}

		/// <summary>
		/// The string properties here marshal as BSTR in both directions.
		/// </summary>
		[DispId(1073938435)]
		string sTempFindDb
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1073938435)]
			[return: MarshalAs(UnmanagedType.BStr)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1073938435)]
			[param: In, MarshalAs(UnmanagedType.BStr)]
			set;
		}

		[DispId(1073938436)]
		string sTempSpellDb
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1073938436)]
			[return: MarshalAs(UnmanagedType.BStr)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1073938436)]
			[param: In, MarshalAs(UnmanagedType.BStr)]
			set;
		}

		[DispId(1073938437)]
		string sTempCodeADb
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1073938437)]
			[return: MarshalAs(UnmanagedType.BStr)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1073938437)]
			[param: In, MarshalAs(UnmanagedType.BStr)]
			set;
		}

		/// <summary>
		/// The directory is passed by value with [In], unlike most strings in this interface, so
		/// the callee cannot hand back a changed string. The result is a 16-bit short whose values
		/// are defined by the native side.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809353)]
		short CreatePath([MarshalAs(UnmanagedType.BStr), In] string completeDirectory);

		/// <summary>
		/// Only a getter exists, so assigning this property does not compile.
		/// </summary>
		[DispId(1745027080)]
		string AppDataFolder
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027080)]
			[return: MarshalAs(UnmanagedType.BStr)]
			get;
		}

		[DispId(1745027079)]
		string MyCsDocsFolder
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027079)]
			[return: MarshalAs(UnmanagedType.BStr)]
			get;
		}

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809354)]
		bool AreGraphicsVisible();

		/// <summary>
		/// Parameters declared ref with [In, Out] let the callee replace the caller's variables. C#
		/// lets callers of COM-imported methods omit ref and creates temporaries, and if
		/// DisplayMessage is omitted, true is passed.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809355)]
		bool CanModifySingleDocument([MarshalAs(UnmanagedType.Interface), In, Out] ref EnvDTE.Document docX, [Out, In, Optional, DefaultParameterValue(true)] ref bool DisplayMessage);

		/// <summary>
		/// If MaxDepth is omitted, CEFP_MaxDepth.depthFields is passed. Because every parameter is
		/// ref, the document and point the caller passed may be swapped by the callee.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809356)]
		[return: MarshalAs(UnmanagedType.Interface)]
		EnvDTE.CodeElement CEFP([MarshalAs(UnmanagedType.Interface), Out, In] ref EnvDTE.Document docX, [MarshalAs(UnmanagedType.Interface), Out, In, Optional, IDispatchConstant] ref EnvDTE.TextPoint tpX, [Out, In, Optional, DefaultParameterValue(CEFP_MaxDepth.depthFields)] ref CEFP_MaxDepth MaxDepth);

		/// <summary>
		/// The description is [Out, In] by ref, so a variable passed here may hold a different
		/// string after the call.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809357)]
		void DebugLog([MarshalAs(UnmanagedType.BStr), Out, In] ref string EventDescription);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809358)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string DoHL([MarshalAs(UnmanagedType.BStr), Out, In] ref string Text);

		/// <summary>
		/// Both values are 32-bit ints passed by ref, so any window or device-context value given
		/// here has to fit in 32 bits.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809359)]
		void DrawGrip([Out, In] ref int ClientHwnd, [Out, In] ref int ClientHDC);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809360)]
		int EstimateProjectItems([MarshalAs(UnmanagedType.Interface), Out, In] ref EnvDTE.ProjectItems piXs);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809361)]
		int EstimateSolutionItems([MarshalAs(UnmanagedType.Interface), Out, In] ref EnvDTE80.DTE2 DTEObject);

		/// <summary>
		/// The combo box is marshaled as IDispatch, so it must be a COM-visible object that
		/// supports late binding. The four trailing flags each default to true when omitted.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809362)]
		void FillScopeCombo([MarshalAs(UnmanagedType.IDispatch), Out, In] ref object ComboBoxObject, [MarshalAs(UnmanagedType.Interface), In, Out] ref EnvDTE80.DTE2 DTEObject, [Out, In, Optional, DefaultParameterValue(true)] ref bool AllOpenDocuments, [Out, In, Optional, DefaultParameterValue(true)] ref bool FilterByActiveProjectLang, [Out, In, Optional, DefaultParameterValue(true)] ref bool CurrentMember, [Out, In, Optional, DefaultParameterValue(true)] ref bool CurrentClass);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809363)]
		ScopeCombo GetScopeFromCombo([MarshalAs(UnmanagedType.IDispatch), Out, In] ref object ComboBoxObject);

		/// <summary>
		/// One COM property is exposed as a get_/set_ method pair marked SpecialName because its
		/// setter takes the value by ref, which a C# property setter cannot. C# callers use these
		/// two methods directly.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(1745027078)]
		int get_hMainWnd();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(1745027078)]
		void set_hMainWnd([Out, In] ref int value);

		/// <summary>
		/// The getter returns the native object's interface pointer as a runtime-callable wrapper,
		/// and there is no setter.
		/// </summary>
		[DispId(1745027077)]
		CHtmlHelp htmlhelp
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027077)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
		}

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809364)]
		void InitHtmlHelp();

		/// <summary>
		/// The settings object is passed by ref as a COM interface, so the callee may replace the
		/// caller's reference.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809365)]
		void InitSuppLibrary([MarshalAs(UnmanagedType.Interface), In, Out] ref CAppSettings AppSettings_HKCU);

		/// <summary>
		/// Both arguments are [In] by value, unlike InsureFileIsModifiable below, so the callee
		/// cannot swap the caller's DTE or document references.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809366)]
		bool InsureDocumentIsModifiable([MarshalAs(UnmanagedType.Interface), In] EnvDTE80.DTE2 DTEObject, [MarshalAs(UnmanagedType.Interface), In] EnvDTE.Document docX);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809367)]
		bool InsureFileIsModifiable([MarshalAs(UnmanagedType.Interface), In, Out] ref EnvDTE80.DTE2 DTEObject, [MarshalAs(UnmanagedType.BStr), Out, In] ref string FileName);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809368)]
		bool IsGrayColor();

		/// <summary>
		/// IsInClass, IsInInterface, IsInMethod, IsInNamespace and IsInType all take a ref document
		/// and an optional ref VirtualPoint, and each returns a single bool.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809369)]
		bool IsInClass([MarshalAs(UnmanagedType.Interface), Out, In] ref EnvDTE.Document docX, [MarshalAs(UnmanagedType.Interface), Out, In, Optional, IDispatchConstant] ref EnvDTE.VirtualPoint vpX);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809370)]
		bool IsInInterface([MarshalAs(UnmanagedType.Interface), Out, In] ref EnvDTE.Document docX, [MarshalAs(UnmanagedType.Interface), Out, In, Optional, IDispatchConstant] ref EnvDTE.VirtualPoint vpX);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809371)]
		bool IsInMethod([MarshalAs(UnmanagedType.Interface), Out, In] ref EnvDTE.Document docX, [MarshalAs(UnmanagedType.Interface), Out, In, Optional, IDispatchConstant] ref EnvDTE.VirtualPoint vpX);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809372)]
		bool IsInNamespace([MarshalAs(UnmanagedType.Interface), Out, In] ref EnvDTE.Document docX, [MarshalAs(UnmanagedType.Interface), Out, In, Optional, IDispatchConstant] ref EnvDTE.VirtualPoint vpX);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809373)]
		bool IsInType([MarshalAs(UnmanagedType.Interface), Out, In] ref EnvDTE.Document docX, [MarshalAs(UnmanagedType.Interface), Out, In, Optional, IDispatchConstant] ref EnvDTE.VirtualPoint vpX);

		/// <summary>
		/// When omitted, sLocation is "", iLine is 0 and bNoMsgBox is true. Only sErrDesc has to be
		/// supplied.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809374)]
		void ProcessError([MarshalAs(UnmanagedType.BStr), Out, In] ref string sErrDesc, [MarshalAs(UnmanagedType.BStr), Out, In, Optional, DefaultParameterValue("")] ref string sLocation, [Out, In, Optional, DefaultParameterValue(0)] ref int iLine, [Out, In, Optional, DefaultParameterValue(true)] ref bool bNoMsgBox);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809375)]
		void SetWindowOntop([Out, In] ref int hWindow);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809376)]
		void ShutdownHtmlHelp();

		/// <summary>
		/// The getter returns the native logger object typed by the AxVisualLogger interop
		/// assembly.
		/// </summary>
		[DispId(1745027076)]
		AxVisualLogger.VisualLogger VLogger
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027076)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
		}

		/// <summary>
		/// FileVersion, VSVersion and VSEdition follow the hMainWnd pattern: each setter takes its
		/// BSTR by ref, so each property appears as two SpecialName methods.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(1745027075)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string get_FileVersion();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(1745027075)]
		void set_FileVersion([MarshalAs(UnmanagedType.BStr), Out, In] ref string value);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(1745027074)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string get_VSVersion();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(1745027074)]
		void set_VSVersion([MarshalAs(UnmanagedType.BStr), Out, In] ref string value);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(1745027073)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string get_VSEdition();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(1745027073)]
		void set_VSEdition([MarshalAs(UnmanagedType.BStr), Out, In] ref string value);

		/// <summary>
		/// IsEnclosing_Out is a required ref bool, so callers must supply a bool variable, which
		/// may hold a different value after the call. tpX and MaxDepth are optional, as in CEFP,
		/// and MaxDepth defaults to depthFields.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809382)]
		[return: MarshalAs(UnmanagedType.Interface)]
		EnvDTE.CodeElement CEFP_FirstBelow([MarshalAs(UnmanagedType.Interface), Out, In] ref EnvDTE.Document docX, [In, Out] ref bool IsEnclosing_Out, [MarshalAs(UnmanagedType.Interface), In, Out, Optional, IDispatchConstant] ref EnvDTE.TextPoint tpX, [In, Out, Optional, DefaultParameterValue(CEFP_MaxDepth.depthFields)] ref CEFP_MaxDepth MaxDepth);

		/// <summary>
		/// The getter returns the string as a BSTR, and nothing can assign it.
		/// </summary>
		[DispId(1745027072)]
		string STANDARD_SCC_MESSAGE
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027072)]
			[return: MarshalAs(UnmanagedType.BStr)]
			get;
		}

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809383)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetStatusName([MarshalAs(UnmanagedType.Interface), Out, In] ref EnvDTE.ProjectItem piX);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809384)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetGridVisibleColumns([MarshalAs(UnmanagedType.IDispatch), Out, In] ref object oGrid);

		/// <summary>
		/// Both the argument and the result are 16-bit shorts, and the argument is passed by ref.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809385)]
		short GetStdAsciiCode([Out, In] ref short HookedKeyCode);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809386)]
		void ShowWarningT([MarshalAs(UnmanagedType.BStr), Out, In] ref string DetailText, [Out, In] ref short T);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809387)]
		void ShowWarning([MarshalAs(UnmanagedType.BStr), Out, In] ref string DetailText);

		/// <summary>
		/// The line and position are both ref, so the caller's pos variable may hold a different
		/// value after the call.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809393)]
		bool IsPosInString([MarshalAs(UnmanagedType.BStr), Out, In] ref string Line, [Out, In] ref int pos);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809394)]
		bool IsEPInString([MarshalAs(UnmanagedType.Interface), Out, In] ref EnvDTE.EditPoint epX);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809395)]
		short StrCount([MarshalAs(UnmanagedType.BStr), Out, In] ref string Line, [MarshalAs(UnmanagedType.BStr), Out, In] ref string substring);

		/// <summary>
		/// The language string is passed by value with [In], unlike the ref edit point.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809396)]
		bool IsEPInComment([MarshalAs(UnmanagedType.Interface), Out, In] ref EnvDTE.EditPoint epX, [MarshalAs(UnmanagedType.BStr), In] string Language);

		/// <summary>
		/// All three arguments are by-value inputs, so the bool return is this method's only
		/// output.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809397)]
		bool IsPosInInlineComment([MarshalAs(UnmanagedType.BStr), In] string Line, [In] int pos, [MarshalAs(UnmanagedType.BStr), In] string CommentPrefix);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809398)]
		bool IsEPInBlockComment([MarshalAs(UnmanagedType.Interface), In] EnvDTE.EditPoint epX);

		/// <summary>
		/// The parameter is typed as EnvDTE.DTE, while the other members take EnvDTE80.DTE2.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809404)]
		bool IsVS11([MarshalAs(UnmanagedType.Interface), Out, In] ref EnvDTE.DTE DTEObject);

		/// <summary>
		/// The grid is marshaled as IDispatch, so any COM-visible grid object can be passed.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809410)]
		void UpdateGridVisuals([MarshalAs(UnmanagedType.IDispatch), Out, In] ref object grid);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809416)]
		void UpdateXtremeCommandbarVisuals([MarshalAs(UnmanagedType.IDispatch), Out, In] ref object xcbr);

		/// <summary>
		/// The form goes as IDispatch and the exceptions string as a ref BSTR, and the callee may
		/// replace either one.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809422)]
		void UpdateFormVisuals([MarshalAs(UnmanagedType.IDispatch), Out, In] ref object f, [MarshalAs(UnmanagedType.BStr), Out, In] ref string exceptions);
	}
}
