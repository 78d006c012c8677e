Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the CNameBuilder class of the product's naming standards COM library
' AxCsNamingStandardsNet2K5, which is not in the repository: only the members that NameBuilder,
' StandardsManager and the advanced code builders call. The files name no IIDs or CLSIDs, so the
' GUIDs are new; the element and class kinds reach the component as their numbers.
Namespace Global.AxCsNamingStandardsNet2K5

    ''' <summary>
    ''' Being dual, the interface can be called through its vtable, whose slots follow the order the
    ''' members are declared in below, or by name through IDispatch; reordering, adding or removing
    ''' members shifts the vtable slots.
    ''' </summary>
    <ComImport(), Guid("EBA8BA7C-C03A-4839-9858-EB92DCC29FE1"), _
     TypeLibType(TypeLibTypeFlags.FHidden Or TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CNameBuilder
        ''' <summary>
        ''' Every argument here is an object reference, so the DTE, add-in, settings and DAO objects
        ''' are passed across as COM interface pointers.
        ''' </summary>
        Sub Init(ByVal DteObject As EnvDTE.DTE, ByVal AddinObject As EnvDTE.AddIn, ByVal AppSettingsObject_HKCU As CyvaTor.CAppSettings, ByVal AppSettingsObject_HKLM As CyvaTor.CAppSettings, ByVal DbCode As DAO.Database, ByVal DbTeam As DAO.Database, ByVal WorkspaceObject As DAO.Workspace)
        Function GetStdControlName(ByVal SignificantText As String, ByVal ControlTypeFulName As String, ByVal CurrentLanguage As CyvaTor.EFileType) As String
        ''' <summary>
        ''' A caller that omits VarPosition or CurrentLanguage passes 0 for each, the second as an
        ''' EFileType value of 0.
        ''' </summary>
        Function GetStdVariableName(ByVal VariableName As String, ByVal VariableTypeFullName As String, Optional ByVal VarPosition As Short = 0, Optional ByVal CurrentLanguage As CyvaTor.EFileType = 0) As String
        ''' <summary>
        ''' AClassKind is not checked on this side; any Integer is passed through unchanged.
        ''' </summary>
        Function GetStdClassName(ByVal SignificantText As String, ByVal AClassKind As Integer) As String
        ''' <summary>
        ''' AnElementKind is likewise passed through unchecked.
        ''' </summary>
        Function ConformsToStandards(ByVal Name As String, ByVal AnElementKind As Integer) As Boolean
        Sub Customize()
        Function GetStdArgumentName(ByVal ArgumentName As String, ByVal ArgumentTypeFullName As String, ByVal CurrentLanguage As CyvaTor.EFileType) As String
    End Interface

    ''' <summary>
    ''' This interface carries the same GUID as _CNameBuilder and adds no members; through the
    ''' CoClass attribute, New CNameBuilder in VB creates a CNameBuilderClass instance.
    ''' </summary>
    <ComImport(), Guid("EBA8BA7C-C03A-4839-9858-EB92DCC29FE1"), CoClass(GetType(CNameBuilderClass))> _
    Public Interface CNameBuilder
        Inherits _CNameBuilder
    End Interface

    ''' <summary>
    ''' With no class interface generated, the object is reached through _CNameBuilder and
    ''' CNameBuilder, and the GUID here is the CLSID used when the class is created.
    ''' </summary>
    <ComImport(), Guid("56BF6534-E12D-45D2-A2A2-B2F2B932174F"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CNameBuilderClass
        Implements _CNameBuilder, CNameBuilder

        ''' <summary>
        ''' The empty bodies never run: InternalCall with a Runtime code type makes the runtime
        ''' forward each call to the COM object's matching interface member.
        ''' </summary>
        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DteObject As EnvDTE.DTE, ByVal AddinObject As EnvDTE.AddIn, ByVal AppSettingsObject_HKCU As CyvaTor.CAppSettings, ByVal AppSettingsObject_HKLM As CyvaTor.CAppSettings, ByVal DbCode As DAO.Database, ByVal DbTeam As DAO.Database, ByVal WorkspaceObject As DAO.Workspace) Implements _CNameBuilder.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Function GetStdControlName(ByVal SignificantText As String, ByVal ControlTypeFulName As String, ByVal CurrentLanguage As CyvaTor.EFileType) As String Implements _CNameBuilder.GetStdControlName
        End Function

        ''' <summary>
        ''' The defaults repeat those on the interface, so calls through the class and through the
        ''' interface send the same values when arguments are omitted.
        ''' </summary>
        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Function GetStdVariableName(ByVal VariableName As String, ByVal VariableTypeFullName As String, Optional ByVal VarPosition As Short = 0, Optional ByVal CurrentLanguage As CyvaTor.EFileType = 0) As String Implements _CNameBuilder.GetStdVariableName
        End Function

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Function GetStdClassName(ByVal SignificantText As String, ByVal AClassKind As Integer) As String Implements _CNameBuilder.GetStdClassName
        End Function

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Function ConformsToStandards(ByVal Name As String, ByVal AnElementKind As Integer) As Boolean Implements _CNameBuilder.ConformsToStandards
        End Function

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Customize() Implements _CNameBuilder.Customize
        End Sub

        ''' <summary>
        ''' Unlike GetStdVariableName, every parameter here is required, CurrentLanguage included.
        ''' </summary>
        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Function GetStdArgumentName(ByVal ArgumentName As String, ByVal ArgumentTypeFullName As String, ByVal CurrentLanguage As CyvaTor.EFileType) As String Implements _CNameBuilder.GetStdArgumentName
        End Function
    End Class

End Namespace
