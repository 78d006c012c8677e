Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the CComments class of the product's COM library AxCsCommentsNet2K5, which is not in
' the repository: only the members that the Standard Comments option pane and the connector's commenting tools call.
' The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsCommentsNet2K5

    ''' <summary>
    ''' The dual, dispatchable layout lets calls go through the vtable, so member order here must
    ''' match the COM interface's slot order: reordering or inserting a member shifts every later
    ''' call to the wrong slot.
    ''' </summary>
    <ComImport(), Guid("5C0E2B8D-7A14-4F3B-9D61-2E84B1C7A905"), _
     TypeLibType(TypeLibTypeFlags.FHidden Or TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CComments
        ''' <summary>
        ''' The host environment objects, both settings stores and the DAO databases and workspace
        ''' are handed over in one call, so Init has to run before the insert and customize members
        ''' are used.
        ''' </summary>
        Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AddInObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As CyvaTor.CAppSettings, ByVal AppSettings_HKLM As CyvaTor.CAppSettings, ByVal DbCode As DAO.Database, ByVal DbTeam As DAO.Database, ByVal WorkspaceObject As DAO.Workspace)
        Sub CustomizeTemplates()
        ''' <summary>
        ''' The enum crosses to COM as its underlying integer, so the number of each member decides
        ''' the comment kind.
        ''' </summary>
        Sub InsertComment(ByVal CommentType As ECmt_type)
        Sub InsertEmbraceCustomComment()
        Sub InsertRightComment()
        Sub Shutdown()
    End Interface

    ''' <summary>
    ''' Sharing the GUID of _CComments makes this the same COM interface, and CoClass lets New
    ''' CComments() create a CCommentsClass.
    ''' </summary>
    <ComImport(), Guid("5C0E2B8D-7A14-4F3B-9D61-2E84B1C7A905"), CoClass(GetType(CCommentsClass))> _
    Public Interface CComments
        Inherits _CComments
    End Interface

    ''' <summary>
    ''' ClassInterface None generates no class interface of its own, so callers reach the object
    ''' only through _CComments or CComments.
    ''' </summary>
    <ComImport(), Guid("A3F96D27-0B5E-4C88-8E12-6D47C9B03F1A"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CCommentsClass
        Implements _CComments, CComments

        ''' <summary>
        ''' InternalCall with Runtime code leaves each body empty; the runtime forwards the call to
        ''' the COM object, and the same holds for every member below.
        ''' </summary>
        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AddInObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As CyvaTor.CAppSettings, ByVal AppSettings_HKLM As CyvaTor.CAppSettings, ByVal DbCode As DAO.Database, ByVal DbTeam As DAO.Database, ByVal WorkspaceObject As DAO.Workspace) Implements _CComments.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub CustomizeTemplates() Implements _CComments.CustomizeTemplates
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub InsertComment(ByVal CommentType As ECmt_type) Implements _CComments.InsertComment
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub InsertEmbraceCustomComment() Implements _CComments.InsertEmbraceCustomComment
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub InsertRightComment() Implements _CComments.InsertRightComment
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Shutdown() Implements _CComments.Shutdown
        End Sub
    End Class

    '' The kind of comment that InsertComment inserts: the numbers that the VS 2003 and CodeSMART 10 connectors pass.
    Public Enum ECmt_type
        ''' <summary>
        ''' Members are listed out of numeric order, and only the values count: the module header
        ''' passes 8 and the interface header 7, after the three embrace kinds.
        ''' </summary>
        SC_CMT_DOCUMENT_HEADER = 0
        SC_CMT_CLASS_HEADER = 1
        SC_CMT_INTERFACE_HEADER = 7
        SC_CMT_MODULE_HEADER = 8
        SC_CMT_MEMBER_HEADER = 2
        SC_CMT_EMBRACE_ADDED_BY = 3
        SC_CMT_EMBRACE_MODIFIED_BY = 4
        SC_CMT_EMBRACE_REMOVED_BY = 5
    End Enum

End Namespace
