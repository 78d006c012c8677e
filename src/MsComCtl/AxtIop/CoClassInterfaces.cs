/*
 * Declares the COM interop interfaces used with the image combo, image list and data-object types.
 * CoClass-marked interfaces let C# write new ImageCombo() and get an ImageComboClass instance cast
 * to the interface. IVBDataObject and IVBDataObjectFiles carry DispIds, and the drag events pass
 * the data object between the control and its handlers. DImageComboEvents is the IDispatch event
 * interface the control calls. The delegates repeat those event signatures. None of these members
 * has a body, so every call goes to the COM object.
 */
using System;
using System.Runtime.InteropServices;

namespace MsComCtl.AxtIop
{
	// The interfaces named by this half's classes and members that no file declares, written as the
	// interop declares them. A coclass interface carries the Guid of its default interface; where that
	// interface is missing too, the Guid follows the numbering of its neighbours in this library.

	[ComImport]
	[Guid("DD9DA664-8594-11D1-B16A-00C0F0283628")]
	[CoClass(typeof(ImageComboClass))]
	public interface ImageCombo : IImageCombo, DImageComboEvents_Event
	{
	}

	/// <summary>
	/// ComboItem has no CoClass attribute, so unlike ImageCombo it cannot be created with new in
	/// C#.
	/// </summary>
	[ComImport]
	[Guid("DD9DA660-8594-11D1-B16A-00C0F0283628")]
	public interface ComboItem : IComboItem
	{
	}

	/// <summary>
	/// With CoClass, new ImageList() compiles to creating an ImageListClass, and the cast to
	/// ImageList becomes a QueryInterface for the Guid above.
	/// </summary>
	[ComImport]
	[Guid("2C247F21-8591-11D1-B16A-00C0F0283628")]
	[CoClass(typeof(ImageListClass))]
	public interface ImageList : IImageList, ImageListEvents_Event
	{
	}

	[ComImport]
	[Guid("2C247F26-8591-11D1-B16A-00C0F0283628")]
	[CoClass(typeof(ListImageClass))]
	public interface ListImage : IImage
	{
	}

	[ComImport]
	[Guid("2C247F24-8591-11D1-B16A-00C0F0283628")]
	[CoClass(typeof(ListImagesClass))]
	public interface ListImages : IImages
	{
	}

	[ComImport]
	[Guid("BDD1F04E-858B-11D1-B16A-00C0F0283628")]
	[CoClass(typeof(ListItemClass))]
	public interface ListItem : IListItem
	{
	}

	[ComImport]
	[Guid("BDD1F04C-858B-11D1-B16A-00C0F0283628")]
	[CoClass(typeof(ListItemsClass))]
	public interface ListItems : IListItems
	{
	}

	[ComImport]
	[Guid("BDD1F055-858B-11D1-B16A-00C0F0283628")]
	[CoClass(typeof(ListSubItemClass))]
	public interface ListSubItem : IListSubItem
	{
	}

	[ComImport]
	[Guid("BDD1F053-858B-11D1-B16A-00C0F0283628")]
	[CoClass(typeof(ListSubItemsClass))]
	public interface ListSubItems : IListSubItems
	{
	}

	/// <summary>
	/// ColumnHeader, like ComboItem, has no CoClass, so new ColumnHeader() does not compile.
	/// </summary>
	[ComImport]
	[Guid("BDD1F051-858B-11D1-B16A-00C0F0283628")]
	public interface ColumnHeader : IColumnHeader
	{
	}

	[ComImport]
	[Guid("66833FE9-8583-11D1-B16A-00C0F0283628")]
	[CoClass(typeof(ButtonClass))]
	public interface Button : IButton
	{
	}

	/// <summary>
	/// An item of IButtonMenus; no file calls a member of it.
	/// </summary>
	[ComImport]
	[Guid("66833FED-8583-11D1-B16A-00C0F0283628")]
	public interface ButtonMenu
	{
	}

