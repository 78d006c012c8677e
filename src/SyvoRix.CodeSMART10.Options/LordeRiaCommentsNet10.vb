Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the CComments class of the product's COM library LordeRiaCommentsNet10, which is not in
' the repository: only the members that the Standard Comments option pane calls.
' The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.LordeRiaCommentsNet10

    ''' <summary>
    ''' Dual interface that carries the callable members. Its TypeLibType flags mark it hidden,
    ''' dual, non-extensible and dispatchable, so calls can go through the vtable or through
    ''' IDispatch.
    ''' </summary>
    <ComImport(), Guid("2BFF822A-83AD-43A7-92E6-74CECA937B9E"), _
     TypeLibType(TypeLibTypeFlags.FHidden Or TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CComments
        ''' <summary>
        ''' Takes the same kinds of references that GlobalTypes holds (IDE, add-in, both settings
        ''' stores, DAO workspace), plus two DAO databases.
        ''' </summary>
        Sub Init(ByVal DTEObject As EnvDTE80.DTE2, ByVal AddInObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As DraraRen.CAppSettings, ByVal AppSettings_HKLM As DraraRen.CAppSettings, ByVal DbCode As DAO.Database, ByVal DbTeam As DAO.Database, ByVal WorkspaceObject As DAO.Workspace)
        Sub CustomizeTemplates()
        Sub Shutdown()
        Sub InsertComment(ByVal CommentType As Integer)
        Sub InsertRightComment()
        Sub InsertEmbraceCustomComment()
    End Interface

    ''' <summary>
    ''' Shares the GUID of _CComments, and the CoClass attribute lets code write New CComments(),
    ''' which the runtime turns into creation of CCommentsClass.
    ''' </summary>
    <ComImport(), Guid("2BFF822A-83AD-43A7-92E6-74CECA937B9E"), CoClass(GetType(CCommentsClass))> _
    Public Interface CComments
        Inherits _CComments
    End Interface

    ''' <summary>
    ''' ClassInterfaceType.None stops the runtime from generating a class interface, so only the two
    ''' declared interfaces are exposed. This GUID is the one COM activation uses.
    ''' </summary>
    <ComImport(), Guid("9D8C9B44-F4C1-4CAD-AFAC-94DB0D601069"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CCommentsClass
        Implements _CComments, CComments

        ''' <summary>
        ''' InternalCall with MethodCodeType.Runtime leaves the body empty, and the runtime forwards
        ''' each call to the COM object. Every member below follows the same pattern.
        ''' </summary>
        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE80.DTE2, ByVal AddInObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As DraraRen.CAppSettings, ByVal AppSettings_HKLM As DraraRen.CAppSettings, ByVal DbCode As DAO.Database, ByVal DbTeam As DAO.Database, ByVal WorkspaceObject As DAO.Workspace) Implements _CComments.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub CustomizeTemplates() Implements _CComments.CustomizeTemplates
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Shutdown() Implements _CComments.Shutdown
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub InsertComment(ByVal CommentType As Integer) Implements _CComments.InsertComment
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub InsertRightComment() Implements _CComments.InsertRightComment
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub InsertEmbraceCustomComment() Implements _CComments.InsertEmbraceCustomComment
        End Sub
    End Class

End Namespace
