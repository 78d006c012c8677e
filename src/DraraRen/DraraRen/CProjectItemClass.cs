/*
 * Exposes a COM coclass to .NET code. The runtime creates the object from the GUID on the class.
 * Each extern method has no body and forwards the call to the COM object under its DispId. Most
 * methods take an EnvDTE.ProjectItem by reference and return either a bool or a BSTR marshalled to
 * string. Every parameter is [In][Out] by ref, so the COM side may overwrite the caller's
 * variable.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace DraraRen
{
	/// <summary>
	/// ComImport with FCanCreate lets `new CProjectItemClass()` create the COM object.
	/// ClassInterfaceType.None means no class interface is generated, so COM sees the type only
	/// through the interfaces it implements.
	/// </summary>
	[ComImport]
	[Guid("17E7228F-6C94-4C5F-B4B0-9FC38A5F9900")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ClassInterface(ClassInterfaceType.None)]
	public class CProjectItemClass : _CProjectItem, CProjectItem
	{
		/// <summary>
		/// BStr marshalling converts the returned COM string into a .NET string.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809344)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string Name([In][Out][MarshalAs(UnmanagedType.Interface)] ref EnvDTE.ProjectItem piX);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809345)]
		public virtual extern bool CanScanChildren([In][Out][MarshalAs(UnmanagedType.Interface)] ref EnvDTE.ProjectItem piX);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809346)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string Extension([In][Out][MarshalAs(UnmanagedType.Interface)] ref EnvDTE.ProjectItem piX);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809347)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string SubType([In][Out][MarshalAs(UnmanagedType.Interface)] ref EnvDTE.ProjectItem piX);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809348)]
		public virtual extern bool IsDependentFile([In][Out][MarshalAs(UnmanagedType.Interface)] ref EnvDTE.ProjectItem piX);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809349)]
		public virtual extern bool IsLicencesLicxFile([In][Out][MarshalAs(UnmanagedType.Interface)] ref EnvDTE.ProjectItem piX);

		/// <summary>
		/// When the caller omits OnlyForWebSiteProjectItems, true is passed; since it goes by ref,
		/// the call can change that value.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809350)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string FullExtension([In][Out][MarshalAs(UnmanagedType.Interface)] ref EnvDTE.ProjectItem piX, [In][Out][Optional][DefaultParameterValue(true)] ref bool OnlyForWebSiteProjectItems);

		/// <summary>
		/// This parameter is named oPI rather than piX. S_SEP is a BSTR that defaults to a single
		/// backslash when omitted.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809351)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string RelativePath([In][Out][MarshalAs(UnmanagedType.Interface)] ref EnvDTE.ProjectItem oPI, [In][Out][Optional][DefaultParameterValue("\\")][MarshalAs(UnmanagedType.BStr)] ref string S_SEP);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809353)]
		public virtual extern bool IsMyProjectFolder([In][Out][MarshalAs(UnmanagedType.Interface)] ref EnvDTE.ProjectItem piX);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809354)]
		public virtual extern bool IsMyProjectBranch([In][Out][MarshalAs(UnmanagedType.Interface)] ref EnvDTE.ProjectItem piX);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809355)]
		public virtual extern bool CanAccessProjectItem([In][Out][MarshalAs(UnmanagedType.Interface)] ref EnvDTE.ProjectItem piX);

		/// <summary>
		/// This method returns an EnvDTE.FileCodeModel interface pointer rather than a string or
		/// bool. TestAspxDatasetSituation defaults to true when omitted.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809356)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern EnvDTE.FileCodeModel FileCodeModel([In][Out][MarshalAs(UnmanagedType.Interface)] ref EnvDTE.ProjectItem piX, [In][Out][Optional][DefaultParameterValue(true)] ref bool TestAspxDatasetSituation);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809357)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string Kind([In][Out][MarshalAs(UnmanagedType.Interface)] ref EnvDTE.ProjectItem piX);

		/// <summary>
		/// Along with the project item, this method also takes a CAppSettings COM interface by
		/// reference.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809359)]
		public virtual extern bool IsExceptedProjectItem([In][Out][MarshalAs(UnmanagedType.Interface)] ref EnvDTE.ProjectItem piX, [In][Out][MarshalAs(UnmanagedType.Interface)] ref CAppSettings oApp);

		/// <summary>
		/// This is the only method in this class with no parameters and no return value.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809360)]
		public virtual extern void LoadWebSiteFileRelations();

		/// <summary>
		/// Unlike the other methods, this one takes a BSTR extension string by reference instead of
		/// a project item.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809362)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string ParentExtensionOfWebSiteFile([In][Out][MarshalAs(UnmanagedType.BStr)] ref string sFileExtension);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809363)]
		public virtual extern bool IsIncludedInProject([In][Out][MarshalAs(UnmanagedType.Interface)] ref EnvDTE.ProjectItem piX);
	}
}
