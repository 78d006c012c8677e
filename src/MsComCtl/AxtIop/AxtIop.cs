/*
 * Declares managed wrappers for the COM classes and enums of an image combo, image list and list
 * view type library, so .NET code can create these objects and call them. Each method is extern
 * with InternalCall and Runtime code type: it has no managed body, and the runtime forwards the
 * call to the COM object through the interface that method implements. The DispId on each method
 * is the dispatch id that late-bound callers use. The collection classes return item objects from
 * Add and get_Item, and implement IEnumerable so foreach can walk their items through a marshalled
 * COM enumerator.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.Reflection;
using System.Collections;
namespace MsComCtl.AxtIop
{
    /// <summary>
    /// ComImport with this Guid makes the runtime create the COM class with that CLSID when the
    /// class is constructed. FLicensed means creation can need a license. ComSourceInterfaces takes
    /// a list of event interface names ended by null characters, and the event interface named here
    /// becomes the source for the DImageComboEvents_Event handlers.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FLicensed |
    TypeLibTypeFlags.FControl)]
    [ComSourceInterfaces("MsComCtl.AxtIop.DImageComboEvents\0\0")]
    [Guid("DD9DA666-8594-11D1-B16A-00C0F0283628")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    public class ImageComboClass : IImageCombo, ImageCombo, DImageComboEvents_Event
    {
        /// <summary>
        /// Dispatch id -512 is the standard OLE id for the Font property. The let_ prefix with
        /// SpecialName marks this as the by-value put accessor, which is kept apart from any set_
        /// accessor of the same property.
        /// </summary>
        [DispId(- 512)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void let_Font([MarshalAs(UnmanagedType.Interface), In, ComAliasName("stdole.IFontDisp")]stdole.IFontDisp ppFont);
        /// <summary>
        /// Dispatch id -552 is the standard AboutBox id. FHidden only hides the method from
        /// browsers; it can still be called.
        /// </summary>
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [DispId(- 552)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void AboutBox();
        /// <summary>
        /// The image list is passed as an IDispatch object rather than as a typed interface, so any
        /// dispatch-capable object reaches the control unchanged.
        /// </summary>
        [DispId(3)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void let_ImageList([MarshalAs(UnmanagedType.IDispatch), In]object ppImageList);
        /// <summary>
        /// The picture is passed as an IPictureDisp interface pointer.
        /// </summary>
        [DispId(10)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void let_MouseIcon([MarshalAs(UnmanagedType.Interface), In, ComAliasName("stdole.IPictureDisp")]stdole.IPictureDisp ppMouseIcon);
        /// <summary>
        /// Returns the item as a ComboItem interface; it is marshalled back as an interface
        /// pointer, not as a VARIANT.
        /// </summary>
        [DispId(30)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern ComboItem GetFirstVisible();
        /// <summary>
        /// The item travels as a VARIANT passed by reference, but the In attribute means any change
        /// the control makes is not copied back to the caller's variable.
        /// </summary>
        [DispId(14)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void let_SelectedItem([MarshalAs(UnmanagedType.Struct), In]ref object ppIComboItem);
        /// <summary>
        /// Dispatch id -550 is the standard OLE Refresh id.
        /// </summary>
        [DispId(- 550)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Refresh();
        [DispId(1552)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void OLEDrag();
    }
    /// <summary>
    /// FHidden and FRestricted keep this enum out of normal type browsing. The member values are
    /// the numbers the control reads, so renumbering them would change which style is applied.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FRestricted)]
    [Guid("DD9DA667-8594-11D1-B16A-00C0F0283628")]
    public enum ImageComboStyleConstants
    {
        ImgCboDropdownCombo = 0,
        ImgCboSimpleCombo = 1,
        ImgCboDropdownList = 2,
    }
    /// <summary>
    /// This Guid identifies the enum in the type library. The values 0 to 3 must stay as they are
    /// to match what the COM side expects.
    /// </summary>
    [Guid("2C247F20-8591-11D1-B16A-00C0F0283628")]
    public enum ImageDrawConstants
    {
        imlNormal = 0,
        imlTransparent = 1,
        imlSelected = 2,
        imlFocus = 3,
    }
    /// <summary>
    /// This image list class is created from its own CLSID. Like the combo, it is a licensed
    /// control, and its events come from ImageListEvents.
    /// </summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FLicensed |
    TypeLibTypeFlags.FControl)]
    [Guid("2C247F23-8591-11D1-B16A-00C0F0283628")]
    [ComSourceInterfaces("MsComCtl.AxtIop.ImageListEvents\0\0")]
    [ClassInterface(ClassInterfaceType.None)]
    public class ImageListClass : IImageList, ImageList, ImageListEvents_Event
    {
        [DispId(- 552)]
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void AboutBox();
        /// <summary>
        /// Both keys are passed as VARIANTs by reference, marked In, so the control cannot write
        /// back to them. The result comes back as an IPictureDisp.
        /// </summary>
        [DispId(6)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [return: ComAliasName("stdole.IPictureDisp")]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern stdole.IPictureDisp Overlay([MarshalAs(UnmanagedType.Struct), In]ref object Key1, [MarshalAs(UnmanagedType.Struct), In]ref object Key2);
    }
    /// <summary>
    /// Here value 0 selects automatic label editing and value 1 selects manual editing.
    /// </summary>
    [Guid("C74190B0-8589-11D1-B16A-00C0F0283628")]
    public enum LabelEditConstants
    {
        tvwAutomatic = 0,
        tvwManual = 1,
    }
    /// <summary>
    /// These numeric values go to the COM control unchanged, so each name must keep its number.
    /// </summary>
    [Guid("BDD1F041-858B-11D1-B16A-00C0F0283628")]
    public enum ListArrangeConstants
    {
        lvwNone = 0,
        lvwAutoLeft = 1,
        lvwAutoTop = 2,
    }
    [Guid("BDD1F046-858B-11D1-B16A-00C0F0283628")]
    public enum ListColumnAlignmentConstants
    {
        lvwColumnLeft = 0,
        lvwColumnRight = 1,
        lvwColumnCenter = 2,
    }
    /// <summary>
    /// The how-to-match values (whole or partial) are kept in a separate enum from the
    /// where-to-search values below.
    /// </summary>
    [Guid("BDD1F048-858B-11D1-B16A-00C0F0283628")]
    public enum ListFindItemHowConstants
    {
        lvwWhole = 0,
        lvwPartial = 1,
    }
    [Guid("BDD1F047-858B-11D1-B16A-00C0F0283628")]
    public enum ListFindItemWhereConstants
    {
        lvwText = 0,
        lvwSubItem = 1,
        lvwTag = 2,
    }
    /// <summary>
    /// This class has no event source and is not marked creatable. Instances are usually obtained
    /// from collection methods such as ListImagesClass.Add rather than by calling new.
    /// </summary>
    [ComImport]
    [Guid("2C247F27-8591-11D1-B16A-00C0F0283628")]
    [ClassInterface(ClassInterfaceType.None)]
    public class ListImageClass : IImage, ListImage
    {
        /// <summary>
        /// The tag is passed by value as a VARIANT, so any object or value that fits in a VARIANT
        /// can be stored.
        /// </summary>
        [DispId(6)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void let_Tag([MarshalAs(UnmanagedType.Struct), In]object pvTag);
        /// <summary>
        /// The device context is passed as an int handle, the stdole OLE_HANDLE alias. x, y and
        /// Style are optional VARIANTs; a late-bound caller can leave them out, and a C# caller can
        /// pass Type.Missing for each one it skips.
        /// </summary>
        [DispId(4)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Draw([ComAliasName("stdole.OLE_HANDLE"), In]int hDC, [Optional, MarshalAs(UnmanagedType.Struct), In]ref object x, [Optional, MarshalAs(UnmanagedType.Struct), In]ref object y, [Optional, MarshalAs(UnmanagedType.Struct), In]ref object Style);
        /// <summary>
        /// Returns a new IPictureDisp made from this image.
        /// </summary>
        [DispId(5)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [return: ComAliasName("stdole.IPictureDisp")]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern stdole.IPictureDisp ExtractIcon();
    }
    /// <summary>
    /// Implementing IEnumerable together with the dispatch id -4 GetEnumerator below lets C#
    /// foreach run over the images held by the COM collection.
    /// </summary>
    [ComImport]
    [Guid("2C247F25-8591-11D1-B16A-00C0F0283628")]
    [ClassInterface(ClassInterfaceType.None)]
    public class ListImagesClass : IImages, ListImages, IEnumerable
    {
        /// <summary>
        /// All three arguments are optional VARIANTs passed by reference with In. The control
        /// builds the new ListImage and returns it as an interface pointer.
        /// </summary>
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern ListImage Add([Optional, MarshalAs(UnmanagedType.Struct), In]ref object Index, [Optional, MarshalAs(UnmanagedType.Struct), In]ref object Key, [Optional, MarshalAs(UnmanagedType.Struct), In]ref object Picture);
        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Clear();
        /// <summary>
        /// get_Item and set_Item share dispatch id 4, which marks them as the read and write halves
        /// of the same Item property. The Index is passed as a VARIANT.
        /// </summary>
        [DispId(4)]
        [SpecialName]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern ListImage get_Item([MarshalAs(UnmanagedType.Struct), In]ref object Index);
        [DispId(4)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void set_Item([MarshalAs(UnmanagedType.Struct), In]ref object Index, [MarshalAs(UnmanagedType.Interface), In]ListImage Item);
        /// <summary>
        /// Remove takes the same kind of VARIANT Index as get_Item.
        /// </summary>
        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Remove([MarshalAs(UnmanagedType.Struct), In]ref object Index);
        /// <summary>
        /// Dispatch id -4 is the standard NewEnum id. The custom marshaler turns the COM
        /// IEnumVARIANT it returns into a .NET IEnumerator, and this is what makes foreach work.
        /// </summary>
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [DispId(- 4)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        public virtual extern IEnumerator GetEnumerator();
    }
    /// <summary>
    /// Values 0 to 5 cover four corners, center and tile. The COM side reads them by number.
    /// </summary>
    [Guid("BDD1F042-858B-11D1-B16A-00C0F0283628")]
    public enum ListPictureAlignmentConstants
    {
        lvwTopLeft = 0,
        lvwTopRight = 1,
        lvwBottomLeft = 2,
        lvwBottomRight = 3,
        lvwCenter = 4,
        lvwTile = 5,
    }
    /// <summary>
    /// List view items are wrapped in the same way as list images: this class has no event source
    /// and no creatable flags.
    /// </summary>
    [ComImport]
    [Guid("BDD1F04F-858B-11D1-B16A-00C0F0283628")]
    [ClassInterface(ClassInterfaceType.None)]
    public class ListItemClass : IListItem, ListItem
    {
        [DispId(9)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void let_Tag([MarshalAs(UnmanagedType.Struct), In]object pvTag);
        /// <summary>
        /// This call returns a bool result from the control.
        /// </summary>
        [DispId(15)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool EnsureVisible();
        [DispId(14)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [return: ComAliasName("stdole.IPictureDisp")]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern stdole.IPictureDisp CreateDragImage();
    }
    /// <summary>
    /// This collection follows the same pattern as ListImagesClass: a VARIANT-keyed Add, Item,
    /// Remove and Clear, plus a NewEnum enumerator for foreach.
    /// </summary>
    [ComImport]
    [Guid("BDD1F04D-858B-11D1-B16A-00C0F0283628")]
    [ClassInterface(ClassInterfaceType.None)]
    public class ListItemsClass : IListItems, ListItems, IEnumerable
    {
        /// <summary>
        /// Each of the five arguments is optional, so a caller can, for example, supply only Text
        /// and pass Type.Missing for the rest.
        /// </summary>
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern ListItem Add([Optional, MarshalAs(UnmanagedType.Struct), In]ref object Index, [Optional, MarshalAs(UnmanagedType.Struct), In]ref object Key, [Optional, MarshalAs(UnmanagedType.Struct), In]ref object Text, [Optional, MarshalAs(UnmanagedType.Struct), In]ref object Icon, [Optional, MarshalAs(UnmanagedType.Struct), In]ref object SmallIcon);
        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Clear();
        [DispId(4)]
        [SpecialName]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern ListItem get_Item([MarshalAs(UnmanagedType.Struct), In]ref object Index);
        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Remove([MarshalAs(UnmanagedType.Struct), In]ref object Index);
        /// <summary>
        /// The same IEnumVARIANT-to-IEnumerator marshaler as in ListImagesClass lets foreach walk
        /// the list items.
        /// </summary>
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [DispId(- 4)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        public virtual extern IEnumerator GetEnumerator();
    }
    /// <summary>
    /// This list view enum has the same numbers, 0 and 1, as LabelEditConstants. It is still a
    /// separate type with its own Guid, so the two cannot be swapped without a cast.
    /// </summary>
    [Guid("BDD1F043-858B-11D1-B16A-00C0F0283628")]
    public enum ListLabelEditConstants
    {
        lvwAutomatic = 0,
        lvwManual = 1,
    }
    [Guid("BDD1F044-858B-11D1-B16A-00C0F0283628")]
    public enum ListSortOrderConstants
    {
        lvwAscending = 0,
        lvwDescending = 1,
    }
    /// <summary>
    /// DefaultMember names the member called Default as the one that late-bound and reflection
    /// callers use when no member name is given.
    /// </summary>
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("BDD1F056-858B-11D1-B16A-00C0F0283628")]
    [DefaultMember("Default")]
    public class ListSubItemClass : IListSubItem, ListSubItem
    {
        /// <summary>
        /// As with the other Tag setters, the tag is passed by value as a VARIANT. Here it uses
        /// dispatch id 8.
        /// </summary>
        [DispId(8)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void let_Tag([MarshalAs(UnmanagedType.Struct), In]object pvTag);
    }
    /// <summary>
    /// The subitem collection repeats the collection pattern. Its Add takes ReportIcon and
    /// ToolTipText in place of the icon arguments used by ListItemsClass.
    /// </summary>
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("BDD1F054-858B-11D1-B16A-00C0F0283628")]
    public class ListSubItemsClass : IListSubItems, ListSubItems, IEnumerable
    {
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern ListSubItem Add([Optional, MarshalAs(UnmanagedType.Struct), In]ref object Index, [Optional, MarshalAs(UnmanagedType.Struct), In]ref object Key, [Optional, MarshalAs(UnmanagedType.Struct), In]ref object Text, [Optional, MarshalAs(UnmanagedType.Struct), In]ref object ReportIcon, [Optional, MarshalAs(UnmanagedType.Struct), In]ref object ToolTipText);
        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Clear();
        [DispId(4)]
        [SpecialName]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern ListSubItem get_Item([MarshalAs(UnmanagedType.Struct), In]ref object Index);
        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Remove([MarshalAs(UnmanagedType.Struct), In]ref object Index);
        /// <summary>
        /// Dispatch id -4 with the enumerator marshaler lets foreach run over the subitems.
        /// </summary>
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [DispId(- 4)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        public virtual extern IEnumerator GetEnumerator();
    }
    /// <summary>
    /// Value 0 leaves the text background transparent and value 1 makes it opaque. These numbers
    /// are passed to the control unchanged.
    /// </summary>
    [Guid("BDD1F040-858B-11D1-B16A-00C0F0283628")]
    public enum ListTextBackgroundConstants
    {
        lvwTransparent = 0,
        lvwOpaque = 1,
    }
}
