/*
 * Declares the interop types through which managed code creates the grid's COM objects and talks
 * to them. Each interface marked with CoClass lets C# code write new on the interface itself: that
 * creates the named class and hands it back typed as the interface. GridEX also joins the grid's
 * method interface to its managed event interface. The empty dual interfaces only give a type to
 * objects the grid passes out, mostly to event handlers. GEXPreviewClass gets preview properties
 * whose extern accessors have no managed body, so the runtime turns each access into a COM call on
 * the wrapped object.
 */
namespace GridEX20
{
    using System.Runtime.InteropServices;

    // The coclass interfaces that callers declare and create: each is the default interface of its
    // class, with the same IID.
    [ComImport, Guid("BE45DD03-45DC-4C8C-B292-057AA0893AB6"), CoClass(typeof(JSColumnClass))]
    public interface JSColumn : _JSColumn { }

    /// <summary>
    /// ComImport types are matched to the real object by Guid. If a Guid here is changed, casting a
    /// wrapper to that interface makes QueryInterface fail, and the cast throws
    /// InvalidCastException.
    /// </summary>
    [ComImport, Guid("5C06DC78-A704-40AA-8CAC-EE04BA9F0118"), CoClass(typeof(JSColumnsClass))]
    public interface JSColumns : _JSColumns { }

    [ComImport, Guid("00503E93-2F0A-400B-B592-0735FA32D29E"), CoClass(typeof(JSDataObjectClass))]
    public interface JSDataObject : _JSDataObject { }

    [ComImport, Guid("50712B7A-4D86-491F-8393-FE2205DCD8F3"), CoClass(typeof(JSDataObjectFilesClass))]
    public interface JSDataObjectFiles : _JSDataObjectFiles { }

    [ComImport, Guid("4005CE93-FB11-4968-A936-B96189D0EEAD"), CoClass(typeof(JSFmtConditionClass))]
    public interface JSFmtCondition : _JSFmtCondition { }

    [ComImport, Guid("D6E3DECF-315F-4AB8-897B-F2148DB8352D"), CoClass(typeof(JSFmtConditionsClass))]
    public interface JSFmtConditions : _JSFmtConditions { }

    [ComImport, Guid("3CFFC502-6A72-4400-9931-BFE71DD51FC3"), CoClass(typeof(JSFormatStyleClass))]
    public interface JSFormatStyle : _JSFormatStyle { }

    [ComImport, Guid("3A22793D-EF0B-4F87-9255-2A1AFCC0C6E2"), CoClass(typeof(JSFormatStylesClass))]
    public interface JSFormatStyles : _JSFormatStyles { }

    [ComImport, Guid("8E1B5868-02F4-4100-8569-E26FBD78DAD5"), CoClass(typeof(JSGridImagesClass))]
    public interface JSGridImages : _JSGridImages { }

    [ComImport, Guid("CE7DB260-A2C3-4BC7-9026-C391DF32A29B"), CoClass(typeof(JSGroupsClass))]
    public interface JSGroups : _JSGroups { }

    [ComImport, Guid("A5F724FF-FBDD-484D-A32B-058B4AA78510"), CoClass(typeof(JSPrinterPropertiesClass))]
    public interface JSPrinterProperties : _JSPrinterProperties { }

    [ComImport, Guid("DD32FD4D-99CA-4A96-9573-B5061A5EB12F"), CoClass(typeof(JSRowDataClass))]
    public interface JSRowData : _JSRowData { }

    [ComImport, Guid("42605059-5622-4CEA-8C13-12F25032DA20"), CoClass(typeof(JSSelectedItemsClass))]
    public interface JSSelectedItems : _JSSelectedItems { }

    [ComImport, Guid("2B036CD6-D50C-4BD1-ABCD-3BE00769AD04"), CoClass(typeof(JSSortKeysClass))]
    public interface JSSortKeys : _JSSortKeys { }

    [ComImport, Guid("4FB5AFD2-D3A7-49AE-9030-B9F049D21055"), CoClass(typeof(JSValueListClass))]
    public interface JSValueList : _JSValueList { }

    /// <summary>
    /// GridEX adds no members of its own. Because it inherits both _GridEX and __GridEX_Event, one
    /// variable can call the grid's methods and also subscribe to its events, which go to the
    /// provider named on __GridEX_Event.
    /// </summary>
    [ComImport, Guid("1B271B2F-6A9B-46ED-9F51-14063AF30282"), CoClass(typeof(GridEXClass))]
    public interface GridEX : _GridEX, __GridEX_Event { }

