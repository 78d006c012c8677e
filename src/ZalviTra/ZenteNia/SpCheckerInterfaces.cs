/*
 * Declares the COM contracts for the two checker classes. The dual interfaces _CSpChecker and
 * _DocSpChecker are what callers invoke, and the dispatch-only interfaces __CSpChecker and
 * __DocSpChecker carry the events the classes raise. Each interface has a fixed GUID and fixed
 * DispIds, so late-bound callers keep binding only while those values stay unchanged. The
 * delegates mirror the event members one for one and are hidden from COM, for .NET code that
 * handles the events.
 */
using System;
using System.Runtime.InteropServices;

namespace ZenteNia
{
	/// <summary>
	/// ComImport with a fixed GUID makes the runtime use this identity as given instead of
	/// generating one. FDual lets callers bind through either the vtable or IDispatch, and FHidden
	/// keeps it out of type-library browsers.
	/// </summary>
	[ComImport]
	[Guid("660FAFDB-10C5-459E-AD93-E79D3786E427")]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface _CSpChecker
	{
		/// <summary>
		/// DispIds here run from 1610809344 upward by one per member in declaration order. Every
		/// Init argument is passed by ref, so each is marshaled as a pointer the callee could write
		/// through.
		/// </summary>
		[DispId(1610809344)]
		void Init(ref EnvDTE80.DTE2 oDTE, ref EnvDTE.AddIn oAddIn, ref DraraRen.CAppSettings AppSettingsObject_HKCU, ref DraraRen.CAppSettings AppSettingsObject_HKLM, ref DAO.Workspace csWorkspace, ref bool EmptyGrid, ref SyvoRix.CodeSMART10.MarkerServer.Engine markerServer);

		[DispId(1610809345)]
		void ResetHighlightSettings(ref bool bMarkersSpellChecker);

		[DispId(1610809346)]
		void ClearMarkers(ref EnvDTE.TextDocument tdX);

		[DispId(1610809347)]
		void ExecuteCommand(ref int CommandID);

		/// <summary>
		/// Callers that omit NoMsgBox get true through DefaultParameterValue.
		/// </summary>
		[DispId(1610809348)]
		void DoSpellingCheck([Optional, DefaultParameterValue(true)] ref bool NoMsgBox);

		[DispId(1610809349)]
		void Show();

		[DispId(1610809350)]
		void MarkAllInActiveTextDocument();

		[DispId(1610809351)]
		void MarkAllInTextDocument(ref EnvDTE.TextDocument tdX);

		[DispId(1610809352)]
		void Shutdown();

		[DispId(1610809353)]
		EnvDTE.Window WindowObject();

		[DispId(1610809354)]
		void UpdateVisuals();
	}

