/*
 * Exposes a licensed ActiveX grid control to managed code as a runtime-callable wrapper. The class
 * has no managed bodies: each extern method is forwarded by the runtime to the COM object created
 * from the coclass GUID. Every method except the two IObjectSafety methods is called by the DispId
 * it carries. Strings cross as BSTRs and object parameters as VARIANTs, and each get_/set_ pair
 * that shares a DispId forms one indexed property. Events from the control arrive through the
 * source interface named in ComSourceInterfaces, which the class exposes through __GridEX_Event.
 */
namespace GridEX20
{
    using IObjectSafetyTLB;
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, Guid("C4CA0FBF-F03B-4CA6-95BB-0A8A22D036A6"), ComSourceInterfaces("GridEX20.__GridEX\0\0"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FLicensed | TypeLibTypeFlags.FControl)]
    public partial class GridEXClass : _GridEX, GridEX, __GridEX_Event, IObjectSafety
    {
        /// <summary>
        /// Rebind is passed by reference and defaults to true when omitted, so the control receives
        /// the flag and can write a value back into the caller's variable; DatabaseName is optional
        /// and passed only in.
        /// </summary>
        [DispId(0x60030090), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void LoadLayoutFromURL([In, MarshalAs(UnmanagedType.BStr)] string URL, [Optional, In, Out, DefaultParameterValue(true)] ref bool Rebind, [MarshalAs(UnmanagedType.BStr), Optional, In] string DatabaseName);
        [DispId(0x60030096), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SetFocusRecordNavigator();
        /// <summary>
        /// HoldSortSettings is an optional VARIANT passed both ways, so whatever the control stores
        /// in it is visible to the caller after the call.
        /// </summary>
        [DispId(0x6003009f), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Refetch([MarshalAs(UnmanagedType.Struct), In, Out, Optional] ref object HoldSortSettings);
        /// <summary>
        /// Both flags are optional and passed by reference, so callers must supply variables rather
        /// than literals when they give them.
        /// </summary>
        [DispId(0x600300a6), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void PrintGrid([Optional, In, Out] ref bool UsePrintSetupDlg, [Optional, In, Out] ref bool PrintSelectedItems);
        /// <summary>
        /// This uses the same parameter shape as LoadLayoutFromURL but takes a file name; Rebind
        /// again defaults to true.
        /// </summary>
        [DispId(0x600300ae), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void LoadLayout([In, MarshalAs(UnmanagedType.BStr)] string FileName, [Optional, DefaultParameterValue(true), In, Out] ref bool Rebind, [Optional, MarshalAs(UnmanagedType.BStr), In] string DatabaseName);
        [DispId(0x600300fd), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void OLEDrag();
        [DispId(0x60030100), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void CollapseAll();
        [DispId(0x60030110), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void RefreshSort();
        /// <summary>
        /// RowPosition and the returned row index are both 32-bit, while column positions elsewhere
        /// in this class are 16-bit shorts.
        /// </summary>
        [DispId(0x60030111), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int RowIndex([In] int RowPosition);
        /// <summary>
        /// This and set_RowBookmark share one DispId, so together they make a single indexed
        /// property keyed by row index; it is hidden from type-library browsers.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, TypeLibFunc(TypeLibFuncFlags.FNonBrowsable), DispId(0x68030047)][return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object get_RowBookmark([In] int RowIndex);
        /// <summary>
        /// The new bookmark value arrives as p1, which is marshaled as a VARIANT.
        /// </summary>
        [DispId(0x68030047), SpecialName, TypeLibFunc(TypeLibFuncFlags.FNonBrowsable), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void set_RowBookmark([In] int RowIndex, [MarshalAs(UnmanagedType.Struct), In] object p1);
        [DispId(0x60030193), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void RefreshGroups([Optional, In] bool AllCollapsed);
        /// <summary>
        /// Both arguments are optional; the row is a 32-bit int and the column a 16-bit short.
        /// </summary>
        [DispId(0x60030198), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void EnsureVisible([Optional, In] int Row, [Optional, In] short Col);
        /// <summary>
        /// This has the same optional in/out VARIANT as Refetch, so sort settings can be handed to
        /// the control and read back.
        /// </summary>
        [DispId(0x600301d8), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Rebind([MarshalAs(UnmanagedType.Struct), Optional, In, Out] ref object HoldSortSettings);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600301da)]
        public virtual extern bool IsGroupItem([In] int Row);
        [DispId(0x600301dc), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Refresh();
        [DispId(0x600301f1), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void HoldFields();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600301f3)]
        public virtual extern void ClearFields();
        /// <summary>
        /// This and set_Value form an indexed property on column index, with the cell value carried
        /// as a VARIANT so any data type can pass.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x6803002e)][return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object get_Value([In] short ColIndex);
        [SpecialName, DispId(0x6803002e), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void set_Value([In] short ColIndex, [In, MarshalAs(UnmanagedType.Struct)] object p1);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(-552)]
        public virtual extern void AboutBox();
        [DispId(0x600301ff), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void LoadEntireRecordset();
        [DispId(0x60030201), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ExpandAll();
        /// <summary>
        /// The result is one of the jgexHitTestConstants values, mapped directly from the integer
        /// the control returns.
        /// </summary>
        [DispId(0x60030202), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern jgexHitTestConstants HitTest([In] int X, [In] int Y);
        /// <summary>
        /// The column comes back as a JSColumn interface pointer, wrapped by the runtime as a
        /// managed object.
        /// </summary>
        [DispId(0x60030203), MethodImpl(MethodImplOptions.InternalCall)][return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern JSColumn ColFromPoint([In] int X, [In] int Y);
        [DispId(0x60030204), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int RowFromPoint([In] int X, [In] int Y);
        /// <summary>
        /// The bookmark is a VARIANT of the kind read through get_RowBookmark.
        /// </summary>
        [DispId(0x60030205), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void MoveToBookmark([MarshalAs(UnmanagedType.Struct), In] object vBookmark);
        [DispId(0x60030206), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void MoveToRowIndex([In] int RowIndex);
        [DispId(0x60030208), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Update();
        [DispId(0x60030209), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void MoveFirst();
        [DispId(0x6003020a), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void MoveLast();
        [DispId(0x6003020b), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void MovePrevious();
        [DispId(0x6003020c), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void MoveNext();
        [DispId(0x6003020d), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void MoveRelative([In] int nRows);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030210)]
        public virtual extern void Delete();
        [DispId(0x60030214), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SearchNewRecords();
        [DispId(0x60030216), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void RefreshRowBookmark([MarshalAs(UnmanagedType.Struct), In] object Bookmark);
        [DispId(0x60030217), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void RefreshRowIndex([In] int RowIndex);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030233)]
        public virtual extern short GroupRowLevel([In] int RowPosition);
        [DispId(0x60030238), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ExpandSelection();
        /// <summary>
        /// All three arguments are optional; both delimiters are BSTRs passed in only, and the
        /// result is returned as a BSTR.
        /// </summary>
        [DispId(0x60030239), MethodImpl(MethodImplOptions.InternalCall)][return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetClipString([Optional, In] bool IncludeHeaders, [Optional, MarshalAs(UnmanagedType.BStr), In] string ColumnDelimeter, [MarshalAs(UnmanagedType.BStr), Optional, In] string RowDelimeter);
        /// <summary>
        /// This and set_RowExpanded share one DispId and form an indexed boolean property keyed by
        /// row position.
        /// </summary>
        [DispId(0x6803001c), MethodImpl(MethodImplOptions.InternalCall), SpecialName]
        public virtual extern bool get_RowExpanded([In] int RowPosition);
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x6803001c)]
        public virtual extern void set_RowExpanded([In] int RowPosition, [In] bool p1);
        /// <summary>
        /// The position arguments are optional and passed by reference, so the control may write
        /// them back; CellLeft, CellTop, CellWidth and CellHeight use the same pattern.
        /// </summary>
        [DispId(0x60030244), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool CellVisible([Optional, In, Out] ref int RowPosition, [Optional, In, Out] ref short ColPosition);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030245)]
        public virtual extern int CellLeft([Optional, In, Out] ref int RowPosition, [Optional, In, Out] ref short ColPosition);
        [DispId(0x60030246), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int CellTop([Optional, In, Out] ref int RowPosition, [Optional, In, Out] ref short ColPosition);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030247)]
        public virtual extern int CellWidth([Optional, In, Out] ref int RowPosition, [Optional, In, Out] ref short ColPosition);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030248)]
        public virtual extern int CellHeight([Optional, In, Out] ref int RowPosition, [Optional, In, Out] ref short ColPosition);
        /// <summary>
        /// Value1 is required while Value2 is optional; Start defaults to -1 and SearchDirection is
        /// optional, and both are passed by reference so the control can update them.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003026c)]
        public virtual extern bool Find([In] short ColIndex, [In] jgexConditionOperatorConstants Operator, [MarshalAs(UnmanagedType.Struct), In] object Value1, [Optional, In, MarshalAs(UnmanagedType.Struct)] object Value2, [Optional, DefaultParameterValue(-1), In, Out] ref int Start, [Optional, In, Out] ref int SearchDirection);
        [DispId(0x60030278), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SaveLayout([MarshalAs(UnmanagedType.BStr), In] string FileName);
        /// <summary>
        /// PreviewControl is marshaled by reference as an IDispatch pointer, so the caller passes a
        /// variable holding a dispatch-capable object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003027a)]
        public virtual extern void PrintPreview([MarshalAs(UnmanagedType.IDispatch), In, Out] ref object PreviewControl, [Optional, In, Out] ref bool PrintSelectedItems);
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x6003027c), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern JSGroup GroupFromPoint([In] int X, [In] int Y);
        /// <summary>
        /// The layout is returned as a BSTR; UnicodeCompression is an optional flag passed by
        /// reference.
        /// </summary>
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(0x6003027e), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern string LayoutString([Optional, In, Out] ref bool UnicodeCompression);
        /// <summary>
        /// Unlike LoadLayout, all three parameters here are by reference, including the layout text
        /// and database name.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003027f)]
        public virtual extern void LoadLayoutString([MarshalAs(UnmanagedType.BStr), In, Out] ref string LayoutString, [Optional, In, Out] ref bool Rebind, [MarshalAs(UnmanagedType.BStr), Optional, In, Out] ref string DatabaseName);
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030282)]
        public virtual extern JSRowData GetRowData([In] int RowPosition);
        /// <summary>
        /// This and SetInterfaceSafetyOptions carry no DispId and are called through the
        /// IObjectSafety vtable; the two option arguments here are passed by reference.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void GetInterfaceSafetyOptions([In] int riid, [In] ref int pdwSupportedOptions, [In] ref int pdwEnabledOptions);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SetInterfaceSafetyOptions([In] int riid, [In] int dwOptionsSetMask, [In] int dwEnabledOptions);
    }
}
