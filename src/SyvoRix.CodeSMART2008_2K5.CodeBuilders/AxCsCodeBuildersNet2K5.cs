// Interop declaration of the CCodeBuildersNet class of the product's COM library AxCsCodeBuildersNet2K5, which is
// not in the repository: only the members that CodeBuilders calls. The files name no IIDs or CLSIDs, so the GUIDs
// are new, and ENewItem holds the three kinds of item that CodeBuilders asks for.
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace AxCsCodeBuildersNet2K5
{
    public enum ENewItem
    {
        AddProperty = 1,
        AddMethod = 2,
        InsertClass = 3
    }

    [ComImport, Guid("6F0B7E52-3C1D-4E8A-9B47-2D5A8C61F0E3"),
     TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CCodeBuildersNet
    {
        void Init(ref EnvDTE.DTE DTEObject, ref EnvDTE.AddIn AddinObject, ref CyvaTor.CAppSettings AppSettings_HKCU, ref CyvaTor.CAppSettings AppSettings_HKLM, ref DAO.Database DbCode, ref DAO.Database DbTeam, ref DAO.Workspace WorkspaceObject);
        void NewItem(EnvDTE.CodeElement OldElement, ENewItem NewItem);
        void NewSQLLongString();
        void SwitchAssignmentValues();
    }

    [ComImport, Guid("6F0B7E52-3C1D-4E8A-9B47-2D5A8C61F0E3"), CoClass(typeof(CCodeBuildersNetClass))]
    public interface CCodeBuildersNet : _CCodeBuildersNet
    {
    }

    [ComImport, Guid("C2E94A17-8B5F-4D63-A0E8-71F3B9D4C526"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CCodeBuildersNetClass : _CCodeBuildersNet, CCodeBuildersNet
    {
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void Init(ref EnvDTE.DTE DTEObject, ref EnvDTE.AddIn AddinObject, ref CyvaTor.CAppSettings AppSettings_HKCU, ref CyvaTor.CAppSettings AppSettings_HKLM, ref DAO.Database DbCode, ref DAO.Database DbTeam, ref DAO.Workspace WorkspaceObject);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void NewItem(EnvDTE.CodeElement OldElement, ENewItem NewItem);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void NewSQLLongString();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void SwitchAssignmentValues();
    }
}