	/// <summary>
	/// Uses the same dual, hidden, non-extensible flags as _CSpChecker, under its own GUID.
	/// </summary>
	[ComImport]
	[Guid("3C5DAA1F-AC96-4804-B67A-F01B10041B64")]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface _DocSpChecker
	{
		[DispId(1610809344)]
		bool GetHighlightState();

		[DispId(1610809345)]
		void SetHighlightState(ref bool bState);

		[DispId(1610809346)]
		void ChangeGroupByBoxVisible();

		[DispId(1610809347)]
		void DeleteSpellResults();

		[DispId(1610809348)]
		void GridSetGroupExpandedState(ref bool ExpandedState);

		[DispId(1610809349)]
		void EndCorrection();

		[DispId(1610809350)]
		void GroupByThisColumn(ref short ColIndex);

		[DispId(1610809351)]
		int GridexRecCount();

		[DispId(1610809352)]
		void Show();

		[DispId(1610809353)]
		bool IsGridRecordSelected();

		/// <summary>
		/// Callers that omit EmptyGrid pass true.
		/// </summary>
		[DispId(1610809354)]
		void LoadLayout([Optional, DefaultParameterValue(true)] ref bool EmptyGrid);

		[DispId(1610809355)]
		void PrintPreview();

		[DispId(1610809356)]
		void RefetchGridEx();

		[DispId(1610809357)]
		void RefreshGrid();

		[DispId(1610809358)]
		void RemoveGroup(ref short GroupIndex);

		[DispId(1610809359)]
		void Resize();

		[DispId(1610809360)]
		void SaveLayout();

		[DispId(1610809361)]
		int SelectInCode();

		/// <summary>
		/// Ids are fixed per member rather than derived from position, so Grid_GroupBy is
		/// 1610809368 although it follows 1610809361. A new member must take an id not already used
		/// in this interface.
		/// </summary>
		[DispId(1610809368)]
		void Grid_GroupBy();

		[DispId(1610809369)]
		void Grid_ShowFields();

		[DispId(1610809370)]
		void Grid_Sort();

		/// <summary>
		/// The marshaler converts the returned value between a managed string and a COM BSTR.
		/// </summary>
		[DispId(1610809387)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetGridVisibleColumns();

		[DispId(1610809410)]
		void SetToolbarSkin(ref bool isVS11);

		[DispId(1610809433)]
		void UpdateGridVisuals();

		[DispId(1610809434)]
		void UpdateCommandbarVisuals();
	}

	/// <summary>
	/// As a pure dispinterface, these events are delivered through IDispatch by DispId, so ids 1 to
	/// 4 must match what the class raises.
	/// </summary>
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	[Guid("0B59EFE1-9D52-49E2-BE7F-B95D859BEB4B")]
	public interface __CSpChecker
	{
		[PreserveSig]
		[DispId(1)]
		void CorrectionEnded();

		/// <summary>
		/// All four arguments are by ref, so a handler may change them and the raiser reads the new
		/// values after the call returns.
		/// </summary>
		[PreserveSig]
		[DispId(2)]
		void SpellAction(ref short Action, [MarshalAs(UnmanagedType.BStr)] ref string ChangedWord, ref bool MoveNext, ref bool SkipIgnored);

		[PreserveSig]
		[DispId(3)]
		void SpellMenuPopupAsked(ref GridEX20.jgexHitTestConstants iHitTest, ref bool Docked, ref bool GroupByBoxVisible, ref int RowCount, ref bool IsRowSelected, ref bool CanRefresh, [MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);

		/// <summary>
		/// Line is the only argument in these events passed by value, so a handler's change to it
		/// is not seen by the raiser.
		/// </summary>
		[PreserveSig]
		[DispId(4)]
		void SelectInCode(int Line);
	}

	/// <summary>
	/// ComVisible(false) keeps these delegates out of the type library. Each signature, including
	/// ref and MarshalAs, must match its __CSpChecker member.
	/// </summary>
	[ComVisible(false)]
	public delegate void __CSpChecker_CorrectionEndedEventHandler();

	[ComVisible(false)]
	public delegate void __CSpChecker_SelectInCodeEventHandler(int Line);

	[ComVisible(false)]
	public delegate void __CSpChecker_SpellActionEventHandler(ref short Action, [MarshalAs(UnmanagedType.BStr)] ref string ChangedWord, ref bool MoveNext, ref bool SkipIgnored);

	[ComVisible(false)]
	public delegate void __CSpChecker_SpellMenuPopupAskedEventHandler(ref GridEX20.jgexHitTestConstants iHitTest, ref bool Docked, ref bool GroupByBoxVisible, ref int RowCount, ref bool IsRowSelected, ref bool CanRefresh, [MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);

	/// <summary>
	/// Event ids run 1 to 8 under its own GUID.
	/// </summary>
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[Guid("69D679E3-8C43-4C0E-9F22-4F4DE7A7A4CC")]
	public interface __DocSpChecker
	{
		/// <summary>
		/// Unlike the __CSpChecker event of the same name, this one carries no Docked or CanRefresh
		/// argument.
		/// </summary>
		[PreserveSig]
		[DispId(1)]
		void SpellMenuPopupAsked(ref GridEX20.jgexHitTestConstants iHitTest, ref bool GroupByBoxVisible, ref int RowCount, ref bool IsRowSelected, [MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);

		[PreserveSig]
		[DispId(2)]
		void SpellNewAsked();

		[PreserveSig]
		[DispId(3)]
		void NewFindSpell();

		[PreserveSig]
		[DispId(4)]
		void Refresh();

		[PreserveSig]
		[DispId(5)]
		void CollapseAll();

		[PreserveSig]
		[DispId(6)]
		void ExpandAll();

		/// <summary>
		/// bState is by ref, so a handler's change is visible to the raiser.
		/// </summary>
		[PreserveSig]
		[DispId(7)]
		void Highlight(ref bool bState);

		[PreserveSig]
		[DispId(8)]
		void ClearAll();
	}

	/// <summary>
	/// Delegates matching __DocSpChecker, one per event.
	/// </summary>
	[ComVisible(false)]
	public delegate void __DocSpChecker_ClearAllEventHandler();

	[ComVisible(false)]
	public delegate void __DocSpChecker_CollapseAllEventHandler();

	[ComVisible(false)]
	public delegate void __DocSpChecker_ExpandAllEventHandler();

	[ComVisible(false)]
	public delegate void __DocSpChecker_HighlightEventHandler(ref bool bState);

	[ComVisible(false)]
	public delegate void __DocSpChecker_NewFindSpellEventHandler();

	[ComVisible(false)]
	public delegate void __DocSpChecker_RefreshEventHandler();

	/// <summary>
	/// Has five arguments, matching the __DocSpChecker event rather than the seven-argument
	/// __CSpChecker one.
	/// </summary>
	[ComVisible(false)]
	public delegate void __DocSpChecker_SpellMenuPopupAskedEventHandler(ref GridEX20.jgexHitTestConstants iHitTest, ref bool GroupByBoxVisible, ref int RowCount, ref bool IsRowSelected, [MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);

	[ComVisible(false)]
	public delegate void __DocSpChecker_SpellNewAskedEventHandler();
}