	/// <summary>
	/// The data object that the OLE drag events hand over, with the members DataObjectClass declares.
	/// </summary>
	[ComImport]
	[Guid("2334D2B1-713E-11CF-8AE5-00AA00C00905")]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface IVBDataObject
	{
		[DispId(1)]
		void Clear();

		/// <summary>
		/// UnmanagedType.Struct on an object return marshals it as a VARIANT, so the caller gets
		/// whatever type the COM object puts in it for the given format number.
		/// </summary>
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.Struct)]
		object GetData([In] short sFormat);

		/// <summary>
		/// With no MarshalAs, bool marshals as a VARIANT_BOOL, the default for methods of COM
		/// interfaces.
		/// </summary>
		[DispId(3)]
		bool GetFormat([In] short sFormat);

		/// <summary>
		/// Both arguments are optional VARIANTs, and C# passes an omitted one as Type.Missing,
		/// which reaches COM as a missing argument rather than as null.
		/// </summary>
		[DispId(4)]
		void SetData([Optional] [MarshalAs(UnmanagedType.Struct)] [In] object vValue, [Optional] [MarshalAs(UnmanagedType.Struct)] [In] object vFormat);
	}

	/// <summary>
	/// CoClass lets new DataObject() create a DataObjectClass. The event methods and delegates
	/// below pass this type by ref.
	/// </summary>
	[ComImport]
	[Guid("2334D2B1-713E-11CF-8AE5-00AA00C00905")]
	[CoClass(typeof(DataObjectClass))]
	public interface DataObject : IVBDataObject
	{
	}

	/// <summary>
	/// Inheriting IEnumerable lets foreach run over the files through the GetEnumerator declared at
	/// the end.
	/// </summary>
	[ComImport]
	[Guid("2334D2B3-713E-11CF-8AE5-00AA00C00905")]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface IVBDataObjectFiles : System.Collections.IEnumerable
	{
		/// <summary>
		/// Unlike Remove, which requires vIndex, Add makes it optional. The filename goes over as a
		/// BSTR.
		/// </summary>
		[DispId(2)]
		void Add([MarshalAs(UnmanagedType.BStr)] [In] string bstrFilename, [MarshalAs(UnmanagedType.Struct)] [In] [Optional] object vIndex);

		[DispId(3)]
		void Clear();

		[DispId(4)]
		void Remove([MarshalAs(UnmanagedType.Struct)] [In] object vIndex);

		/// <summary>
		/// DispId -4 is DISPID_NEWENUM. The custom marshaler wraps the returned IEnumVARIANT as an
		/// IEnumerator. Declaring the method new hides IEnumerable.GetEnumerator, so foreach over
		/// this interface calls it. The marshaler is named by a string, so the runtime loads it by
		/// that assembly identity.
		/// </summary>
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[DispId(-4)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		new System.Collections.IEnumerator GetEnumerator();
	}

	[ComImport]
	[Guid("2334D2B3-713E-11CF-8AE5-00AA00C00905")]
	[CoClass(typeof(DataObjectFilesClass))]
	public interface DataObjectFiles : IVBDataObjectFiles
	{
	}

	/// <summary>
	/// The image list's events as .NET events; ImageListClass declares none.
	/// </summary>
	[ComVisible(false)]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	public interface ImageListEvents_Event
	{
	}

	/// <summary>
	/// Event source interface of the image combo, the methods DImageComboEvents_SinkHelper implements;
	/// DispIds are those the same events carry in ISliderEvents and IStatusBarEvents; Change and Dropdown,
	/// the control's own events, take the first ids as the slider's own do.
	/// </summary>
	[ComImport]
	[Guid("DD9DA665-8594-11D1-B16A-00C0F0283628")]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[TypeLibType(TypeLibTypeFlags.FDispatchable)]
	public interface DImageComboEvents
	{
		/// <summary>
		/// The control calls these methods through IDispatch::Invoke, so each call is matched by
		/// DispId rather than by position. A changed id sends the event to another method or to
		/// none.
		/// </summary>
		[PreserveSig]
		[DispId(1)]
		void Change();

		[PreserveSig]
		[DispId(2)]
		void Dropdown();

		/// <summary>
		/// -600, -602, -603 and -604 are the standard OLE DISPIDs for Click, KeyDown, KeyPress and
		/// KeyUp. This is why they are negative and not in declaration order.
		/// </summary>
		[PreserveSig]
		[DispId(-600)]
		void Click();

		/// <summary>
		/// KeyCode and Shift are by value, so a handler's changes to them are not passed back.
		/// KeyPress's KeyAscii is the exception.
		/// </summary>
		[PreserveSig]
		[DispId(-602)]
		void KeyDown(short KeyCode, short Shift);

		[PreserveSig]
		[DispId(-604)]
		void KeyUp(short KeyCode, short Shift);

		/// <summary>
		/// Because KeyAscii is ref with In and Out, the value a handler leaves in it is returned to
		/// the caller after the call.
		/// </summary>
		[PreserveSig]
		[DispId(-603)]
		void KeyPress([In, Out] ref short KeyAscii);

		/// <summary>
		/// DispIds 1550 to 1555 number the six OLE drag events. DispIds are per interface, so
		/// IProgressBar's OLEDrag at 1552 does not collide with OLESetData here.
		/// </summary>
		[PreserveSig]
		[DispId(1550)]
		void OLEStartDrag([In, Out, MarshalAs(UnmanagedType.Interface)] ref DataObject Data, [In, Out] ref int AllowedEffects);

		[PreserveSig]
		[DispId(1551)]
		void OLEGiveFeedback([In, Out] ref int Effect, [In, Out] ref bool DefaultCursors);

		[PreserveSig]
		[DispId(1552)]
		void OLESetData([In, Out, MarshalAs(UnmanagedType.Interface)] ref DataObject Data, [In, Out] ref short DataFormat);

		[PreserveSig]
		[DispId(1553)]
		void OLECompleteDrag([In, Out] ref int Effect);

		/// <summary>
		/// Each of the seven arguments is by ref, so changes a handler makes to Effect or any other
		/// argument go back to the caller. OLEDragDrop has the same list without State.
		/// </summary>
		[PreserveSig]
		[DispId(1554)]
		void OLEDragOver([In, Out, MarshalAs(UnmanagedType.Interface)] ref DataObject Data, [In, Out] ref int Effect, [In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y, [In, Out] ref short State);

		[PreserveSig]
		[DispId(1555)]
		void OLEDragDrop([In, Out, MarshalAs(UnmanagedType.Interface)] ref DataObject Data, [In, Out] ref int Effect, [In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);
	}

	/// <summary>
	/// The image combo's events as .NET events; ImageComboClass declares none.
	/// </summary>
	[ComVisible(false)]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	public interface DImageComboEvents_Event
	{
	}

	/// <summary>
	/// Each delegate repeats the parameter list of the DImageComboEvents method of the same name,
	/// ref and marshaling attributes included. ComVisible(false) keeps it from being exposed to
	/// COM.
	/// </summary>
	[ComVisible(false)]
	public delegate void DImageComboEvents_ChangeEventHandler();

	[ComVisible(false)]
	public delegate void DImageComboEvents_DropdownEventHandler();

	[ComVisible(false)]
	public delegate void DImageComboEvents_ClickEventHandler();

	[ComVisible(false)]
	public delegate void DImageComboEvents_KeyDownEventHandler(short KeyCode, short Shift);

	[ComVisible(false)]
	public delegate void DImageComboEvents_KeyUpEventHandler(short KeyCode, short Shift);

	/// <summary>
	/// The ref In and Out parameter matches KeyPress above, so a handler can return a changed
	/// KeyAscii.
	/// </summary>
	[ComVisible(false)]
	public delegate void DImageComboEvents_KeyPressEventHandler([In, Out] ref short KeyAscii);

	[ComVisible(false)]
	public delegate void DImageComboEvents_OLEGiveFeedbackEventHandler([In, Out] ref int Effect, [In, Out] ref bool DefaultCursors);

	[ComVisible(false)]
	public delegate void DImageComboEvents_OLECompleteDragEventHandler([In, Out] ref int Effect);

	/// <summary>
	/// Data is marshaled as an interface pointer, and being ref it can be replaced by the handler.
	/// </summary>
	[ComVisible(false)]
	public delegate void DImageComboEvents_OLEDragOverEventHandler([In, Out, MarshalAs(UnmanagedType.Interface)] ref DataObject Data, [In, Out] ref int Effect, [In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y, [In, Out] ref short State);

	[ComVisible(false)]
	public delegate void DImageComboEvents_OLEDragDropEventHandler([In, Out, MarshalAs(UnmanagedType.Interface)] ref DataObject Data, [In, Out] ref int Effect, [In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);
}
