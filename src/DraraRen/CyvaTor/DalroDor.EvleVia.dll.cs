namespace CyvaTor
{
	
	
	/// <summary>
	/// The CoClass ICSuppGlobalClass.
	/// </summary>
	[global::System.Runtime.InteropServices.ComImportAttribute()]
	[global::System.Runtime.InteropServices.GuidAttribute("471A7076-B5E8-42E2-BCCA-1DB96D2979E8")]
	[global::System.Runtime.InteropServices.TypeLibTypeAttribute(global::System.Runtime.InteropServices.TypeLibTypeFlags.FAppObject | global::System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate | global::System.Runtime.InteropServices.TypeLibTypeFlags.FPreDeclId)]
	[global::System.Runtime.InteropServices.ClassInterfaceAttribute(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
	public partial class CSuppGlobalClass : global::CyvaTor.CSuppGlobal, global::CyvaTor._CSuppGlobal
	{
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809350)]
		public virtual extern short CreatePath([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string completeDirectory);
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809351)]
		public virtual extern bool AreGraphicsVisible();
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809352)]
		public virtual extern bool CanModifySingleDocument([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref EnvDTE.Document docX, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.DefaultParameterValueAttribute(true)] ref bool DisplayMessage);
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809353)]
		[return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
		public virtual extern EnvDTE.CodeElement CEFP([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref EnvDTE.Document docX, [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] [global::System.Runtime.CompilerServices.IDispatchConstantAttribute()] ref EnvDTE.TextPoint tpX, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.DefaultParameterValueAttribute(global::CyvaTor.CEFP_MaxDepth.depthFields)] ref global::CyvaTor.CEFP_MaxDepth MaxDepth);
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809354)]
		public virtual extern void DebugLog([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string EventDescription);
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809355)]
		[return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		public virtual extern string DoHL([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string Text);
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809356)]
		public virtual extern void DrawGrip([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref int ClientHwnd, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref int ClientHDC);
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809357)]
		public virtual extern int EstimateProjectItems([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref EnvDTE.ProjectItems piXs);
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809358)]
		public virtual extern int EstimateSolutionItems([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject);
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809359)]
		public virtual extern void FillScopeCombo([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)] ref object ComboBoxObject, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.DefaultParameterValueAttribute(true)] ref bool AllOpenDocuments, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.DefaultParameterValueAttribute(true)] ref bool FilterByActiveProjectLang, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.DefaultParameterValueAttribute(true)] ref bool CurrentMember, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.DefaultParameterValueAttribute(false)] ref bool CurrentClass);
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809360)]
		public virtual extern global::CyvaTor.ScopeCombo GetScopeFromCombo([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)] ref object ComboBoxObject);
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialNameAttribute()]
		[global::System.Runtime.InteropServices.DispIdAttribute(1745027075)]
		public virtual extern int get_hMainWnd();
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialNameAttribute()]
		[global::System.Runtime.InteropServices.DispIdAttribute(1745027075)]
		public virtual extern void set_hMainWnd([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref int p0);
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809361)]
		public virtual extern void InitHtmlHelp();
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809362)]
		public virtual extern void InitSuppLibrary([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref global::CyvaTor.CAppSettings AppSettings_HKCU);
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809363)]
		public virtual extern bool InsureDocumentIsModifiable([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] EnvDTE.DTE DTEObject, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] EnvDTE.Document docX);
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809364)]
		public virtual extern bool InsureFileIsModifiable([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string FileName);
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809365)]
		public virtual extern bool IsGrayColor();
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809366)]
		public virtual extern bool IsInClass([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref EnvDTE.Document docX, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] [global::System.Runtime.CompilerServices.IDispatchConstantAttribute()] ref EnvDTE.VirtualPoint vpX);
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809367)]
		public virtual extern bool IsInInterface([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref EnvDTE.Document docX, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] [global::System.Runtime.CompilerServices.IDispatchConstantAttribute()] ref EnvDTE.VirtualPoint vpX);
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809368)]
		public virtual extern bool IsInMethod([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref EnvDTE.Document docX, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] [global::System.Runtime.CompilerServices.IDispatchConstantAttribute()] ref EnvDTE.VirtualPoint vpX);
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809369)]
		public virtual extern bool IsInNamespace([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref EnvDTE.Document docX, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] [global::System.Runtime.CompilerServices.IDispatchConstantAttribute()] ref EnvDTE.VirtualPoint vpX);
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809370)]
		public virtual extern bool IsInType([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref EnvDTE.Document docX, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] [global::System.Runtime.CompilerServices.IDispatchConstantAttribute()] ref EnvDTE.VirtualPoint vpX);
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809371)]
		public virtual extern void ProcessError([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sErrDesc, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.DefaultParameterValueAttribute("")] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sLocation, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.DefaultParameterValueAttribute(0)] ref int iLine, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.DefaultParameterValueAttribute(false)] ref bool bNoMsgBox);
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809372)]
		public virtual extern void SetWindowOntop([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref int hWindow);
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809373)]
		public virtual extern void ShutdownHtmlHelp();
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809379)]
		[return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
		public virtual extern EnvDTE.CodeElement CEFP_FirstBelow([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref EnvDTE.Document docX, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref bool IsEnclosing_Out, [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] [global::System.Runtime.CompilerServices.IDispatchConstantAttribute()] ref EnvDTE.TextPoint tpX, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.DefaultParameterValueAttribute(global::CyvaTor.CEFP_MaxDepth.depthFields)] ref global::CyvaTor.CEFP_MaxDepth MaxDepth);
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809380)]
		[return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		public virtual extern string GetStatusName([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref EnvDTE.ProjectItem piX);
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809381)]
		[return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		public virtual extern string GetGridVisibleColumns([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)] ref object oGrid);
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809382)]
		public virtual extern short GetStdAsciiCode([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref short HookedKeyCode);
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809383)]
		public virtual extern void ShowWarningT([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string DetailText, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref short T);
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809384)]
		public virtual extern void ShowWarning([global::System.Runtime.InteropServices.Optional, global::System.Runtime.InteropServices.DefaultParameterValue("")] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string DetailText);
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialNameAttribute()]
		[global::System.Runtime.InteropServices.DispIdAttribute(1745027115)]
		[return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		public virtual extern string get_FileVersion();
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialNameAttribute()]
		[global::System.Runtime.InteropServices.DispIdAttribute(1745027115)]
		public virtual extern void set_FileVersion([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string p0);
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialNameAttribute()]
		[global::System.Runtime.InteropServices.DispIdAttribute(1745027114)]
		[return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		public virtual extern string get_VSVersion();
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialNameAttribute()]
		[global::System.Runtime.InteropServices.DispIdAttribute(1745027114)]
		public virtual extern void set_VSVersion([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string p0);
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialNameAttribute()]
		[global::System.Runtime.InteropServices.DispIdAttribute(1745027113)]
		[return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		public virtual extern string get_VSEdition();
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialNameAttribute()]
		[global::System.Runtime.InteropServices.DispIdAttribute(1745027113)]
		public virtual extern void set_VSEdition([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string p0);
	}
	
	/// <summary>
	/// The CoClass CSysMetricsClass.
	/// </summary>
	[global::System.Runtime.InteropServices.ComImportAttribute()]
	[global::System.Runtime.InteropServices.GuidAttribute("2693B1A8-E773-48F2-BD38-F24595E407B2")]
	[global::System.Runtime.InteropServices.TypeLibTypeAttribute(global::System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
	[global::System.Runtime.InteropServices.ClassInterfaceAttribute(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
	public class CSysMetricsClass : global::CyvaTor.CSysMetrics, global::CyvaTor._CSysMetrics
	{
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809344)]
		public virtual extern int GetMetric([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref global::CyvaTor.ESysMetric nIndex);
	}
	
	/// <summary>
	/// The CoClass CSystemFontsClass.
	/// </summary>
	[global::System.Runtime.InteropServices.ComImportAttribute()]
	[global::System.Runtime.InteropServices.GuidAttribute("EEADB28E-B9D5-49F2-BA64-25D71E01C625")]
	[global::System.Runtime.InteropServices.TypeLibTypeAttribute(global::System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
	[global::System.Runtime.InteropServices.ClassInterfaceAttribute(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
	public class CSystemFontsClass : global::CyvaTor.CSystemFonts, global::CyvaTor._CSystemFonts
	{
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809344)]
		[return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
		public virtual extern stdole.StdFont GetDefaultFont([global::System.Runtime.InteropServices.InAttribute()] global::CyvaTor.FontType WhatFont);
	}
	
	/// <summary>
	/// The CoClass CTempFileClass.
	/// </summary>
	[global::System.Runtime.InteropServices.ComImportAttribute()]
	[global::System.Runtime.InteropServices.GuidAttribute("FD8D4C29-79A9-4CBA-B2B2-D90E46622A7A")]
	[global::System.Runtime.InteropServices.TypeLibTypeAttribute(global::System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
	[global::System.Runtime.InteropServices.ClassInterfaceAttribute(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
	public class CTempFileClass : global::CyvaTor.CTempFile, global::CyvaTor._CTempFile
	{
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809346)]
		public virtual extern void Init([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.DefaultParameterValueAttribute("???")] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string Prefix, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.DefaultParameterValueAttribute("")] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string Path);
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809347)]
		[return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		public virtual extern string GetTempFile();
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809348)]
		[return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		public virtual extern string GetTempPath();
	}
	
	/// <summary>
	/// The CoClass CUndoContextClass.
	/// </summary>
	[global::System.Runtime.InteropServices.ComImportAttribute()]
	[global::System.Runtime.InteropServices.GuidAttribute("813FB121-C08F-49C3-8854-87173BCC2567")]
	[global::System.Runtime.InteropServices.TypeLibTypeAttribute(global::System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
	[global::System.Runtime.InteropServices.ClassInterfaceAttribute(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
	public class CUndoContextClass : global::CyvaTor.CUndoContext, global::CyvaTor._CUndoContext
	{
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809348)]
		public virtual extern void Init([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref EnvDTE.DTE dteMain);
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809349)]
		public virtual extern void OpenContext([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string Name, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.DefaultParameterValueAttribute(false)] ref bool Strict);
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809350)]
		public virtual extern void SetAborted();
		
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809351)]
		public virtual extern void CloseContext();
		
		[global::System.Runtime.InteropServices.DispIdAttribute(1610809352)]
		public virtual extern bool IsOpen { [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] get; }
	}
	
	#if !(EXCLUDE_STRUCTS)
	[global::System.Runtime.InteropServices.StructLayoutAttribute(global::System.Runtime.InteropServices.LayoutKind.Sequential, Pack=4)]
	[global::System.Runtime.InteropServices.GuidAttribute("8F5766E9-6230-46DF-AE69-88BB5CD73A9C")]
	public struct ClassInfo
	{
		
		[global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
		public EnvDTE.CodeElement CodeElementObject;
		
		public short IsValid;
	}
	#endif
	
	#region Enumerations
	/// <summary>
	/// Enumeration eBrowseForFolderFlags.
	/// </summary>
	#if !(EXCLUDE_ENUMERATIONS)
	[global::System.Runtime.InteropServices.GuidAttribute("F45E63B6-B222-4E17-B966-A65E0EFA8221")]
	public enum EBrowseForFolderFlags
	{
		
		/// <summary>
		///Enumerated value eBrowseForFolderFlag_ReturnOnlyFSDirs.
		///</summary>
		eBrowseForFolderFlag_ReturnOnlyFSDirs = 1,
		
		/// <summary>
		///Enumerated value eBrowseForFolderFlag_DontGoBelowDomain.
		///</summary>
		eBrowseForFolderFlag_DontGoBelowDomain = 2,
		
		/// <summary>
		///Enumerated value eBrowseForFolderFlag_StatusText.
		///</summary>
		eBrowseForFolderFlag_StatusText = 4,
		
		/// <summary>
		///Enumerated value eBrowseForFolderFlag_ReturnFSAncestors.
		///</summary>
		eBrowseForFolderFlag_ReturnFSAncestors = 8,
		
		/// <summary>
		///Enumerated value eBrowseForFolderFlag_EditBox.
		///</summary>
		eBrowseForFolderFlag_EditBox = 16,
		
		/// <summary>
		///Enumerated value eBrowseForFolderFlag_Validate.
		///</summary>
		eBrowseForFolderFlag_Validate = 32,
		
		/// <summary>
		///Enumerated value eBrowseForFolderFlag_UseNewUI.
		///</summary>
		eBrowseForFolderFlag_UseNewUI = 64,
		
		/// <summary>
		///Enumerated value eBrowseForFolderFlag_BrowseForComputer.
		///</summary>
		eBrowseForFolderFlag_BrowseForComputer = 4096,
		
		/// <summary>
		///Enumerated value eBrowseForFolderFlag_BrowseForPrinter.
		///</summary>
		eBrowseForFolderFlag_BrowseForPrinter = 8192,
		
		/// <summary>
		///Enumerated value eBrowseForFolderFlag_IncludeFiles.
		///</summary>
		eBrowseForFolderFlag_IncludeFiles = 16384,
	}
	#endif
	
	/// <summary>
	/// Enumeration ECompareResult.
	/// </summary>
	#if !(EXCLUDE_ENUMERATIONS)
	[global::System.Runtime.InteropServices.GuidAttribute("B70FA5A6-CF89-4EC1-BAED-85E72395BED8")]
	public enum ECompareResult
	{
		
		/// <summary>
		///Enumerated value eCompareResult_BaseIsOlder.
		///</summary>
		eCompareResult_BaseIsOlder = 0,
		
		/// <summary>
		///Enumerated value eCompareResult_BaseIsNewer.
		///</summary>
		eCompareResult_BaseIsNewer = 1,
		
		/// <summary>
		///Enumerated value eCompareResult_Equal.
		///</summary>
		eCompareResult_Equal = 2,
		
		/// <summary>
		///Enumerated value eCompareResult_Unknown.
		///</summary>
		eCompareResult_Unknown = 100,
	}
	#endif
	
	/// <summary>
	/// Enumeration ECompareType.
	/// </summary>
	#if !(EXCLUDE_ENUMERATIONS)
	[global::System.Runtime.InteropServices.GuidAttribute("448C7D6C-BAF2-4FB3-A8D2-11640E3DEC0E")]
	public enum ECompareType
	{
		
		/// <summary>
		///Enumerated value eCompareType_FileVer.
		///</summary>
		eCompareType_FileVer = 0,
		
		/// <summary>
		///Enumerated value eCompareType_ProdVer.
		///</summary>
		eCompareType_ProdVer = 1,
	}
	#endif
	
	/// <summary>
	/// Enumeration EDialogType.
	/// </summary>
	#if !(EXCLUDE_ENUMERATIONS)
	[global::System.Runtime.InteropServices.GuidAttribute("3C255719-ABB9-4557-9825-A9B595DE56C2")]
	public enum EDialogType
	{
		
		/// <summary>
		///Enumerated value eDialogType_OpenFile.
		///</summary>
		eDialogType_OpenFile = 0,
		
		/// <summary>
		///Enumerated value eDialogType_SaveFile.
		///</summary>
		eDialogType_SaveFile = 1,
	}
	#endif
	
	/// <summary>
	/// Enumeration EDocLanguage.
	/// </summary>
	#if !(EXCLUDE_ENUMERATIONS)
	[global::System.Runtime.InteropServices.GuidAttribute("0512C431-31A8-4EA6-A20D-BDD1AFC20FE2")]
	public enum EDocLanguage
	{
		
		/// <summary>
		///Enumerated value dlVb.
		///</summary>
		dlVb = 0,
		
		/// <summary>
		///Enumerated value dlCsharp.
		///</summary>
		dlCsharp = 1,
		
		/// <summary>
		///Enumerated value dlCpp.
		///</summary>
		dlCpp = 2,
		
		/// <summary>
		///Enumerated value dlVbOrCsharp.
		///</summary>
		dlVbOrCsharp = 3,
		
		/// <summary>
		///Enumerated value dlVBOrCsharpOrCpp.
		///</summary>
		dlVBOrCsharpOrCpp = 4,
		
		/// <summary>
		///Neither VB nor C#: the filter the 2K5 Globals pass for other languages.
		///</summary>
		eLanOther = -1,
	}
	#endif
	
	/// <summary>
	/// Enumeration EDriverKind.
	/// </summary>
	#if !(EXCLUDE_ENUMERATIONS)
	[global::System.Runtime.InteropServices.GuidAttribute("518E6D03-23BA-4884-9B27-995336FA7691")]
	public enum EDriverKind
	{
		
		/// <summary>
		///Enumerated value eDriverKind_Printer.
		///</summary>
		eDriverKind_Printer = 0,
		
		/// <summary>
		///Enumerated value eDriverKind_Keyboard.
		///</summary>
		eDriverKind_Keyboard = 1,
		
		/// <summary>
		///Enumerated value eDriverKind_Language.
		///</summary>
		eDriverKind_Language = 2,
		
		/// <summary>
		///Enumerated value eDriverKind_Display.
		///</summary>
		eDriverKind_Display = 3,
		
		/// <summary>
		///Enumerated value eDriverKind_Mouse.
		///</summary>
		eDriverKind_Mouse = 4,
		
		/// <summary>
		///Enumerated value eDriverKind_Network.
		///</summary>
		eDriverKind_Network = 5,
		
		/// <summary>
		///Enumerated value eDriverKind_System.
		///</summary>
		eDriverKind_System = 6,
		
		/// <summary>
		///Enumerated value eDriverKind_Installable.
		///</summary>
		eDriverKind_Installable = 7,
		
		/// <summary>
		///Enumerated value eDriverKind_Sound.
		///</summary>
		eDriverKind_Sound = 8,
		
		/// <summary>
		///Enumerated value eDriverKind_Comm.
		///</summary>
		eDriverKind_Comm = 9,
		
		/// <summary>
		///Enumerated value eDriverKind_Unknown.
		///</summary>
		eDriverKind_Unknown = 100,
	}
	#endif
	
	/// <summary>
	/// Enumeration EErrAppSettings.
	/// </summary>
	#if !(EXCLUDE_ENUMERATIONS)
	[global::System.Runtime.InteropServices.GuidAttribute("95C5AD83-A818-48A0-BFC9-B3C21BA3AB80")]
	public enum EErrAppSettings
	{
		
		/// <summary>
		///Enumerated value eErrAppSettings_InvalidAppName.
		///</summary>
		eErrAppSettings_InvalidAppName = -2147204483,
		
		/// <summary>
		///Enumerated value eErrAppSettings_InvalidCompanyName.
		///</summary>
		eErrAppSettings_InvalidCompanyName = -2147204482,
		
		/// <summary>
		///Enumerated value eErrAppSettings_InvalidMainBranch.
		///</summary>
		eErrAppSettings_InvalidMainBranch = -2147204481,
		
		/// <summary>
		///Enumerated value eErrAppSettings_InvalidRootKey.
		///</summary>
		eErrAppSettings_InvalidRootKey = -2147204480,
		
		/// <summary>
		///Enumerated value eErrAppSettings_SaveSettingFailure.
		///</summary>
		eErrAppSettings_SaveSettingFailure = -2147204479,
		
		/// <summary>
		///Enumerated value eErrAppSettings_DeleteSettingFailure.
		///</summary>
		eErrAppSettings_DeleteSettingFailure = -2147204478,
		
		/// <summary>
		///Enumerated value eErrAppSettings_GetAllKeysFailure.
		///</summary>
		eErrAppSettings_GetAllKeysFailure = -2147204477,
		
		/// <summary>
		///Enumerated value eErrAppSettings_ComponentFailure.
		///</summary>
		eErrAppSettings_ComponentFailure = -2147204476,
	}
	#endif
	#endregion
}