    // Objects the grid hands to its callers and event handlers, with no class of their own in these
    // files and no member that a caller reads; the IIDs are this build's own.
    [ComImport, Guid("9C180852-65D5-4AD7-8B50-5A7FC9087ADE"), TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    public interface JSGroup { }

    /// <summary>
    /// FDual together with FDispatchable marks a dual interface derived from IDispatch. Since
    /// nothing is declared in these bodies, a caller can reach what these objects hold only by late
    /// binding, for example through dynamic.
    /// </summary>
    [ComImport, Guid("6D3323F9-AD74-4A54-BE80-492200F57996"), TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    public interface JSGridImage { }

    [ComImport, Guid("31F50628-27B0-40EF-A4F1-A6005A88DF3B"), TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    public interface JSSortKey { }

    [ComImport, Guid("CD3E2DA4-A332-40AC-B395-6FAB57AA557B"), TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    public interface JSValueItem { }

    /// <summary>
    /// JSRetBoolean, JSRetInteger and JSRetVariant appear in the event delegates as the Cancel,
    /// DisplayMessage, CancelUpdate, IconIndex, Value and NewRowBookmark parameters.
    /// </summary>
    [ComImport, Guid("416ABF3C-E50A-4A48-BC73-C9431BDC6FC4"), TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    public interface JSRetBoolean { }

    [ComImport, Guid("1ED26D4A-07C2-491C-9D5C-D28DBEC406A8"), TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    public interface JSRetInteger { }

    [ComImport, Guid("CC5CD7E6-7C7C-4BA7-B6B0-A1CB5F2656FD"), TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    public interface JSRetVariant { }
}

namespace GridEX20
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using stdole;

    // The members of GEXPreview beyond those of _GEXPreview, with the interface's DispIds.
    public partial class GEXPreviewClass
    {
        /// <summary>
        /// These are explicit implementations of two GEXPreview members, so they can be reached
        /// only through that interface. Like every extern member in this class, they have no
        /// managed body.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        extern void GEXPreview._VtblGap7_485();
        [MethodImpl(MethodImplOptions.InternalCall)]
        extern void GEXPreview._VtblGap511_3();

        /// <summary>
        /// Only a getter is declared, so code that assigns TotalPages does not compile.
        /// </summary>
        [DispId(1745027084)]
        public virtual extern int TotalPages { [MethodImpl(MethodImplOptions.InternalCall), DispId(1745027084)] get; }
        /// <summary>
        /// The getter and setter share the property's DispId because IDispatch tells a read from a
        /// write by the invoke flag, not by the id.
        /// </summary>
        [DispId(1745027083)]
        public virtual extern int CurrentPage { [MethodImpl(MethodImplOptions.InternalCall), DispId(1745027083)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1745027083)] [param: In] set; }
        /// <summary>
        /// MarshalAs Interface passes the font as a COM interface pointer to an stdole StdFont in
        /// both directions. It is not converted to a managed font.
        /// </summary>
        [DispId(1745027082)]
        public virtual extern StdFont ToolbarFont { [MethodImpl(MethodImplOptions.InternalCall), DispId(1745027082)] [return: MarshalAs(UnmanagedType.Interface)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1745027082)] [param: In, MarshalAs(UnmanagedType.Interface)] set; }
        [DispId(1745027080)]
        public virtual extern jgexZoomConstants Zoom { [MethodImpl(MethodImplOptions.InternalCall), DispId(1745027080)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1745027080)] [param: In] set; }
        [DispId(1745027079)]
        public virtual extern bool ToolbarVisible { [MethodImpl(MethodImplOptions.InternalCall), DispId(1745027079)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1745027079)] [param: In] set; }
        /// <summary>
        /// The three text properties marshal as BSTR. On set, the managed string is copied into a
        /// new BSTR; on get, the returned BSTR becomes a managed string.
        /// </summary>
        [DispId(1745027075)]
        public virtual extern string PageSetupText { [MethodImpl(MethodImplOptions.InternalCall), DispId(1745027075)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1745027075)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(1745027074)]
        public virtual extern string PrintText { [MethodImpl(MethodImplOptions.InternalCall), DispId(1745027074)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1745027074)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(1745027073)]
        public virtual extern string CloseButtonText { [MethodImpl(MethodImplOptions.InternalCall), DispId(1745027073)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1745027073)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }
        /// <summary>
        /// The window handle is exposed as a read-only int.
        /// </summary>
        [DispId(1745027072)]
        public virtual extern int hWnd { [MethodImpl(MethodImplOptions.InternalCall), DispId(1745027072)] get; }
        /// <summary>
        /// OLE_COLOR travels as an unsigned 32-bit value. ComAliasName only records the stdole
        /// alias for tools and does not change how the value is marshaled.
        /// </summary>
        [DispId(1745027127), ComAliasName("stdole.OLE_COLOR")]
        public virtual extern uint BackColor { [MethodImpl(MethodImplOptions.InternalCall), DispId(1745027127)] [return: ComAliasName("stdole.OLE_COLOR")] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1745027127)] [param: In, ComAliasName("stdole.OLE_COLOR")] set; }
    }
}
