/*
 * These declarations let managed code drive a COM grid control and its column, value-list and
 * preview objects through runtime-callable wrappers. No member has a managed body: each is marked
 * InternalCall, so the runtime forwards the call to the underlying COM object. Marshaling
 * attributes decide how arguments cross the boundary. BStr carries strings, Struct turns an object
 * into a VARIANT, Interface returns a wrapped COM pointer, and IDispatch passes an automation
 * object. Paired get_/set_ methods that share a DispId form one indexed COM property.
 */
using System;
using System.Collections;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace GridEX20
{
    /// <summary>
    /// The type library flags mark the interface as hidden, dual, non-extensible and dispatchable.
    /// DefaultMember names Caption as the member that reflection-based late binding uses when it is
    /// given an empty member name.
    /// </summary>
    [TypeLibType((short) TypeLibTypeFlags.FHidden | 
		          (short) TypeLibTypeFlags.FDual | 
		          (short) TypeLibTypeFlags.FNonExtensible | 
		          (short) TypeLibTypeFlags.FDispatchable)]
    [Guid("BE45DD03-45DC-4C8C-B292-057AA0893AB6")]
	[DefaultMember("Caption")]
    [ComImport]
    public interface _JSColumn
    {
        /// <summary>
        /// The call goes straight to the COM column object and returns nothing, so any failure
        /// reaches the caller only as a COM exception.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809409)]
        void AutoSize();
    }

    /// <summary>
    /// Extending IEnumerable lets callers use foreach over the column collection. The GetEnumerator
    /// declared below supplies the enumerator.
    /// </summary>
    [TypeLibType((short) TypeLibTypeFlags.FHidden | 
		          (short) TypeLibTypeFlags.FDual | 
		          (short) TypeLibTypeFlags.FNonExtensible | 
		          (short) TypeLibTypeFlags.FDispatchable)]
    [Guid("5C06DC78-A704-40AA-8CAC-EE04BA9F0118")]
    [ComImport]
    public interface _JSColumns : IEnumerable
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809360)]
        void Clear();

        /// <summary>
        /// Each argument is optional for C# callers. When ColumnType is omitted, jgexText is
        /// passed, and when EditType is omitted, jgexEditTextBox is passed. Caption and Key travel
        /// as BSTRs, and the new column comes back as a wrapped COM interface.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809362)]
        [return: MarshalAs(UnmanagedType.Interface)]
        JSColumn Add([In, Optional, MarshalAs(UnmanagedType.BStr)] string Caption,
			         [In, Optional, DefaultParameterValue(jgexColumnTypeConstants.jgexText)] jgexColumnTypeConstants ColumnType,
			         [In, Optional, DefaultParameterValue(jgexEditTypeConstants.jgexEditTextBox)] jgexEditTypeConstants EditType,
			         [In, Optional, MarshalAs(UnmanagedType.BStr)] string Key);

        /// <summary>
        /// ColPosition is a short, so positions above 32767 cannot be expressed from this side.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809364)]
        [return: MarshalAs(UnmanagedType.Interface)]
        JSColumn ItemByPosition([In] short ColPosition);

        /// <summary>
        /// vntIndexKey is marshaled as a VARIANT, so callers may pass any value the marshaler can
        /// convert. How that value selects the column to remove is decided by the COM object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809368)]
        void Remove([In, MarshalAs(UnmanagedType.Struct)] object vntIndexKey);

        /// <summary>
        /// DispId -4 is the standard COM id for a collection's enumerator. The custom marshaler
        /// wraps the returned COM enumerator as a managed IEnumerator, so foreach works on it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(-4)]
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, 
			                MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        IEnumerator GetEnumerator();
    }

    /// <summary>
    /// Because this is a ComImport class, constructing it with new creates the COM object
    /// registered under this Guid. ClassInterface None means no extra class interface is generated,
    /// so callers reach the members through the interfaces it lists.
    /// </summary>
    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("479066AE-099A-41CB-80F2-A54BD8E891EF")]
    public class JSValueListClass : _JSValueList, JSValueList, IEnumerable
    {
        /// <summary>
        /// The same enumerator marshaling as the column collection lets foreach run over the value
        /// list.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(-4), TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        public virtual extern IEnumerator GetEnumerator();
        /// <summary>
        /// Value goes across as a VARIANT and Text as a BSTR. Text and IconIndex may be omitted,
        /// and the added item is returned as a wrapped interface.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809356)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern JSValueItem Add([In, MarshalAs(UnmanagedType.Struct)] object Value, [In, MarshalAs(UnmanagedType.BStr), Optional] string Text, [In, Optional] short IconIndex);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809357)]
        public virtual extern void Clear();
        /// <summary>
        /// Unlike removal by value below, this removal takes a plain int index.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809359)]
        public virtual extern void Remove([In] int Index);
        /// <summary>
        /// SpecialName with a get_ prefix makes this the getter of an ItemByValue property indexed
        /// by a VARIANT value, not an ordinary method.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1745027072), SpecialName]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern JSValueItem get_ItemByValue([In, MarshalAs(UnmanagedType.Struct)] object Value);
        /// <summary>
        /// This takes the same VARIANT form of the value as the ItemByValue getter.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809362)]
        public virtual extern void RemoveItemByValue([In, MarshalAs(UnmanagedType.Struct)] object Value);
    }

    /// <summary>
    /// The flags are ORed first and then cast to short. That gives the same value as casting each
    /// flag separately, as done on the column interfaces.
    /// </summary>
    [TypeLibType((short)(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)), Guid("C5BD9A36-0134-4375-B689-0A7BAF77B14E")]
    [ComImport()]
    public interface _GEXPreview
    {
        /// <summary>
        /// The preview's paging operations are plain void calls, and nothing on the managed side
        /// tracks the current page.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809370)]
        void NextPage();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809372)]
        void Repaginate();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809398)]
        void PreviousPage();
    }

    /// <summary>
    /// A ComImport interface without an InterfaceType attribute is treated as dual, so the runtime
    /// binds calls by vtable slot in declaration order. Inserting, removing or reordering members
    /// shifts every later call to a different slot.
    /// </summary>
    [TypeLibType((short)(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)), Guid("1B271B2F-6A9B-46ED-9F51-14063AF30282")]
    [ComImport()]
    public interface _GridEX
    {
        /// <summary>
        /// Rebind is passed by reference, defaults to true when omitted, and may be written back by
        /// the control. DatabaseName is an optional BSTR.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809488)]
        void LoadLayoutFromURL([In, MarshalAs(UnmanagedType.BStr)] string URL, [In, Out, Optional, DefaultParameterValue(true)] ref bool Rebind, [In, MarshalAs(UnmanagedType.BStr), Optional] string DatabaseName);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809494)]
        void SetFocusRecordNavigator();
        /// <summary>
        /// HoldSortSettings is an optional by-reference VARIANT, so the control can read it and may
        /// also change the caller's variable.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809503)]
        void Refetch([In, Out, Optional, MarshalAs(UnmanagedType.Struct)] ref object HoldSortSettings);
        /// <summary>
        /// Both flags are by reference and optional, and no default is given, so the callee may
        /// overwrite either one.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809510)]
        void PrintGrid([In, Out, Optional] ref bool UsePrintSetupDlg, [In, Out, Optional] ref bool PrintSelectedItems);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809518)]
        void LoadLayout([In, MarshalAs(UnmanagedType.BStr)] string FileName, [In, Out, Optional, DefaultParameterValue(true)] ref bool Rebind, [In, MarshalAs(UnmanagedType.BStr), Optional] string DatabaseName);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809597)]
        void OLEDrag();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809600)]
        void CollapseAll();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809616)]
        void RefreshSort();
        /// <summary>
        /// The method takes a row position and returns an int row index. The MoveToRowIndex and
        /// RefreshRowIndex members use that index form.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809617)]
        int RowIndex([In] int RowPosition);
        /// <summary>
        /// The getter and the setter below share DispId 1745027143, which makes them one indexed
        /// RowBookmark property keyed by row index. The bookmark travels as a VARIANT.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(1745027143), TypeLibFunc(TypeLibFuncFlags.FNonBrowsable)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object get_RowBookmark([In] int RowIndex);
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(1745027143), TypeLibFunc(TypeLibFuncFlags.FNonBrowsable)]
        void set_RowBookmark([In] int RowIndex, [In, MarshalAs(UnmanagedType.Struct)] object p1);
        /// <summary>
        /// AllCollapsed is optional with no explicit default.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809747)]
        void RefreshGroups([In, Optional] bool AllCollapsed);
        /// <summary>
        /// Row is an int and Col a short, matching the widths used for rows and columns throughout
        /// this interface.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809752)]
        void EnsureVisible([In, Optional] int Row, [In, Optional] short Col);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809816)]
        void Rebind([In, Out, Optional, MarshalAs(UnmanagedType.Struct)] ref object HoldSortSettings);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809818)]
        bool IsGroupItem([In] int Row);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809820)]
        void Refresh();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809841)]
        void HoldFields();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809843)]
        void ClearFields();
        /// <summary>
        /// The Value getter and setter share one DispId and are indexed by a short column index.
        /// Values travel as VARIANTs in both directions.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(1745027118)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object get_Value([In] short ColIndex);
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(1745027118)]
        void set_Value([In] short ColIndex, [In, MarshalAs(UnmanagedType.Struct)] object p1);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(-552)]
        void AboutBox();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809855)]
        void LoadEntireRecordset();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809857)]
        void ExpandAll();
        /// <summary>
        /// The control maps the point to one of the jgexHitTestConstants values. ColFromPoint,
        /// RowFromPoint and GroupFromPoint take the same int X and Y pair.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809858)]
        jgexHitTestConstants HitTest([In] int X, [In] int Y);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809859)]
        [return: MarshalAs(UnmanagedType.Interface)]
        JSColumn ColFromPoint([In] int X, [In] int Y);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809860)]
        int RowFromPoint([In] int X, [In] int Y);
        /// <summary>
        /// The bookmark is a VARIANT, so a value read from get_RowBookmark can be passed back
        /// unchanged.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809861)]
        void MoveToBookmark([In, MarshalAs(UnmanagedType.Struct)] object vBookmark);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809862)]
        void MoveToRowIndex([In] int RowIndex);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809864)]
        void Update();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809865)]
        void MoveFirst();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809866)]
        void MoveLast();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809867)]
        void MovePrevious();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809868)]
        void MoveNext();
        /// <summary>
        /// nRows is a signed int, so a negative count is representable.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809869)]
        void MoveRelative([In] int nRows);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809872)]
        void Delete();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809876)]
        void SearchNewRecords();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809878)]
        void RefreshRowBookmark([In, MarshalAs(UnmanagedType.Struct)] object Bookmark);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809879)]
        void RefreshRowIndex([In] int RowIndex);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809907)]
        short GroupRowLevel([In] int RowPosition);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809912)]
        void ExpandSelection();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809913)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetClipString([In, Optional] bool IncludeHeaders, [In, MarshalAs(UnmanagedType.BStr), Optional] string ColumnDelimeter, [In, MarshalAs(UnmanagedType.BStr), Optional] string RowDelimeter);
        /// <summary>
        /// RowExpanded is a get/put pair on one DispId, indexed by row position.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(1745027100)]
        bool get_RowExpanded([In] int RowPosition);
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(1745027100)]
        void set_RowExpanded([In] int RowPosition, [In] bool p1);
        /// <summary>
        /// CellVisible and the four cell-geometry methods after it take row and column positions by
        /// reference and as optional. The control can therefore read them and may write values back
        /// into the caller's variables.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809924)]
        bool CellVisible([In, Out, Optional] ref int RowPosition, [In, Out, Optional] ref short ColPosition);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809925)]
        int CellLeft([In, Out, Optional] ref int RowPosition, [In, Out, Optional] ref short ColPosition);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809926)]
        int CellTop([In, Out, Optional] ref int RowPosition, [In, Out, Optional] ref short ColPosition);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809927)]
        int CellWidth([In, Out, Optional] ref int RowPosition, [In, Out, Optional] ref short ColPosition);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809928)]
        int CellHeight([In, Out, Optional] ref int RowPosition, [In, Out, Optional] ref short ColPosition);
        /// <summary>
        /// Start defaults to -1 when omitted and, like SearchDirection, is passed by reference, so
        /// the control may update it. Value2 is an optional second VARIANT operand beside Value1.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809964)]
        bool Find([In] short ColIndex, [In] jgexConditionOperatorConstants Operator, [In, MarshalAs(UnmanagedType.Struct)] object Value1, [In, MarshalAs(UnmanagedType.Struct), Optional] object Value2, [In, Out, Optional, DefaultParameterValue(-1)] ref int Start, [In, Out, Optional] ref int SearchDirection);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809976)]
        void SaveLayout([In, MarshalAs(UnmanagedType.BStr)] string FileName);
        /// <summary>
        /// PreviewControl must be supplied. It is marshaled as an IDispatch pointer and passed by
        /// reference, so the control may replace the caller's reference.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809978)]
        void PrintPreview([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object PreviewControl, [In, Out, Optional] ref bool PrintSelectedItems);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809980)]
        [return: MarshalAs(UnmanagedType.Interface)]
        JSGroup GroupFromPoint([In] int X, [In] int Y);
        /// <summary>
        /// The layout is returned as a BSTR. UnicodeCompression is an optional by-reference flag.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809982)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string LayoutString([In, Out, Optional] ref bool UnicodeCompression);
        /// <summary>
        /// All three arguments are by-reference BSTR or bool values, so the control may write back
        /// into the caller's layout string, Rebind flag and database name.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809983)]
        void LoadLayoutString([In, Out, MarshalAs(UnmanagedType.BStr)] ref string LayoutString, [In, Out, Optional] ref bool Rebind, [In, Out, MarshalAs(UnmanagedType.BStr), Optional] ref string DatabaseName);
        /// <summary>
        /// The row data for the given position is returned as a wrapped COM interface.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809986)]
        [return: MarshalAs(UnmanagedType.Interface)]
        JSRowData GetRowData([In] int RowPosition);
    }
}
