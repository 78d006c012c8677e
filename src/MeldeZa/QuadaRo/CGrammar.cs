/*
 * Declares the COM interop interfaces through which managed code drives two native objects: a
 * grammar parser and a grid-based code analysis view. Each member has no managed body; the runtime
 * forwards the call to the COM object, marshals strings as BSTR and copies by-ref arguments back
 * after the call. The grammar interfaces expose a parse result as int node handles. Parse or
 * ParseText fills it, and node queries such as GetParent, GetChild, GetValue and GetLine take a
 * node int and return another int or a string. The two grammar interfaces share one member list
 * and one set of DispIds and differ only by GUID.
 */
namespace QuadaRo
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The GUID is the interface id passed to QueryInterface, so the cast to this interface
    /// succeeds only if the native object implements exactly this id; editing it breaks every cast.
    /// </summary>
    [ComImport, Guid("F6F08AAE-A4E6-47BF-A207-A99305757B19"), TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface CGrammar___v0
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030000)]
        void Init();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030001)]
        void Shutdown();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030002)]
        int SetGrammar([In, MarshalAs(UnmanagedType.BStr)] string sLanguage);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030003)]
        int Parse([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.CodeElement ceX);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030006)]
        int GetParent([In] int iNode);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030007)]
        int GetGrandParent([In] int iNode);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030008)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetValue([In] int iNode);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030009)]
        int GetChild([In] int iNode, [In] int iChildIndex);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000a)]
        int GetNumChildren([In] int iNode);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000b)]
        int GetSymbolID([In, MarshalAs(UnmanagedType.BStr)] string SymbolName);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000c)]
        int GetNodeSymbolID([In] int iNode);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000d)]
        int GetNodeIndex([In] int iNode);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000e)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetSymbolName([In] int iNode);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000f)]
        int GetLine([In] int iNode);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030010)]
        int GetCol([In] int iNode);
        /// <summary>
        /// Declaration order sets the vtable slot order for early-bound calls, so swapping
        /// GetEndCol and GetEndLine, even with DispIds kept, would call the wrong native method.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030011)]
        int GetEndCol([In] int iNode);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030012)]
        int GetEndLine([In] int iNode);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030013)]
        int GetPrevSibling([In] int iNode);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030014)]
        int GetNextSibling([In] int iNode);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030015)]
        int StartSearch([In, MarshalAs(UnmanagedType.BStr)] string ClauseName);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030016)]
        int FindNext([In] int iSearchID);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030017)]
        int ParseText([In, Out, MarshalAs(UnmanagedType.BStr)] ref string text);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003001a)]
        void EndSearch([In, Out] ref int iSearchID);
    }

    /// <summary>
    /// This interface matches CGrammar___v0 member for member and DispId for DispId; only the GUID
    /// differs, so which interface a cast succeeds on depends on the ids the native object answers
    /// to.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FHidden), Guid("27754435-C469-477B-8E51-B397CBAF8838")]
    public interface CGrammar___v1
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030000)]
        void Init();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030001)]
        void Shutdown();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030002)]
        int SetGrammar([In, MarshalAs(UnmanagedType.BStr)] string sLanguage);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030003)]
        int Parse([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.CodeElement ceX);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030006)]
        int GetParent([In] int iNode);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030007)]
        int GetGrandParent([In] int iNode);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030008)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetValue([In] int iNode);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030009)]
        int GetChild([In] int iNode, [In] int iChildIndex);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000a)]
        int GetNumChildren([In] int iNode);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000b)]
        int GetSymbolID([In, MarshalAs(UnmanagedType.BStr)] string SymbolName);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000c)]
        int GetNodeSymbolID([In] int iNode);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000d)]
        int GetNodeIndex([In] int iNode);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000e)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetSymbolName([In] int iNode);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000f)]
        int GetLine([In] int iNode);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030010)]
        int GetCol([In] int iNode);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030011)]
        int GetEndCol([In] int iNode);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030012)]
        int GetEndLine([In] int iNode);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030013)]
        int GetPrevSibling([In] int iNode);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030014)]
        int GetNextSibling([In] int iNode);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030015)]
        int StartSearch([In, MarshalAs(UnmanagedType.BStr)] string ClauseName);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030016)]
        int FindNext([In] int iSearchID);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030017)]
        int ParseText([In, Out, MarshalAs(UnmanagedType.BStr)] ref string text);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003001a)]
        void EndSearch([In, Out] ref int iSearchID);
    }

    /// <summary>
    /// The analysis view's grid, layout, highlight and toolbar operations; DocCodeAnalyzerClass
    /// declares the same members with the same DispIds.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FHidden), Guid("80BE6351-1165-4686-B8B0-C1DD86FF77BC")]
    public interface DocCodeAnalyzer___v0
    {
        /// <summary>
        /// This placeholder occupies vtable slots ahead of GetHighlightState so the declared
        /// methods line up with the native object's slots; removing it shifts every call below to
        /// the wrong method.
        /// </summary>
        [SpecialName]
        void _VtblGap7_469();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030000)]
        bool GetHighlightState();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030001)]
        void SetHighlightState([In, Out] ref bool bState);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030002)]
        void ChangeGroupByBoxVisible();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030003)]
        void GroupByThisColumn([In, Out] ref short ColIndex);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030004)]
        bool IsGridRecordSelected();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030005)]
        void GridSetGroupExpandedState([In, Out] ref bool ExpandedState);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030006)]
        void SelectInCode();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030007)]
        void LoadLayout([In, Out, MarshalAs(UnmanagedType.BStr)] ref string LayoutName, [In, Out, Optional, DefaultParameterValue(true)] ref bool EmptyGrid);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030008)]
        void PrintPreview([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Title, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Header);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030009)]
        void RefetchGridEx();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000a)]
        void RemoveGroup([In, Out] ref short GroupIndex);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000c)]
        void Resize();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000d)]
        void SaveLayout();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000e)]
        void Grid_GroupBy();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000f)]
        void Grid_ShowFields();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030010)]
        void Grid_Sort();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003001d)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetGridVisibleColumns();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003001e)]
        void DeleteAllResults();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003001f)]
        void DeterminePixelPerInch();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003002e)]
        void SetToolbarSkin([In, Out] ref bool isVS11);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003003d)]
        void UpdateGridVisuals();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003003e)]
        void UpdateCommandbarVisuals();
    }
}
