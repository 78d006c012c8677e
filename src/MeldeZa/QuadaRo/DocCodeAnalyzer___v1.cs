/*
 * Declares the managed view of an existing COM interface. Its members cover a highlight flag, grid
 * grouping, sorting, field choice, layout loading and saving, print preview, refresh and visual
 * updates. No member has a managed body: each call is handed to the native object, and all state
 * lives there. Early-bound calls are matched to the native vtable by declaration position, so the
 * member order must match the native layout exactly. That includes the placeholder member at the
 * top.
 */
using System;

namespace QuadaRo {
    /// <summary>
    /// ComImport with this Guid means the runtime never supplies an implementation. Casting a COM
    /// object to this interface performs a QueryInterface for the IID, and a failed query surfaces
    /// as InvalidCastException.
    /// </summary>
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.Guid("9F61B32F-E7D4-48FA-96F6-5EBCB2D5F979")]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    public interface DocCodeAnalyzer___v1
    {

        /// <summary>
        /// The runtime treats a SpecialName method with a _VtblGap name as reserved vtable slots
        /// rather than a callable member. It pushes every following member down to the slot the
        /// native interface uses, so deleting or moving it would send all later calls to the wrong
        /// native functions.
        /// </summary>
        [System.Runtime.CompilerServices.SpecialName]
        void _VtblGap7_469();

        /// <summary>
        /// InternalCall leaves the body to the runtime's COM call stub. Late-bound IDispatch
        /// callers use the DispId, while early-bound calls ignore it and use the slot position. The
        /// bool result crosses as a VARIANT_BOOL under default marshaling.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809344)]
        bool GetHighlightState();

        /// <summary>
        /// The flag is marshaled in and copied back out, so after the call the caller's variable
        /// holds whatever the native side left in it, which need not be the value passed.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809345)]
        void SetHighlightState([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref bool bState);

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809346)]
        void ChangeGroupByBoxVisible();

        /// <summary>
        /// ColIndex is a 16-bit short passed by reference. Values outside -32768 to 32767 cannot be
        /// expressed, and the callee may overwrite the argument.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809347)]
        void GroupByThisColumn([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref short ColIndex);

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809348)]
        bool IsGridRecordSelected();

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809349)]
        void GridSetGroupExpandedState([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref bool ExpandedState);

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809350)]
        void SelectInCode();

        /// <summary>
        /// LayoutName travels as a BSTR in both directions, so the caller's string may be replaced
        /// on return. EmptyGrid is optional with a default of true: a C# caller may leave it out
        /// and true is sent, so false has to be passed explicitly.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809351)]
        void LoadLayout([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string LayoutName, [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute(true)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref bool EmptyGrid);

        /// <summary>
        /// Title and Header are each BSTRs marshaled in and back out, so either may come back
        /// changed. A failing HRESULT from the native side reaches the caller as a COMException.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809352)]
        void PrintPreview([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string Title, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string Header);

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809353)]
        void RefetchGridEx();

        /// <summary>
        /// GroupIndex is a by-reference short, with the same 16-bit range and write-back as
        /// ColIndex.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809354)]
        void RemoveGroup([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref short GroupIndex);

        /// <summary>
        /// From here the DispIds are not consecutive. Late-bound callers must use the exact numbers
        /// shown, while vtable slots still follow declaration order.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809356)]
        void Resize();

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809357)]
        void SaveLayout();

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809358)]
        void Grid_GroupBy();

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809359)]
        void Grid_ShowFields();

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809360)]
        void Grid_Sort();

        /// <summary>
        /// The returned BSTR is copied into a managed string and the marshaler frees the native
        /// buffer, so the caller keeps only the managed copy. A null BSTR arrives as null.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809373)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
        string GetGridVisibleColumns();

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809374)]
        void DeleteAllResults();

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809375)]
        void DeterminePixelPerInch();

        /// <summary>
        /// isVS11 is a by-reference bool, so, like the other ref flags here, it may be written back
        /// by the callee.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809390)]
        void SetToolbarSkin([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref bool isVS11);

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809405)]
        void UpdateGridVisuals();

        /// <summary>
        /// This and UpdateGridVisuals take no arguments and return nothing, so their effect shows
        /// only in the native object's later state.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809406)]
        void UpdateCommandbarVisuals();
    }
}
