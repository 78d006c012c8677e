// Interop declaration of the CCodeBuildersNet class of the product's COM library AxCsCodeBuildersNet10, which is
// not in the repository: only the members that CodeBuilders calls. The files name no IIDs or CLSIDs, so the GUIDs
// are new, and ENewItem holds the three kinds of item that CodeBuilders asks for.
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace AxCsCodeBuildersNet10
{
    public enum ENewItem
    {
        IsProperty = 1,
        IsMethod = 2,
        IsClass = 3
    }

    [ComImport, Guid("B374F6F6-C55A-4861-8992-18023CF90C9C"),
     TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CCodeBuildersNet
    {
        void Init(ref EnvDTE80.DTE2 DTEObject, ref EnvDTE.AddIn AddinObject, ref DraraRen.CAppSettings AppSettings_HKCU, ref DraraRen.CAppSettings AppSettings_HKLM, ref DAO.Database DbCode, ref DAO.Database DbTeam, ref DAO.Workspace WorkspaceObject);
        void NewItem(ref EnvDTE.CodeElement OldElement, ref ENewItem NewItem);
        void NewSQLLongString();
        void SwitchAssignmentValues();
    }

    [ComImport, Guid("B374F6F6-C55A-4861-8992-18023CF90C9C"), CoClass(typeof(CCodeBuildersNetClass))]
    public interface CCodeBuildersNet : _CCodeBuildersNet
    {
    }

    [ComImport, Guid("0AEDB0CD-8A62-4569-8F23-7C98F957F4B3"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CCodeBuildersNetClass : _CCodeBuildersNet, CCodeBuildersNet
    {
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void Init(ref EnvDTE80.DTE2 DTEObject, ref EnvDTE.AddIn AddinObject, ref DraraRen.CAppSettings AppSettings_HKCU, ref DraraRen.CAppSettings AppSettings_HKLM, ref DAO.Database DbCode, ref DAO.Database DbTeam, ref DAO.Workspace WorkspaceObject);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void NewItem(ref EnvDTE.CodeElement OldElement, ref ENewItem NewItem);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void NewSQLLongString();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void SwitchAssignmentValues();
    }
}
