// Interop declaration of the CNameBuilder class of the product's naming standards COM library AxCsNamingStandardsNet2K3,
// which is not in the repository: only the members that NameBuilder, StandardsManager and 015 call. The files name no IIDs
// or CLSIDs, so the GUIDs are new; the class and element kinds reach the component as 075's own enums (their numbers).
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using SyvoRix.CodeSMART2008_2K3.Standards;

namespace AxCsNamingStandardsNet2K3
{
    /// <summary>
    /// Dual, dispatchable COM interface of the name builder. For an imported interface, the order
    /// of the declarations fixes the vtable slots, so the members must stay in this order. They
    /// must also keep these exact signatures, including the ref parameters.
    /// </summary>
    [ComImport, Guid("B288A50E-1395-459D-A0CA-D60A9C0DBCD7"),
     TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CNameBuilder
    {
        void Init(ref EnvDTE.DTE DteObject, ref EnvDTE.AddIn AddinObject, ref SolvaRen.CAppSettings AppSettingsObject_HKCU, ref SolvaRen.CAppSettings AppSettingsObject_HKLM, ref DAO.Database DbCode, ref DAO.Database DbTeam, ref DAO.Workspace WorkspaceObject);
        string GetStdControlName(string SignificantText, string ControlTypeFulName, SolvaRen.EFileType CurrentLanguage);
        string GetStdVariableName(string VariableName, string VariableTypeFullName, ref short VarPosition, SolvaRen.EFileType CurrentLanguage);
        string GetStdArgumentName(string ArgumentName, string ArgumentTypeFullName, SolvaRen.EFileType CurrentLanguage);
        string GetStdClassName(string SignificantText, ClassKind AClassKind);
        bool ConformsToStandards(string Name, ElementKind AnElementKind);
        void Customize();
    }

    /// <summary>
    /// Carries the same GUID as _CNameBuilder, so both describe one COM interface. Through CoClass,
    /// writing new CNameBuilder() in C# creates a CNameBuilderClass instance.
    /// </summary>
    [ComImport, Guid("B288A50E-1395-459D-A0CA-D60A9C0DBCD7"), CoClass(typeof(CNameBuilderClass))]
    public interface CNameBuilder : _CNameBuilder
    {
    }

    /// <summary>
    /// Creatable coclass with no generated class interface. Each extern method below has no managed
    /// body, and the runtime forwards the call to the COM object.
    /// </summary>
    [ComImport, Guid("94337E08-86BC-4C39-ACF3-5AA922297AAE"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CNameBuilderClass : _CNameBuilder, CNameBuilder
    {
        /// <summary>
        /// The host objects and both databases are passed by reference to the component.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void Init(ref EnvDTE.DTE DteObject, ref EnvDTE.AddIn AddinObject, ref SolvaRen.CAppSettings AppSettingsObject_HKCU, ref SolvaRen.CAppSettings AppSettingsObject_HKLM, ref DAO.Database DbCode, ref DAO.Database DbTeam, ref DAO.Workspace WorkspaceObject);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual string GetStdControlName(string SignificantText, string ControlTypeFulName, SolvaRen.EFileType CurrentLanguage);

        /// <summary>
        /// Arguments and variables are named from their own name, their type's full name and the
        /// current language.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual string GetStdVariableName(string VariableName, string VariableTypeFullName, ref short VarPosition, SolvaRen.EFileType CurrentLanguage);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual string GetStdArgumentName(string ArgumentName, string ArgumentTypeFullName, SolvaRen.EFileType CurrentLanguage);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual string GetStdClassName(string SignificantText, ClassKind AClassKind);

        /// <summary>
        /// Checks a name against the standards for the given kind of element and returns whether it
        /// conforms.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual bool ConformsToStandards(string Name, ElementKind AnElementKind);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void Customize();
    }
}
