Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the CNameBuilder class of the product's naming standards COM library
' AxCsNamingStandardsNet10, which is not in the repository: only the members that the code builders, the
' controls renamer and the standards manager call. The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsNamingStandardsNet10

    ''' <summary>
    ''' A ComImport interface is dual by default, so calls bind to vtable slots by position: members
    ''' must stay in the COM interface's order, and adding, removing or reordering one shifts every
    ''' later slot.
    ''' </summary>
    <ComImport(), Guid("5B7E2C94-1D3A-4F68-A0B9-3C8E6F21D4A7"), _
     TypeLibType(TypeLibTypeFlags.FHidden Or TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CNameBuilder
        Sub Init(ByVal DTEObject As EnvDTE80.DTE2, ByVal AddinObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As DraraRen.CAppSettings, ByVal AppSettings_HKLM As DraraRen.CAppSettings, ByVal DbCode As DAO.Database, ByVal DbTeam As DAO.Database, ByVal Workspace As DAO.Workspace)
        Sub Customize()
        ''' <summary>
        ''' Callers may omit the last two arguments, which then arrive as 0 and EFile_Unknown; the
        ''' argument and control variants have no defaults, so they always need the language.
        ''' </summary>
        Function GetStdVariableName(ByVal VariableName As String, ByVal VariableTypeFullName As String, Optional ByVal VarPosition As Short = 0, Optional ByVal CurrentLanguage As DraraRen.EFileType = DraraRen.EFileType.EFile_Unknown) As String
        Function GetStdArgumentName(ByVal ArgumentName As String, ByVal ArgumentTypeFullName As String, ByVal CurrentLanguage As DraraRen.EFileType) As String
        Function GetStdControlName(ByVal SignificantText As String, ByVal ControlTypeFullName As String, ByVal CurrentLanguage As DraraRen.EFileType) As String
    End Interface

    ''' <summary>
    ''' Shares its GUID with _CNameBuilder, so both name the same COM interface; the CoClass
    ''' attribute makes New CNameBuilder create a CNameBuilderClass.
    ''' </summary>
    <ComImport(), Guid("5B7E2C94-1D3A-4F68-A0B9-3C8E6F21D4A7"), CoClass(GetType(CNameBuilderClass))> _
    Public Interface CNameBuilder
        Inherits _CNameBuilder
    End Interface

    ''' <summary>
    ''' This GUID is the class id used to create the COM object, distinct from the interface GUID.
    ''' ClassInterfaceType.None exposes only the implemented interfaces, and FCanCreate marks the
    ''' class as creatable.
    ''' </summary>
    <ComImport(), Guid("E3A41F5C-82B7-4D09-9C6E-7F1B2A58D360"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CNameBuilderClass
        Implements _CNameBuilder, CNameBuilder

        ''' <summary>
        ''' InternalCall with MethodCodeType.Runtime leaves each body empty; the runtime forwards
        ''' the call to the COM object through _CNameBuilder, so code placed here would never run.
        ''' </summary>
        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE80.DTE2, ByVal AddinObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As DraraRen.CAppSettings, ByVal AppSettings_HKLM As DraraRen.CAppSettings, ByVal DbCode As DAO.Database, ByVal DbTeam As DAO.Database, ByVal Workspace As DAO.Workspace) Implements _CNameBuilder.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Customize() Implements _CNameBuilder.Customize
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Function GetStdVariableName(ByVal VariableName As String, ByVal VariableTypeFullName As String, Optional ByVal VarPosition As Short = 0, Optional ByVal CurrentLanguage As DraraRen.EFileType = DraraRen.EFileType.EFile_Unknown) As String Implements _CNameBuilder.GetStdVariableName
        End Function

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Function GetStdArgumentName(ByVal ArgumentName As String, ByVal ArgumentTypeFullName As String, ByVal CurrentLanguage As DraraRen.EFileType) As String Implements _CNameBuilder.GetStdArgumentName
        End Function

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Function GetStdControlName(ByVal SignificantText As String, ByVal ControlTypeFullName As String, ByVal CurrentLanguage As DraraRen.EFileType) As String Implements _CNameBuilder.GetStdControlName
        End Function
    End Class

End Namespace
