Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the CEH class of the product's error handling COM library AxCsEHNet10 (the
' try..catch dialogs, the enclosing of selected code, line numbers, custom code and the templates manager), which is
' not in the repository: only the members that ErrorHandling, BulkProcessor and the connector call. The
' files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsEHNet10

    ''' <summary>
    ''' What the bulk inserter and remover dialogs return: the chosen scope code (-1 when cancelled)
    ''' and the chosen scheme with its header and footer.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=4)> _
    Public Structure TCBulkRet
        ''' <summary>
        ''' Sequential layout with Pack 4 and this field order fix how the record is marshalled from
        ''' the COM library. Reordering or adding fields changes that layout.
        ''' </summary>
        Public Scope As Short
        Public Scheme As String
        Public Header As String
        Public Footer As String
    End Structure

    ''' <summary>
    ''' For a ComImport dual interface, the declaration order of the members sets their vtable
    ''' slots. These members must therefore keep this order, and CEHClass must implement the same
    ''' set.
    ''' </summary>
    <ComImport(), Guid("6E2B8D14-5A93-4C71-B0E6-2F9D7C41A853"), _
     TypeLibType(TypeLibTypeFlags.FHidden Or TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CEH
        ''' <summary>
        ''' The callers shown call Init right after New, before any other member.
        ''' </summary>
        Sub Init(ByVal DTEObject As EnvDTE80.DTE2, ByVal AddinObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As DraraRen._CAppSettings, ByVal AppSettings_HKLM As DraraRen._CAppSettings, ByVal DbCode As DAO.Database, ByVal DbTeam As DAO.Database)
        Sub Shutdown()
        Sub EncloseSelectionInTryCatchEx(ByVal ShowDialog As Boolean)
        Sub EncloseEachLineInTryCatch(ByVal ShowDialog As Boolean)
        Sub InsertLNUnattended(ByVal Mode As Integer)
        Sub RemoveLNUnattended(ByVal Mode As Integer)
        Sub ShowTryCatchManager()
        Sub InsertCC(ByVal ShowDialog As Boolean, ByVal NodeKey As String)
        Sub RemoveCC()
        ''' <summary>
        ''' The scheme name is what the dialog opens with. The record is returned by value, and
        ''' BulkProcessor copies Scheme, Header and Footer into its own scheme when Scope is not -1.
        ''' </summary>
        Function GetBulkInserterData(ByVal SchemeName As String) As TCBulkRet
        ''' <summary>
        ''' BulkProcessor reads only Scope from this result.
        ''' </summary>
        Function GetBulkRemoverData() As TCBulkRet
    End Interface

    ''' <summary>
    ''' The CoClass attribute lets VB code write New AxCsEHNet10.CEH, which creates a CEHClass and
    ''' hands it back through this interface.
    ''' </summary>
    <ComImport(), Guid("6E2B8D14-5A93-4C71-B0E6-2F9D7C41A853"), CoClass(GetType(CEHClass))> _
    Public Interface CEH
        Inherits _CEH
    End Interface

    ''' <summary>
    ''' Its GUID is the class identifier used when the object is created. ClassInterface None means
    ''' it exposes only the interfaces it implements.
    ''' </summary>
    <ComImport(), Guid("A47C3E92-1B6D-4F08-8D25-C9E0B3F716A4"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CEHClass
        Implements _CEH, CEH

        ''' <summary>
        ''' The empty bodies with these attributes are stubs: the runtime routes each call to the
        ''' COM object's implementation of the matching _CEH member. The same holds for every member
        ''' below.
        ''' </summary>
        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE80.DTE2, ByVal AddinObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As DraraRen._CAppSettings, ByVal AppSettings_HKLM As DraraRen._CAppSettings, ByVal DbCode As DAO.Database, ByVal DbTeam As DAO.Database) Implements _CEH.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Shutdown() Implements _CEH.Shutdown
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub EncloseSelectionInTryCatchEx(ByVal ShowDialog As Boolean) Implements _CEH.EncloseSelectionInTryCatchEx
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub EncloseEachLineInTryCatch(ByVal ShowDialog As Boolean) Implements _CEH.EncloseEachLineInTryCatch
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub InsertLNUnattended(ByVal Mode As Integer) Implements _CEH.InsertLNUnattended
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub RemoveLNUnattended(ByVal Mode As Integer) Implements _CEH.RemoveLNUnattended
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub ShowTryCatchManager() Implements _CEH.ShowTryCatchManager
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub InsertCC(ByVal ShowDialog As Boolean, ByVal NodeKey As String) Implements _CEH.InsertCC
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub RemoveCC() Implements _CEH.RemoveCC
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Function GetBulkInserterData(ByVal SchemeName As String) As TCBulkRet Implements _CEH.GetBulkInserterData
        End Function

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Function GetBulkRemoverData() As TCBulkRet Implements _CEH.GetBulkRemoverData
        End Function
    End Class

End Namespace
