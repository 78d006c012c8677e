Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the CComments class of the product's COM library AxCsCommentsNet2K3, which is not in
' the repository: only the members that the Standard Comments option pane and the connector (016) call.
' The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsCommentsNet2K3

    ''' <summary>
    ''' The members of a ComImport interface map to vtable slots in declaration order, so adding,
    ''' removing or reordering members here changes which COM method each early-bound call reaches.
    ''' </summary>
    <ComImport(), Guid("C3D69FF5-B324-4306-90BE-7D906F597272"), _
     TypeLibType(TypeLibTypeFlags.FHidden Or TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CComments
        ''' <summary>
        ''' Each argument is passed to the COM object as a reference, and no member returns a value,
        ''' so a failing COM call shows up only as an exception at the caller.
        ''' </summary>
        Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AddInObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As SolvaRen.CAppSettings, ByVal AppSettings_HKLM As SolvaRen.CAppSettings, ByVal DbCode As DAO.Database, ByVal DbTeam As DAO.Database, ByVal WorkspaceObject As DAO.Workspace)
        Sub CustomizeTemplates()
        Sub Shutdown()
        Sub InsertComment(ByVal CommentType As Integer)
        Sub InsertRightComment()
        Sub InsertEmbraceCustomComment()
    End Interface

    ''' <summary>
    ''' This interface reuses the IID of _CComments and names CCommentsClass as its coclass, so code
    ''' can write New CComments() and the runtime creates the COM object behind CCommentsClass.
    ''' </summary>
    <ComImport(), Guid("C3D69FF5-B324-4306-90BE-7D906F597272"), CoClass(GetType(CCommentsClass))> _
    Public Interface CComments
        Inherits _CComments
    End Interface

    ''' <summary>
    ''' With ClassInterface None no extra class interface is generated, so the object is reached
    ''' through _CComments, and this GUID is the class ID used for activation.
    ''' </summary>
    <ComImport(), Guid("65237928-CAC1-431F-9D0E-1ADD3C3D81AD"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CCommentsClass
        Implements _CComments, CComments

        ''' <summary>
        ''' InternalCall with the Runtime code type leaves each body empty on purpose, because the
        ''' runtime forwards the call to the COM object. No code belongs inside these methods.
        ''' </summary>
        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AddInObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As SolvaRen.CAppSettings, ByVal AppSettings_HKLM As SolvaRen.CAppSettings, ByVal DbCode As DAO.Database, ByVal DbTeam As DAO.Database, ByVal WorkspaceObject As DAO.Workspace) Implements _CComments.Init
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
