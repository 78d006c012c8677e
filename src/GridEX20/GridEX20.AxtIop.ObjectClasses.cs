/*
 * Declares runtime-callable wrappers for the grid control's COM collection and settings objects.
 * Each class is marked ComImport with a Guid, so an instance is backed by that COM class. Every
 * extern method is an InternalCall whose body the runtime supplies by forwarding the call to the
 * COM member named by its DispId. ClassInterfaceType.None means no class interface is generated,
 * so callers reach members through the interfaces each class lists. The classes that implement
 * IEnumerable all share one shape: Add, Remove and Clear, plus a hidden enumerator so foreach
 * works over them.
 */
namespace GridEX20
{
    using System;
    using System.Collections;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.CustomMarshalers;
    using stdole;

    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("E10CC834-65D8-41FF-B64D-F09F61ACEEE8")]
    public class JSDataObjectFilesClass : _JSDataObjectFiles, JSDataObjectFiles, IEnumerable
    {
        /// <summary>
        /// DispId -4 is the standard DISPID_NEWENUM. The COM side hands back an IEnumVARIANT, which
        /// EnumeratorToEnumVariantMarshaler wraps as an IEnumerator so the class can satisfy
        /// IEnumerable. FHidden keeps the member out of object browsers. The other collections
        /// below use the same pattern.
        /// </summary>
        [DispId(-4), TypeLibFunc(TypeLibFuncFlags.FHidden), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalTypeRef=typeof(EnumeratorToEnumVariantMarshaler))]
        public virtual extern IEnumerator GetEnumerator();

        [DispId(0x60010001), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Clear();
        /// <summary>
        /// Index is a 32-bit int here, while JSGridImagesClass and JSGroupsClass take a short
        /// position.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60010002)]
        public virtual extern void Remove([In] int Index);
        /// <summary>
        /// Index travels as a VARIANT. When a C# caller omits it, Type.Missing is passed, so COM
        /// receives the standard missing-parameter value rather than null.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60010004)]
        public virtual extern void Add([In, MarshalAs(UnmanagedType.BStr)] string FileName, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Index);
    }

    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("044DD444-3D80-438A-A22B-AAD468220FBD")]
    public class JSFmtConditionClass : _JSFmtCondition, JSFmtCondition
    {
        /// <summary>
        /// Value1 must be supplied. Value2 is optional and, when omitted from C#, arrives as a
        /// missing argument. Both are marshaled as VARIANTs, so their runtime .NET types decide the
        /// VARIANT type COM receives.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6001000f)]
        public virtual extern void SetCondition([In] short ColIndex, [In] jgexConditionOperatorConstants Operator, [In, MarshalAs(UnmanagedType.Struct)] object Value1, [In, MarshalAs(UnmanagedType.Struct), Optional] object Value2);
    }

    [ComImport, Guid("C4F3D25F-6D4D-48A0-AA77-F9D5631A53AF"), ClassInterface(ClassInterfaceType.None)]
    public class JSFmtConditionsClass : _JSFmtConditions, JSFmtConditions, IEnumerable
    {
        /// <summary>
        /// Omitting Operator passes jgexEqual through DefaultParameterValue. Omitted Value1 and
        /// Value2 go over as missing VARIANTs. An omitted Key, being a string rather than object,
        /// arrives as a null BSTR. The new condition is returned through its JSFmtCondition
        /// interface.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60010009)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern JSFmtCondition Add([In] short ColIndex, [In, Optional, DefaultParameterValue(jgexConditionOperatorConstants.jgexEqual)] jgexConditionOperatorConstants Operator, [In, MarshalAs(UnmanagedType.Struct), Optional] object Value1, [In, MarshalAs(UnmanagedType.Struct), Optional] object Value2, [In, MarshalAs(UnmanagedType.BStr), Optional] string Key);
        /// <summary>
        /// Index is a VARIANT, so whatever type the caller passes is handed to the component
        /// unchanged, unlike the fixed integer positions the other Remove methods take.
        /// </summary>
        [DispId(0x6001000a), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Remove([In, MarshalAs(UnmanagedType.Struct)] object Index);

        [DispId(-4), MethodImpl(MethodImplOptions.InternalCall), TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalTypeRef=typeof(EnumeratorToEnumVariantMarshaler))]
        public virtual extern IEnumerator GetEnumerator();

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6001000d)]
        public virtual extern void Clear();
    }

    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("CE3AC107-93E2-42A3-8F7C-550C28D4348D")]
    public class JSFormatStyleClass : _JSFormatStyle, JSFormatStyle
    {
        [DispId(0x60010018), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Reset();
    }

    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("6BE77888-855D-493E-884E-DE9451AFABEB")]
    public class JSFormatStylesClass : _JSFormatStyles, JSFormatStyles, IEnumerable
    {
        [TypeLibFunc(TypeLibFuncFlags.FHidden), DispId(-4), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalTypeRef=typeof(EnumeratorToEnumVariantMarshaler))]
        public virtual extern IEnumerator GetEnumerator();
        /// <summary>
        /// The returned style is the COM object wrapped as JSFormatStyle, not a JSFormatStyleClass
        /// instance.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60010007)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern JSFormatStyle Add([In, MarshalAs(UnmanagedType.BStr)] string Name);
        [DispId(0x60010008), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Clear();
        [DispId(0x60010009), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Remove([In, MarshalAs(UnmanagedType.Struct)] object Index);
    }

    [ComImport, Guid("1A7F266C-32EE-436A-B933-FB7B3017A17F"), ClassInterface(ClassInterfaceType.None)]
    public class JSGridImagesClass : _JSGridImages, JSGridImages, IEnumerable
    {
        /// <summary>
        /// Picture must be a stdole StdPicture COM object, so a .NET image has to be converted to
        /// an OLE picture before this call.
        /// </summary>
        [DispId(0x6001000b), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern JSGridImage Add([MarshalAs(UnmanagedType.Interface), In] StdPicture Picture);
        [DispId(0x6001000c), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Remove([In] short Index);

        [DispId(-4), MethodImpl(MethodImplOptions.InternalCall), TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalTypeRef=typeof(EnumeratorToEnumVariantMarshaler))]
        public virtual extern IEnumerator GetEnumerator();

        [DispId(0x60010010), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Clear();
    }

    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("800A3E51-5761-43FE-BF28-3F1BE54ECDEC")]
    public class JSGroupsClass : _JSGroups, JSGroups, IEnumerable
    {
        /// <summary>
        /// Index is marked Optional with no default value. An omitted argument therefore reaches
        /// COM as 0, not as a missing argument.
        /// </summary>
        [DispId(0x60010002), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern JSGroup Add([In] short ColIndex, [In] jgexSortOrderConstants SortOrder, [In, Optional] short Index);
        [DispId(0x60010004), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Clear();
        [DispId(0x60010005), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Remove([In] short Index);

        [MethodImpl(MethodImplOptions.InternalCall), TypeLibFunc(TypeLibFuncFlags.FHidden), DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalTypeRef=typeof(EnumeratorToEnumVariantMarshaler))]
        public virtual extern IEnumerator GetEnumerator();
    }

    [ComImport, Guid("9A19C4C8-7BDA-455E-8BD4-FE1333B64671"), ClassInterface(ClassInterfaceType.None)]
    public class JSPrinterPropertiesClass : _JSPrinterProperties, JSPrinterProperties
    {
        /// <summary>
        /// Both names are marshaled as BSTRs. The bool result comes straight from the COM call.
        /// </summary>
        [DispId(0x60010038), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool ChangePrinter([In, MarshalAs(UnmanagedType.BStr)] string DeviceName, [In, MarshalAs(UnmanagedType.BStr)] string DriverName);
        /// <summary>
        /// The owner window handle is passed as a 32-bit int.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6001003a)]
        public virtual extern void PageSetup([In] int hWndOwner);
        /// <summary>
        /// FooterString is an indexed property keyed by Position. C# cannot declare such a
        /// property, so the getter and setter appear as SpecialName get_ and set_ methods sharing
        /// DispId 0x6803000b.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803000b), SpecialName]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string get_FooterString([In] jgexHeaderFooterPositionConstants Position);
        /// <summary>
        /// p1 carries the new footer text for the given Position.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803000b), SpecialName]
        public virtual extern void set_FooterString([In] jgexHeaderFooterPositionConstants Position, [In, MarshalAs(UnmanagedType.BStr)] string p1);
    }
}
