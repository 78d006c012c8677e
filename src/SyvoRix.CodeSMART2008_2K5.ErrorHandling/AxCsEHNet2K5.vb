Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the CEH class of the product's error handling COM library AxCsEHNet2K5,
' which is not in the repository: only the members that ErrorHandling, BulkProcessor and the
' connector's error handling commands call. The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsEHNet2K5

    ''' <summary>What the bulk inserter's window returns: the scope code, the scheme and its texts.</summary>
    Public Structure TCBulkRet
        Public Scope As Short
        Public Scheme As String
        Public Header As String
        Public Footer As String
    End Structure

    ''' <summary>
    ''' Dual and dispatchable, so calls can bind through the vtable or through IDispatch. FHidden
    ''' keeps the interface out of object browsers, and FNonExtensible means no members are added at
    ''' run time.
    ''' </summary>
    <ComImport(), Guid("0F6E0C51-3B0B-4C35-9E0A-5D3C7C2B8A41"), _
     TypeLibType(TypeLibTypeFlags.FHidden Or TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CEH
        ''' <summary>
        ''' Init receives the IDE, the add-in, both CyvaTor settings stores (current user and
        ''' machine) and two DAO databases, all as COM references.
        ''' </summary>
        Sub Init(ByVal DteObject As EnvDTE.DTE, ByVal AddinObject As EnvDTE.AddIn, ByVal AppSettingsObject_HKCU As CyvaTor.CAppSettings, ByVal AppSettingsObject_HKLM As CyvaTor.CAppSettings, ByVal DbCode As DAO.Database, ByVal DbTeam As DAO.Database)
        Sub Shutdown()
        Sub EncloseSelectionInTryCatchEx(ByVal ShowDialog As Boolean)
        Sub EncloseEachLineInTryCatch(ByVal ShowDialog As Boolean)
        ''' <summary>
        ''' Unattended is a 32-bit Integer, unlike the Boolean ShowDialog of the enclose methods, so
        ''' callers pass a number here.
        ''' </summary>
        Sub InsertLNUnattended(ByVal Unattended As Integer)
        Sub RemoveLNUnattended(ByVal Unattended As Integer)
        Sub InsertCC(ByVal Unattended As Integer, ByVal NodeKey As String)
        Sub RemoveCC()
        Sub InsertTracing()
        Sub RemoveTracing()
        Sub ShowTryCatchManager()
        ''' <summary>
        ''' The result comes back as a TCBulkRet by value. Its Scope, Scheme, Header and Footer
        ''' fields carry the window's choice for the named scheme.
        ''' </summary>
        Function GetBulkInserterData(ByVal SchemeName As String) As TCBulkRet
        Function GetBulkRemoverData() As TCBulkRet
    End Interface

    ''' <summary>
    ''' Because it has the same GUID as _CEH, this interface names the same COM interface. Its
    ''' CoClass attribute lets code write New CEH, which creates a CEHClass instance.
    ''' </summary>
    <ComImport(), Guid("0F6E0C51-3B0B-4C35-9E0A-5D3C7C2B8A41"), CoClass(GetType(CEHClass))> _
    Public Interface CEH
        Inherits _CEH
    End Interface

    ''' <summary>
    ''' ClassInterfaceType.None generates no class interface, so the object is reached only through
    ''' _CEH and CEH. FCanCreate marks the class as creatable, and its GUID is the CLSID used for
    ''' that creation.
    ''' </summary>
    <ComImport(), Guid("7B1D4F62-93C8-4E1A-A6F3-2C58D0E4B917"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CEHClass
        Implements _CEH, CEH

        ''' <summary>
        ''' InternalCall with MethodCodeType.Runtime gives every method here an empty body that is
        ''' never run. The runtime sends each call to the COM object instead.
        ''' </summary>
        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DteObject As EnvDTE.DTE, ByVal AddinObject As EnvDTE.AddIn, ByVal AppSettingsObject_HKCU As CyvaTor.CAppSettings, ByVal AppSettingsObject_HKLM As CyvaTor.CAppSettings, ByVal DbCode As DAO.Database, ByVal DbTeam As DAO.Database) Implements _CEH.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Shutdown() Implements _CEH.Shutdown
        End Sub

        ''' <summary>
        ''' As in the interface, ShowDialog is a Boolean here, while the line-number and comment
        ''' members take Integer.
        ''' </summary>
        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub EncloseSelectionInTryCatchEx(ByVal ShowDialog As Boolean) Implements _CEH.EncloseSelectionInTryCatchEx
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub EncloseEachLineInTryCatch(ByVal ShowDialog As Boolean) Implements _CEH.EncloseEachLineInTryCatch
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub InsertLNUnattended(ByVal Unattended As Integer) Implements _CEH.InsertLNUnattended
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub RemoveLNUnattended(ByVal Unattended As Integer) Implements _CEH.RemoveLNUnattended
        End Sub

        ''' <summary>
        ''' InsertCC is the only member that takes a string key beside the Unattended number.
        ''' </summary>
        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub InsertCC(ByVal Unattended As Integer, ByVal NodeKey As String) Implements _CEH.InsertCC
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub RemoveCC() Implements _CEH.RemoveCC
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub InsertTracing() Implements _CEH.InsertTracing
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub RemoveTracing() Implements _CEH.RemoveTracing
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub ShowTryCatchManager() Implements _CEH.ShowTryCatchManager
        End Sub

        ''' <summary>
        ''' The returned structure is the runtime's conversion of the COM result, so its fields are
        ''' filled only from what the COM object sets.
        ''' </summary>
        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Function GetBulkInserterData(ByVal SchemeName As String) As TCBulkRet Implements _CEH.GetBulkInserterData
        End Function

        ''' <summary>
        ''' GetBulkRemoverData takes no scheme name and returns the same structure type as
        ''' GetBulkInserterData.
        ''' </summary>
        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Function GetBulkRemoverData() As TCBulkRet Implements _CEH.GetBulkRemoverData
        End Function
    End Class

End Namespace
